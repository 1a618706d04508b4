' Handles drawing on the canvas and the side-panel controls of the main form. Each mouse move over
' the canvas draws into the bitmap Umap, which is shown as canvas.Image. Releasing the button
' merges Umap into BG, which is canvas.BackgroundImage. Check boxes, combo boxes and colour labels
' set shared form fields (DrawToGrid, DrawFilled, DrawTexture, DrawTextureStroke, Stroke,
' StrokeColor, FillColor, MainFont), and the next MouseMove reads them to choose which Da call to
' make. The transform and alpha handlers replace the MB and TX bitmaps and refresh their previews,
' with GW and GH following MB's size. Undo restores BG from the UndoC collection, taking its last
' item each time.
Imports DungeonArt.EvdaLia

Partial Public Class Form1

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every pointer move over the canvas. DrawModes chooses the branch. In the shape modes
    ''' a held left button clears Umap and draws again; with any other button state Umap is only
    ''' cleared. After each call the returned bitmap is put back into both Umap and canvas.Image, so
    ''' the control shows the newest result.
    ''' </summary>
    Private Sub canvas_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles canvas.MouseMove

        ' Stored before the mode check, so the end point is current even when DrawModes is None
        ' and the handler leaves early.
        Da.MouseEndX = e.X
        Da.MouseEndY = e.Y

        Select Case DrawModes

            Case DMode.None
                Exit Sub

            Case DMode.Paint

                ' Paint is the one shape-like mode where a held left button skips the clear, so
                ' each move adds to the marks from earlier moves until MouseUp merges them into
                ' BG. Without the button, Umap is wiped first, so marks from earlier moves are
                ' gone before this call.
                If DrawToGrid = True Then
                    If e.Button = MouseButtons.Left Then
                        ' The grid variant also passes GW and GH, which the transform handlers
                        ' keep equal to MB's width and height.
                        Umap = Da.PaintImage(Umap, MB, GW, GH)
                        canvas.Image = Umap
                    Else
                        ' The Graphics is opened on the current Umap only to clear it to
                        ' transparent. It is disposed after the call because Umap may by then
                        ' refer to the returned bitmap.
                        Dim g As Graphics = Graphics.FromImage(Umap)
                        g.Clear(Color.Transparent)
                        Umap = Da.PaintImage(Umap, MB, GW, GH)
                        canvas.Image = Umap
                        g.Dispose()
                    End If

                Else

                    If e.Button = MouseButtons.Left Then
                        Umap = Da.PaintImage(Umap, MB)
                        canvas.Image = Umap
                    Else
                        Dim g As Graphics = Graphics.FromImage(Umap)
                        g.Clear(Color.Transparent)
                        Umap = Da.PaintImage(Umap, MB)
                        canvas.Image = Umap
                        g.Dispose()
                    End If
                End If

            ' Choice order for a left-button drag: DrawToGrid picks the overloads that take GW and
            ' GH, DrawFilled picks fill over outline, and DrawTexture picks a bitmap over a
            ' colour. DrawTextureStroke matters only when DrawFilled and DrawTexture are both on.
            ' Example: filled on, texture on and texture stroke off gives TextureFillBox with TX
            ' alone, so MB and Stroke go unused.
            Case DMode.Box

                If e.Button = MouseButtons.Left Then

                    If DrawToGrid = True Then

                        If DrawFilled = True Then

                            If DrawTexture = True Then
                                If DrawTextureStroke = True Then
                                    ' Each branch wipes Umap before the call, so the shape drawn
                                    ' on the previous move is gone before the new one is drawn.
                                    Dim g As Graphics = Graphics.FromImage(Umap)
                                    g.Clear(Color.Transparent)
                                    Umap = Da.TextureStrokeFillBox(Umap, MB, TX, GW, GH, Stroke)
                                    canvas.Image = Umap
                                    g.Dispose()
                                Else
                                    Dim g As Graphics = Graphics.FromImage(Umap)
                                    g.Clear(Color.Transparent)
                                    Umap = Da.TextureFillBox(Umap, TX, GW, GH)
                                    canvas.Image = Umap
                                    g.Dispose()
                                End If
                            Else
                                Dim g As Graphics = Graphics.FromImage(Umap)
                                g.Clear(Color.Transparent)
                                ' A plain colour fill uses FillColor and no stroke width. The
                                ' outline branches use StrokeColor or MB together with Stroke.
                                Umap = Da.ColorFillBox(Umap, FillColor, GW, GH)
                                canvas.Image = Umap
                                g.Dispose()
                            End If


                        Else ' just draws an outline

                            ' An outline with texture passes MB rather than TX, while the textured
                            ' fill above uses TX.
                            If DrawTexture = True Then
                                Dim g As Graphics = Graphics.FromImage(Umap)
                                g.Clear(Color.Transparent)
                                Umap = Da.TextureBox(Umap, MB, GW, GH, Stroke)
                                canvas.Image = Umap
                                g.Dispose()
                            Else
                                Dim g As Graphics = Graphics.FromImage(Umap)
                                g.Clear(Color.Transparent)
                                Umap = Da.ColorBox(Umap, StrokeColor, GW, GH, Stroke)
                                canvas.Image = Umap
                                g.Dispose()
                            End If

                        End If


                    Else ' Draw to grid = false


                        If DrawFilled = True Then

                            If DrawTexture = True Then
                                If DrawTextureStroke = True Then
                                    Dim g As Graphics = Graphics.FromImage(Umap)
                                    g.Clear(Color.Transparent)
                                    Umap = Da.TextureStrokeFillBox(Umap, MB, TX, Stroke)
                                    canvas.Image = Umap
                                    g.Dispose()
                                Else
                                    Dim g As Graphics = Graphics.FromImage(Umap)
                                    g.Clear(Color.Transparent)
                                    Umap = Da.TextureFillBox(Umap, TX)
                                    canvas.Image = Umap
                                    g.Dispose()
                                End If
                            Else
                                Dim g As Graphics = Graphics.FromImage(Umap)
                                g.Clear(Color.Transparent)
                                Umap = Da.ColorFillBox(Umap, FillColor)
                                canvas.Image = Umap
                                g.Dispose()
                            End If

                        Else

                            If DrawTexture = True Then
                                Dim g As Graphics = Graphics.FromImage(Umap)
                                g.Clear(Color.Transparent)
                                Umap = Da.TextureBox(Umap, MB, Stroke)
                                canvas.Image = Umap
                                g.Dispose()
                            Else
                                Dim g As Graphics = Graphics.FromImage(Umap)
                                g.Clear(Color.Transparent)
                                Umap = Da.ColorBox(Umap, StrokeColor, Stroke)
                                canvas.Image = Umap
                                g.Dispose()
                            End If


                        End If

                    End If

                Else 'drawing mouse position border

                    ' Without the left button there is no shape to draw, so Umap is only cleared
                    ' and handed back to the canvas.
                    Dim g As Graphics = Graphics.FromImage(Umap)
                    g.Clear(Color.Transparent)
                    canvas.Image = Umap
                    g.Dispose()

                End If ' end of drawing

            ' Uses the same choice order as Box (grid, then filled, then texture, then texture
            ' stroke), calling the Circle versions with the same arguments.
            Case DMode.Circle

                If e.Button = MouseButtons.Left Then


                    If DrawToGrid = True Then

                        If DrawFilled = True Then

                            If DrawTexture = True Then
                                If DrawTextureStroke = True Then
                                    Dim g As Graphics = Graphics.FromImage(Umap)
                                    g.Clear(Color.Transparent)
                                    Umap = Da.TextureStrokeFillCircle(Umap, MB, TX, GW, GH, Stroke)
                                    canvas.Image = Umap
                                    g.Dispose()
                                Else
                                    Dim g As Graphics = Graphics.FromImage(Umap)
                                    g.Clear(Color.Transparent)
                                    Umap = Da.TextureFillCircle(Umap, TX, GW, GH)
                                    canvas.Image = Umap
                                    g.Dispose()
                                End If
                            Else
                                Dim g As Graphics = Graphics.FromImage(Umap)
                                g.Clear(Color.Transparent)
                                Umap = Da.ColorFillCircle(Umap, FillColor, GW, GH)
                                canvas.Image = Umap
                                g.Dispose()
                            End If

                        Else

                            If DrawTexture = True Then
                                Dim g As Graphics = Graphics.FromImage(Umap)
                                g.Clear(Color.Transparent)
                                Umap = Da.TextureCircle(Umap, MB, GW, GH, Stroke)
                                canvas.Image = Umap
                                g.Dispose()
                            Else
                                Dim g As Graphics = Graphics.FromImage(Umap)
                                g.Clear(Color.Transparent)
                                Umap = Da.ColorCircle(Umap, StrokeColor, GW, GH, Stroke)
                                canvas.Image = Umap
                                g.Dispose()
                            End If

                        End If

                    Else ' Draw to grid = false

                        If DrawFilled = True Then

                            If DrawTexture = True Then
                                If DrawTextureStroke = True Then
                                    Dim g As Graphics = Graphics.FromImage(Umap)
                                    g.Clear(Color.Transparent)
                                    Umap = Da.TextureStrokeFillCircle(Umap, MB, TX, Stroke)
                                    canvas.Image = Umap
                                    g.Dispose()
                                Else
                                    Dim g As Graphics = Graphics.FromImage(Umap)
                                    g.Clear(Color.Transparent)
                                    Umap = Da.TextureFillCircle(Umap, TX)
                                    canvas.Image = Umap
                                    g.Dispose()
                                End If
                            Else
                                Dim g As Graphics = Graphics.FromImage(Umap)
                                g.Clear(Color.Transparent)
                                Umap = Da.ColorFillCircle(Umap, FillColor)
                                canvas.Image = Umap
                                g.Dispose()
                            End If

                        Else

                            If DrawTexture = True Then
                                Dim g As Graphics = Graphics.FromImage(Umap)
                                g.Clear(Color.Transparent)
                                Umap = Da.TextureCircle(Umap, MB, Stroke)
                                canvas.Image = Umap
                                g.Dispose()
                            Else
                                Dim g As Graphics = Graphics.FromImage(Umap)
                                g.Clear(Color.Transparent)
                                Umap = Da.ColorCircle(Umap, StrokeColor, Stroke)
                                canvas.Image = Umap
                                g.Dispose()
                            End If

                        End If

                    End If

                Else 'drawing mouse position border

                    Dim g As Graphics = Graphics.FromImage(Umap)
                    g.Clear(Color.Transparent)
                    canvas.Image = Umap
                    g.Dispose()
                End If

            ' DrawToGrid and DrawFilled are not read here. As in Paint, a held left button keeps
            ' adding to Umap without clearing; otherwise Umap is cleared first.
            Case DMode.Free

                If e.Button = MouseButtons.Left Then

                    If DrawTexture = True Then
                        Umap = Da.FreeDrawTexture(Umap, MB, Stroke)
                        canvas.Image = Umap
                    Else
                        Umap = Da.FreeDrawColor(Umap, StrokeColor, Stroke)
                        canvas.Image = Umap
                    End If

                Else

                    If DrawTexture = True Then

                        Dim g As Graphics = Graphics.FromImage(Umap)
                        g.Clear(Color.Transparent)
                        Umap = Da.FreeDrawTexture(Umap, MB, Stroke)
                        canvas.Image = Umap
                        g.Dispose()
                    Else
                        Dim g As Graphics = Graphics.FromImage(Umap)
                        g.Clear(Color.Transparent)
                        Umap = Da.FreeDrawColor(Umap, StrokeColor, Stroke)
                        canvas.Image = Umap
                        g.Dispose()
                    End If
                End If

            ' Works like Box and Circle without the fill options: only DrawToGrid and DrawTexture
            ' choose between MB and StrokeColor, and Stroke is always passed.
            Case DMode.Line

                If e.Button = MouseButtons.Left Then


                    If DrawToGrid = True Then

                        If DrawTexture = True Then
                            Dim g As Graphics = Graphics.FromImage(Umap)
                            g.Clear(Color.Transparent)
                            Umap = Da.LineTexture(Umap, MB, GW, GH, Stroke)
                            canvas.Image = Umap
                            g.Dispose()
                        Else
                            Dim g As Graphics = Graphics.FromImage(Umap)
                            g.Clear(Color.Transparent)
                            Umap = Da.LineColor(Umap, StrokeColor, GW, GH, Stroke)
                            canvas.Image = Umap
                            g.Dispose()
                        End If


                    Else

                        If DrawTexture = True Then
                            Dim g As Graphics = Graphics.FromImage(Umap)
                            g.Clear(Color.Transparent)
                            Umap = Da.LineTexture(Umap, MB, Stroke)
                            canvas.Image = Umap
                            g.Dispose()
                        Else
                            Dim g As Graphics = Graphics.FromImage(Umap)
                            g.Clear(Color.Transparent)
                            Umap = Da.LineColor(Umap, StrokeColor, Stroke)
                            canvas.Image = Umap
                            g.Dispose()
                        End If
                    End If

                Else 'drawing mouse position border
                    Dim g As Graphics = Graphics.FromImage(Umap)
                    g.Clear(Color.Transparent)
                    canvas.Image = Umap
                    g.Dispose()
                End If

            Case DMode.Text


                ' Empty text returns before Umap is touched, so whatever Umap already holds stays
                ' on screen.
                If Txt_Text.Text = "" Then
                    Exit Sub
                Else

                    ' Text uses TX or StrokeColor with MainFont and ignores DrawToGrid and
                    ' DrawFilled. As in Paint, the left button skips the clear.
                    If e.Button = MouseButtons.Left Then
                        If DrawTexture = True Then
                            Umap = Da.TextureText(Umap, Txt_Text.Text, MainFont, TX)
                            canvas.Image = Umap
                        Else
                            Umap = Da.ColorText(Umap, Txt_Text.Text, MainFont, StrokeColor)
                            canvas.Image = Umap
                        End If
                    Else
                        ' The clear runs before either text call, so text drawn on earlier moves
                        ' is gone when the pointer moves without the left button.
                        Dim g As Graphics = Graphics.FromImage(Umap)
                        g.Clear(Color.Transparent)
                        If DrawTexture = True Then
                            Umap = Da.TextureText(Umap, Txt_Text.Text, MainFont, TX)
                            canvas.Image = Umap
                        Else
                            Umap = Da.ColorText(Umap, Txt_Text.Text, MainFont, StrokeColor)
                            canvas.Image = Umap
                        End If

                        g.Dispose()
                    End If

                End If


        End Select

    End Sub

    ''' <summary>
    ''' Commits the drawing by drawing Umap onto BG stretched to the canvas's current width and
    ''' height. A Umap of another size is scaled; for example, a 400×300 Umap on an 800×600 canvas
    ''' is drawn at double size. BG is then assigned to BackgroundImage again so the control shows
    ''' the change. Umap is not cleared here, so the next move decides whether it is wiped.
    ''' </summary>
    Private Sub canvas_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles canvas.MouseUp

        Dim g As Graphics = Graphics.FromImage(BG)

        g.DrawImage(Umap, 0, 0, canvas.Width, canvas.Height)
        canvas.BackgroundImage = BG

        g.Dispose()

        ' Called only after BG holds the merged drawing.
        DoRange()

    End Sub
    ''' <summary>
    ''' BG is copied into DungeonArt.Main.Output before frmPre opens, so the preview gets a separate
    ''' bitmap that later drawing on BG does not change.
    ''' </summary>
    Private Sub Mnu_PreMap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mnu_PreMap.Click

        DungeonArt.Main.Output = New Bitmap(BG)

        Dim ShowPre As New frmPre
        ShowPre.Show()

    End Sub

    Private Sub Mnu_SetFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mnu_SetFont.Click

        ' Cancel keeps the current MainFont.
        If Fd1.ShowDialog = DialogResult.Cancel Then
            Exit Sub
        End If

        ' A copy: Mono's dialog disposes the font it handed out once its choice changes again.
        MainFont = Fd1.Font.Clone()

    End Sub
    ''' <summary>
    ''' Leaving the canvas wipes Umap, so a hover mark from Paint, Free or Text mode does not stay
    ''' where the pointer left.
    ''' </summary>
    Private Sub canvas_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles canvas.MouseLeave

        Dim g As Graphics = Graphics.FromImage(Umap)
        g.Clear(Color.Transparent)
        canvas.Image = Umap
        g.Dispose()

    End Sub

    ''' <summary>
    ''' Only Checked sets the flag, so Indeterminate counts as unchecked. The flag takes effect on
    ''' the next MouseMove. The three handlers below follow the same rule.
    ''' </summary>
    Private Sub Ch_DrawToGrid_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ch_DrawToGrid.CheckedChanged

        If Ch_DrawToGrid.CheckState = CheckState.Checked Then
            DrawToGrid = True
        Else
            DrawToGrid = False
        End If

    End Sub

    Private Sub Ch_DrawFilled_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ch_DrawFilled.CheckedChanged

        If Ch_DrawFilled.CheckState = CheckState.Checked Then
            DrawFilled = True
        Else
            DrawFilled = False
        End If

    End Sub

    ''' <summary>
    ''' DrawTexture switches the Box, Circle, Line, Free and Text calls from StrokeColor or
    ''' FillColor to the MB or TX bitmaps.
    ''' </summary>
    Private Sub Ch_DrawTexture_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ch_DrawTexture.CheckedChanged

        If Ch_DrawTexture.CheckState = CheckState.Checked Then
            DrawTexture = True

        Else
            DrawTexture = False

        End If

    End Sub

    ''' <summary>
    ''' DrawTextureStroke is read only inside the filled and textured Box and Circle branches.
    ''' </summary>
    Private Sub ChDrawTextureStroke_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChDrawTextureStroke.CheckedChanged

        If ChDrawTextureStroke.CheckState = CheckState.Checked Then
            DrawTextureStroke = True
        Else
            DrawTextureStroke = False
        End If

    End Sub

    ''' <summary>
    ''' The selected item is read through late binding on sender and converted with CInt, so an item
    ''' that isn't numeric would make CInt throw. Stroke feeds the outline, line and free-draw
    ''' calls.
    ''' </summary>
    Private Sub cbo_Stroke_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_Stroke.SelectedIndexChanged

        Stroke = CInt(sender.selecteditem)

    End Sub


    'simple transforms! ##################################################
    Private Sub Cmd_Rotate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_Rotate.Click

        ' A new Bitmap is built from the rotated result and Magenta is made transparent again. GW
        ' and GH are then read again because the grid-snapped calls take them from MB's size.
        MB = New Bitmap(DAFunk.RotateBitmap(MB))
        MB.MakeTransparent(Color.Magenta)
        DungeonArt.Main.LoadMainImage(Pre, MB)
        GW = MB.Width
        GH = MB.Height

    End Sub

    Private Sub Cmd_Mirror_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_Mirror.Click
        ' Same steps as rotate: copy the result, key out Magenta, refresh Pre and read GW and GH
        ' again.
        MB = New Bitmap(DAFunk.MirrorBitmap(MB))
        MB.MakeTransparent(Color.Magenta)
        DungeonArt.Main.LoadMainImage(Pre, MB)
        GW = MB.Width
        GH = MB.Height
    End Sub

    Private Sub Cmd_Flip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_Flip.Click

        ' Same steps as rotate, using the flipped bitmap.
        MB = New Bitmap(DAFunk.FlipBitmap(MB))
        MB.MakeTransparent(Color.Magenta)
        DungeonArt.Main.LoadMainImage(Pre, MB)
        GW = MB.Width
        GH = MB.Height

    End Sub
    ' end of simple transforms #############################################


    Private Sub cbo_Alpha_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbo_Alpha.SelectedIndexChanged

        ' The labels map to alpha bytes of 50, 100, 150, 200 and 255; for example, 100/255 is
        ' about 39% for "40%". Alpha is replaced rather than scaled, so choosing 20% and then 100%
        ' makes the changed pixels fully opaque again. When MB is Nothing, TransBrush returns
        ' Nothing and the Bitmap copy throws; the Catch swallows that and MB is not reassigned.
        Try
            Select Case cbo_Alpha.Text

                Case "20%"
                    MB = New Bitmap(TransBrush(MB, 50))
                    Pre.Image = MB
                Case "40%"
                    MB = New Bitmap(TransBrush(MB, 100))
                    Pre.Image = MB
                Case "60%"
                    MB = New Bitmap(TransBrush(MB, 150))
                    Pre.Image = MB
                Case "80%"
                    MB = New Bitmap(TransBrush(MB, 200))
                    Pre.Image = MB
                Case "100%"
                    MB = New Bitmap(TransBrush(MB, 255))
                    Pre.Image = MB
            End Select
        Catch
        End Try

    End Sub


    ''' <summary>
    ''' Sets each pixel's alpha to AlphaValue and keeps its red, green and blue, except pixels that
    ''' are zero in all four channels, which stay as they are. It edits the bitmap it receives
    ''' through GetPixel and SetPixel and returns that same object, which is why callers wrap the
    ''' result in New Bitmap. Example: ARGB (255, 10, 20, 30) with AlphaValue 100 becomes (100, 10,
    ''' 20, 30).
    ''' </summary>
    Private Function TransBrush(ByVal Bitmap As Bitmap, ByVal AlphaValue As Integer) As Bitmap

        If Not Bitmap Is Nothing Then

            Dim C As Color
            Dim X, Y As Int32

            For X = 0 To Bitmap.Width - 1

                For Y = 0 To Bitmap.Height - 1

                    C = Bitmap.GetPixel(X, Y)

                    ' Opaque black (255, 0, 0, 0) is not skipped because its alpha is nonzero;
                    ' only fully transparent black is left unchanged.
                    If C.A = 0 And C.R = 0 And C.G = 0 And C.B = 0 Then

                    Else
                        Bitmap.SetPixel(X, Y, Color.FromArgb(AlphaValue, C.R, C.G, C.B))
                    End If

                Next


            Next

            Return Bitmap
        End If

    End Function 'ALPHA BRUSH!

    ''' <summary>
    ''' Fills Lst_Lib through DAFunk.GetCollectionOfBitmaps from the tiles folder under the startup
    ''' path. Lst_Lib_SelectedIndexChanged builds file paths from the same folder.
    ''' </summary>
    Private Sub ResetLib()
        DAFunk.GetCollectionOfBitmaps(Lst_Lib, (Application.StartupPath & "/tiles/"))

    End Sub

    Private Sub Lst_Lib_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lst_Lib.SelectedIndexChanged

        ' A missing file, or no selection at all (which yields a path ending in "/tiles/.bmp"),
        ' throws inside the Try and is ignored before SMap is reassigned.
        Try

            Dim StripFile As String
            ' The list item is used as a name without extension; for example, "wall" becomes
            ' StartupPath & "/tiles/wall.bmp".
            StripFile = (Application.StartupPath & "/tiles/") & Lst_Lib.SelectedItem & ".bmp"
            SMap = New Bitmap(StripFile)
            ' StripUmap starts as a new bitmap the same size as SMap.
            StripUmap = New Bitmap(SMap.Width, SMap.Height)
            StripUmap.MakeTransparent(Color.Transparent)
            DungeonArt.Main.LoadImage(Strip, SMap)

            ResetBox()

        Catch
        End Try

    End Sub

    Private Sub Cbo_TexAlpha_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cbo_TexAlpha.SelectedIndexChanged

        Try
            ' Uses the same label-to-alpha mapping as cbo_Alpha, applied to TX and its tex
            ' preview.
            Select Case Cbo_TexAlpha.Text
                Case "20%"
                    TX = New Bitmap(TransBrush(TX, 50))
                    tex.Image = TX
                Case "40%"
                    TX = New Bitmap(TransBrush(TX, 100))
                    tex.Image = TX
                Case "60%"
                    TX = New Bitmap(TransBrush(TX, 150))
                    tex.Image = TX
                Case "80%"
                    TX = New Bitmap(TransBrush(TX, 200))
                    tex.Image = TX
                Case "100%"
                    TX = New Bitmap(TransBrush(TX, 255))
                    tex.Image = TX
            End Select
        Catch : End Try

    End Sub

    Private Sub Mnu_Saveas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mnu_Saveas.Click
        SaveMapAs()

    End Sub

    ''' <summary>
    ''' Sets StrokeColor and this panel's colour only; Colval and Txt_Alpha stay as they were.
    ''' </summary>
    Private Sub P_Stroke_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles P_Stroke.DoubleClick

        If CD1.ShowDialog() = DialogResult.Cancel Then
            Exit Sub
        End If

        StrokeColor = CD1.Color
        P_Stroke.BackColor = StrokeColor


    End Sub

    Private Sub l_stroke_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles l_stroke.DoubleClick


        If CD1.ShowDialog() = DialogResult.Cancel Then
            Exit Sub
        End If

        StrokeColor = CD1.Color
        l_stroke.BackColor = StrokeColor
        ' Colval is set before Txt_Alpha.Text because changing that text fires
        ' Txt_Alpha_TextChanged, which writes the alpha into whichever colour Colval names. In the
        ' other order, the previously targeted colour would receive this colour's alpha.
        Colval = Col.stroke
        l_style.Text = "Stroke"
        Txt_Alpha.Text = StrokeColor.A


    End Sub

    Private Sub L_Fill_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles L_Fill.DoubleClick


        If CD1.ShowDialog() = DialogResult.Cancel Then
            Exit Sub
        End If


        FillColor = CD1.Color
        L_Fill.BackColor = FillColor
        ' Same order as the stroke label: Colval first, then Txt_Alpha, so the text change lands
        ' on FillColor.
        Colval = Col.fore
        l_style.Text = "Fill"
        Txt_Alpha.Text = FillColor.A


    End Sub

    Private Sub l_stroke_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles l_stroke.Click
        ' A single click only points the alpha box at the stroke colour and shows that colour's
        ' current alpha.
        Colval = Col.stroke
        Txt_Alpha.Text = StrokeColor.A
        l_style.Text = "Stroke"


    End Sub

    Private Sub L_Fill_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles L_Fill.Click
        ' Points the alpha box at FillColor; Colval is again set before the text so the
        ' TextChanged handler targets the fill.
        Colval = Col.fore
        Txt_Alpha.Text = FillColor.A
        l_style.Text = "Fill"

    End Sub

    ''' <summary>
    ''' UndoC is read as a 1-based Collection, so Item(Count) is its last entry. That entry becomes
    ''' BG and is then removed; for example, with 3 entries, entry 3 is restored and 2 remain. The
    ''' menu item is disabled once the collection is empty, and errors are ignored.
    ''' </summary>
    Private Sub Mnu_Undo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mnu_Undo.Click

        Dim i As Int32 = UndoC.Count

        If i = 0 Then
            Me.Mnu_Undo.Enabled = False
            Exit Sub

        End If


        Try

            BG = UndoC.Item(i)
            UndoC.Remove(i)
            canvas.BackgroundImage = BG

            If UndoC.Count = 0 Then
                Me.Mnu_Undo.Enabled = False
                Exit Sub
            End If


        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Val reads the leading number of the text, so "abc" gives 0 and "300" is clamped to 255.
    ''' Colval, set by the colour label handlers, decides whether FillColor or StrokeColor takes the
    ''' new alpha, and red, green and blue are kept.
    ''' </summary>
    Private Sub Txt_Alpha_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Txt_Alpha.TextChanged

        Dim V As Int32
        V = Val(Txt_Alpha.Text)


        If V > 255 Then
            V = 255
        End If

        If V < 0 Then
            V = 0
        End If

        Select Case Colval

            Case Col.fore

                FillColor = Color.FromArgb(V, FillColor.R, FillColor.G, FillColor.B)
                L_Fill.BackColor = FillColor

            Case Col.stroke
                StrokeColor = Color.FromArgb(V, StrokeColor.R, StrokeColor.G, StrokeColor.B)
                l_stroke.BackColor = StrokeColor

        End Select

    End Sub

    ''' <summary>
    ''' Selecting all the text on mouse down and on focus lets a typed value replace the old one;
    ''' both handlers use late binding on sender.
    ''' </summary>
    Private Sub Txt_Alpha_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Txt_Alpha.MouseDown
        sender.selectionstart = 0
        sender.selectionlength = Len(sender.text)

    End Sub


    Private Sub Txt_Alpha_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Txt_Alpha.Enter

        sender.selectionstart = 0
        sender.selectionlength = Len(sender.text)

    End Sub

    ''' <summary>
    ''' FrmNew receives this form through Init before it is shown.
    ''' </summary>
    Private Sub Mnu_New_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mnu_New.Click
        Dim fNew As New FrmNew
        fNew.Init(Me)
        fNew.Show()

    End Sub
End Class
