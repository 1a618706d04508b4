' Loads and edits the map document on the form, and drives the tile-strip picker from which
' brushes and textures are cut. On load, newDoc builds a white background bitmap (BG) and a
' transparent overlay (Umap), and loads the strip from m1.bmp and the default brush and texture
' from m2.bmp. The mouse handlers on Strip move and resize the red selection box MainRect through
' three handle rectangles, and DoRange redraws them. Its context menu copies the selected strip
' region into the brush (MB) or the texture (TX). Clicks on the canvas then stamp MB or text onto
' Umap in the mode chosen on the toolbar.
Imports System
Imports System.io
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports DungeonArt.EvdaLia

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Keeps a copy of the given bitmap rather than a reference, so later drawing does not change
    ''' the snapshot. When a third entry arrives, the entry at index 1 is removed, so the list stays
    ''' at two entries.
    ''' </summary>
    Private Sub Canvas_Undo(ByVal Bitmap As Bitmap)
        UndoMap = New Bitmap(Bitmap)
        UndoC.Add(UndoMap)
        If UndoC.Count = 3 Then UndoC.Remove(1)

    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both bitmaps are opened by newDoc without any check, so startup stops here if either one
        ' is missing. End ends the whole process at once, so nothing after this line runs.
        If Not System.IO.File.Exists(Application.StartupPath & "/tiles/m1.bmp") Then
            MessageBox.Show("The main tile strip 'm1.bmp' is missing. DungeonArt must have this bitmap to operate. Please, reinstall the program to replace this file or create a new one and name it 'm1.bmp' and place it in the tiles directory.", "DungeonArt-[Missing tile strip]", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.Close()
            End
        End If
        If Not System.IO.File.Exists(Application.StartupPath & "/tiles/m2.bmp") Then
            MessageBox.Show("The default brush 'm2.bmp' is missing. DungeonArt must have this bitmap to operate. Please, reinstall the program to replace this file or create a new one and name it 'm2.bmp' and place it in the tiles directory.", "DungeonArt-[Missing tile strip]", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.Close()
            End
        End If
        Call LoadContextMenus()
        ' Must run after LoadContextMenus and before the alpha and colour defaults, because it
        ' builds the bitmaps and previews that those controls act on.
        Call newDoc(640, 480)
        cbo_Stroke.Text = 20
        cbo_Alpha.Text = "100%"
        Cbo_TexAlpha.Text = "100%"
        ResetLib()
        L_Fill.BackColor = FillColor
        l_stroke.BackColor = StrokeColor
        MiscFunkies.ForceTextBoxNumeric(Txt_Alpha, True)
        ' Stores the dock layout as it is at startup.
        Laystring = DockHost1.LayoutInfo.GetLayout()
    End Sub

    ''' <summary>
    ''' Can be called again for a new document, because every bitmap is rebuilt from the given size
    ''' and from the strip files on disk. The brush and the texture are both reset to the m2.bmp
    ''' image.
    ''' </summary>
    Sub newDoc(ByVal Width As Integer, ByVal Height As Integer)
        canvas.Width = Width
        canvas.Height = Height
        ' Umap is the drawing layer, shown as canvas.Image when painting. BG sits behind it as the
        ' canvas background.
        Umap = New Bitmap(Width, Height)
        BG = New Bitmap(Width, Height)
        SMap = New Bitmap(Application.StartupPath & "/tiles/m1.bmp")
        DungeonArt.Main.LoadImage(Strip, SMap)
        Call ResetBox()
        DoRange()
        MB = New Bitmap(Application.StartupPath & "/tiles/m2.bmp")
        DungeonArt.Main.LoadMainImage(Pre, MB)
        TX = New Bitmap(Application.StartupPath & "/tiles/m2.bmp")
        DungeonArt.Main.LoadMainImage(tex, TX)
        Dim Graphic As Graphics
        Graphic = Graphics.FromImage(Umap)
        ' Cleared to transparent so that the white BG shows through wherever nothing has been
        ' painted.
        Graphic.Clear(Color.Transparent)
        Graphic.Dispose()
        Graphic = Graphics.FromImage(BG)
        Graphic.Clear(Color.White)
        canvas.BackgroundImage = BG
        Graphic.Dispose()
    End Sub


    ''' <summary>
    ''' Puts the selection back to a 20x20 box at the strip origin. Each handle is then placed from
    ''' MainRect: MoveRect centred inside it, WidthRect centred on the right edge, and HeightRect on
    ''' the bottom edge, offset by half of WidthRect's width.
    ''' </summary>
    Private Sub ResetBox()
        MainRect.Width = 20
        MainRect.Height = 20
        MainRect.X = 0
        MainRect.Y = 0
        ' The "/" operator gives a Double, which is rounded back to Integer when assigned. For
        ' example, a 20-wide box with a 6-wide handle gives X = 0 + (10 - 3) = 7.
        MoveRect.X = (MainRect.X + (MainRect.Width / 2 - MoveRect.Width / 2))
        MoveRect.Y = (MainRect.Y + (MainRect.Height / 2 - MoveRect.Height / 2))
        WidthRect.Y = (MainRect.Y + (MainRect.Height / 2 - WidthRect.Height / 2))
        WidthRect.X = (MainRect.X + (MainRect.Width - WidthRect.Width / 2))
        HeightRect.Y = (MainRect.Y + (MainRect.Height - WidthRect.Width / 2))
        HeightRect.X = (MainRect.X + (MainRect.Width / 2 - WidthRect.Width / 2))
        DoRange()
    End Sub

    ''' <summary>
    ''' Redraws only the overlay StripUmap: it clears it, outlines MainRect and MoveRect, and draws
    ''' the two resize handles as white-filled squares so they stand out. Every change to the
    ''' rectangles must be followed by this call, or the strip shows stale handles.
    ''' </summary>
    Public Sub DoRange()
        Dim Graphic As Graphics
        Graphic = Graphics.FromImage(StripUmap)
        Graphic.Clear(Color.Transparent)
        Graphic.DrawRectangle(Pens.Red, MainRect)
        Graphic.DrawRectangle(Pens.Red, MoveRect)
        Graphic.FillRectangle(Brushes.White, WidthRect)
        Graphic.DrawRectangle(Pens.Red, WidthRect)
        Graphic.FillRectangle(Brushes.White, HeightRect)
        Graphic.DrawRectangle(Pens.Red, HeightRect)
        Strip.Image = StripUmap
        Graphic.Dispose()
    End Sub


#Region " Canvas Context Menus "

    ''' <summary>
    ''' Builds the strip's right-click menu. Each item is wired to its handler through AddressOf
    ''' instead of a Handles clause.
    ''' </summary>
    Private Sub LoadContextMenus()
        Dim Brush As MenuItem = New MenuItem("Apply To Brush", AddressOf BrushToBrush)
        Dim Texture As MenuItem = New MenuItem("Apply To Texture", AddressOf BrushToTexture)
        Dim Rect As MenuItem
        Dim Separator As MenuItem = New MenuItem("-")
        Rect = New MenuItem("Reset Selection Box", AddressOf MResetBox)
        With StripCM.MenuItems
            .Add(Brush)
            .Add(Texture)
            .Add(Separator)
            .Add(Rect)
        End With
    End Sub

    Private Sub BrushToBrush(ByVal sender As Object, ByVal e As EventArgs)
        Dim Graphic As Graphics
        Try
            ' Copies the selected MainRect region of SMap, pixel for pixel, into a new bitmap of
            ' the same size, which becomes the brush. A zero or negative selection size makes the
            ' Bitmap constructor throw, which lands in the Catch below.
            MB = New Bitmap(MainRect.Width, MainRect.Height)
            Graphic = Graphics.FromImage(MB)
            Graphic.DrawImage(SMap, New Rectangle(0, 0, MainRect.Width, MainRect.Height), MainRect, GraphicsUnit.Pixel)
            ' Magenta in the strip is the transparency key, so those pixels are not stamped.
            MB.MakeTransparent(Color.Magenta)
            DungeonArt.Main.LoadMainImage(Pre, MB)
            ' A fresh brush starts fully opaque, whatever alpha was picked for the previous one.
            cbo_Alpha.Text = "100%"
            Graphic.Dispose()
        Catch
            ' Any failure is reported with only a beep. The Graphics object may still be Nothing
            ' at this point if the bitmap was never created.
            Beep()
            If Graphic IsNot Nothing Then Graphic.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Same as BrushToBrush, but the region goes into TX, which the Text mode uses as the fill for
    ''' texture text.
    ''' </summary>
    Private Sub BrushToTexture(ByVal sender As Object, ByVal e As EventArgs)
        Dim Graphic As Graphics
        Try
            TX = New Bitmap(MainRect.Width, MainRect.Height)
            Graphic = Graphics.FromImage(TX)
            Graphic.DrawImage(SMap, New Rectangle(0, 0, MainRect.Width, MainRect.Height), MainRect, GraphicsUnit.Pixel)
            TX.MakeTransparent(Color.Magenta)
            DungeonArt.Main.LoadMainImage(tex, TX)
            Cbo_TexAlpha.Text = "100%"
            Graphic.Dispose()
        Catch
            Beep()
            If Graphic IsNot Nothing Then Graphic.Dispose()
        End Try
    End Sub


    Private Sub MResetBox(ByVal sender As Object, ByVal e As EventArgs)
        Call ResetBox()
    End Sub

    ''' <summary>
    ''' Snaps Y to the nearest multiple of GridSizeY. In VB, CInt(True) is -1, so a remainder above
    ''' half a cell adds one whole cell. For example, Y=13 with grid 5 gives remainder 3, and 3 &gt;
    ''' 2.5, so 13-3+5 = 15; Y=12 gives 12-2-0 = 10.
    ''' </summary>
    Private Function GridY(ByVal Y As Integer, ByVal GridSizeY As Integer) As Integer
        Dim YRemainder As Integer
        YRemainder = Y Mod GridSizeY
        ' get the ynearest gridsize to the y position
        GridY = Y - YRemainder - (CInt((YRemainder > GridSizeY / 2)) * GridSizeY)
    End Function

    ''' <summary>
    ''' Same rounding as GridY on the X axis. For example, X=27 with grid 5 gives remainder 2, which
    ''' is not above 2.5, so the result is 25.
    ''' </summary>
    Private Function GridX(ByVal X As Integer, ByVal GridSizeX As Integer) As Integer
        Dim XRemainder As Integer
        XRemainder = X Mod GridSizeX
        ' get the xnearest gridsize to the x position
        GridX = X - XRemainder - (CInt((XRemainder > GridSizeX / 2)) * GridSizeX)
    End Function

    Private Sub Strip_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Strip.MouseMove
        XX = e.Y
        YY = e.Y
        ' GW and GH carry the selection size to canvas_MouseDown, where they are the grid step for
        ' grid-snapped painting.
        GW = MainRect.Width
        GH = MainRect.Height
        Sb1.Panels(1).Text = "GridSize : (" & GW & " X " & GH & ")"
        ' The cursor is reset only when the left button is not held. The hit tests below run in
        ' order, so where handles overlap, the last match (HeightRect) decides the cursor.
        If e.Button <> MouseButtons.Left Then
            Strip.Cursor = Cursors.Default
        End If
        If MoveRect.Contains(e.X, e.Y) Then
            Strip.Cursor = Cursors.SizeAll
        End If

        If WidthRect.Contains(e.X, e.Y) Then
            Strip.Cursor = Cursors.SizeWE
        End If

        If HeightRect.Contains(e.X, e.Y) Then
            Strip.Cursor = Cursors.SizeNS
        End If

        ' RMoveMode is set once in Strip_MouseDown, so a drag keeps acting on the same handle even
        ' when the pointer leaves it.
        Select Case RMoveMode

            Case MMode.MoveMain
                If (e.Button = MouseButtons.Left) Then
                    ' Centres the box on the pointer, snapped to 5 px. For example, width 20 and
                    ' e.X=37 give 37-10 = 27, which snaps to 25.
                    MainRect.X = GridX((e.X - MainRect.Width / 2), 5)
                    MainRect.Y = GridY((e.Y - MainRect.Height / 2), 5)
                    MoveRect.X = (MainRect.X + (MainRect.Width / 2 - MoveRect.Width / 2))
                    MoveRect.Y = (MainRect.Y + (MainRect.Height / 2 - MoveRect.Height / 2))
                    WidthRect.Y = (MainRect.Y + (MainRect.Height / 2 - WidthRect.Height / 2))
                    WidthRect.X = (MainRect.X + (MainRect.Width - WidthRect.Width / 2))
                    HeightRect.Y = (MainRect.Y + (MainRect.Height - WidthRect.Width / 2))
                    HeightRect.X = (MainRect.X + (MainRect.Width / 2 - WidthRect.Width / 2))
                    DoRange()
                End If


            Case MMode.MoveWidth
                If (e.Button = MouseButtons.Left) Then
                    ' The left edge stays fixed and the right edge follows the pointer: the width
                    ' is the snapped distance from MainRect.X. WidthRect.Y is not recomputed
                    ' because the height does not change.
                    WidthRect.X = GridX((e.X - WidthRect.Width / 2), 5)
                    MainRect.Width = GridX((e.X - MainRect.X), 5)
                    MoveRect.X = (MainRect.X + (MainRect.Width / 2 - MoveRect.Width / 2))
                    MoveRect.Y = (MainRect.Y + (MainRect.Height / 2 - MoveRect.Height / 2))
                    HeightRect.Y = (MainRect.Y + (MainRect.Height - WidthRect.Width / 2))
                    HeightRect.X = (MainRect.X + (MainRect.Width / 2 - WidthRect.Width / 2))
                    DoRange()
                End If


            Case MMode.MoveHeight
                If (e.Button = MouseButtons.Left) Then
                    ' Mirror of MoveWidth on the vertical axis: the top edge stays fixed and the
                    ' height follows the pointer, snapped to 5 px.
                    HeightRect.Y = GridY((e.Y - WidthRect.Width / 2), 5)
                    MainRect.Height = GridY((e.Y - MainRect.Y), 5)
                    MoveRect.X = (MainRect.X + (MainRect.Width / 2 - MoveRect.Width / 2))
                    MoveRect.Y = (MainRect.Y + (MainRect.Height / 2 - MoveRect.Height / 2))
                    WidthRect.Y = (MainRect.Y + (MainRect.Height / 2 - WidthRect.Height / 2))
                    WidthRect.X = (MainRect.X + (MainRect.Width - WidthRect.Width / 2))
                    DoRange()
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Chooses the drag mode by hit-testing the handles at the press point. MoveRect wins over
    ''' WidthRect, and WidthRect over HeightRect, when the point lies in more than one.
    ''' </summary>
    Private Sub Strip_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Strip.MouseDown
        If MoveRect.Contains(e.X, e.Y) Then
            RMoveMode = MMode.MoveMain
        ElseIf WidthRect.Contains(e.X, e.Y) Then
            RMoveMode = MMode.MoveWidth
        ElseIf HeightRect.Contains(e.X, e.Y) Then
            RMoveMode = MMode.MoveHeight
        Else
            RMoveMode = MMode.MoveNone
        End If
    End Sub

    Private Sub Strip_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Strip.MouseUp
        ' Ends the drag. Width is checked first, so the height is only raised to the 10 px minimum
        ' on a release where the width is already 10 or more.
        RMoveMode = MMode.MoveNone
        If MainRect.Width < 10 Then
            MainRect.Width = 10
            MoveRect.X = (MainRect.X + (MainRect.Width / 2 - MoveRect.Width / 2))
            MoveRect.Y = (MainRect.Y + (MainRect.Height / 2 - MoveRect.Height / 2))
            WidthRect.Y = (MainRect.Y + (MainRect.Height / 2 - WidthRect.Height / 2))
            WidthRect.X = (MainRect.X + (MainRect.Width - WidthRect.Width / 2))
            HeightRect.Y = (MainRect.Y + (MainRect.Height - WidthRect.Width / 2))
            HeightRect.X = (MainRect.X + (MainRect.Width / 2 - WidthRect.Width / 2))
            DoRange()
        ElseIf MainRect.Height < 10 Then
            MainRect.Height = 10
            MoveRect.X = (MainRect.X + (MainRect.Width / 2 - MoveRect.Width / 2))
            MoveRect.Y = (MainRect.Y + (MainRect.Height / 2 - MoveRect.Height / 2))
            WidthRect.Y = (MainRect.Y + (MainRect.Height / 2 - WidthRect.Height / 2))
            WidthRect.X = (MainRect.X + (MainRect.Width - WidthRect.Width / 2))
            HeightRect.Y = (MainRect.Y + (MainRect.Height - WidthRect.Width / 2))
            HeightRect.X = (MainRect.X + (MainRect.Width / 2 - WidthRect.Width / 2))
            DoRange()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Un-pushes every mode button and then pushes the one whose tooltip matches. The tooltip text
    ''' is the key, so it must match these strings exactly. An unmatched tooltip leaves every button
    ''' un-pushed and DrawModes unchanged.
    ''' </summary>
    Private Sub DotNetToolbar1_ButtonClick(ByVal sender As Object, ByVal e As DotNetWidgets.DotNetToolbarItemClickEventArgs) Handles DotNetToolbar1.ButtonClick
        D0.Pushed = False
        D1.Pushed = False
        D2.Pushed = False
        D3.Pushed = False
        D4.Pushed = False
        D5.Pushed = False
        D6.Pushed = False
        Select Case e.Button.ToolTipText
            Case "None"
                D0.Pushed = True
                DrawModes = DMode.None
            Case "Paint"
                D1.Pushed = True
                DrawModes = DMode.Paint
            Case "Box"
                D2.Pushed = True
                DrawModes = DMode.Box
            Case "Circle"
                D3.Pushed = True
                DrawModes = DMode.Circle
            Case "Free"
                D4.Pushed = True
                DrawModes = DMode.Free
            Case "Line"
                D5.Pushed = True
                DrawModes = DMode.Line
            Case "Text"
                D6.Pushed = True
                DrawModes = DMode.Text
        End Select
    End Sub

    Private Sub canvas_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles canvas.MouseDown
        Mnu_Undo.Enabled = True
        ' A snapshot is taken before any drawing, so Undo has a state to return to. This also
        ' happens in DMode.None, because the Select comes after it.
        Call Canvas_Undo(BG)
        DoSave = True
        ' Records where the press started on Da before any drawing call uses it.
        Da.MouseStartX = e.X
        Da.MouseStartY = e.Y

        Select Case DrawModes

            Case DMode.None
                Exit Sub
                ' drawmodes are determined by buttons clicked on the toolbar
            Case DMode.Paint
                ' With DrawToGrid set, GW and GH (the current strip selection size) are passed as
                ' the grid step for the stamp.
                If DrawToGrid = True Then
                    If (e.Button = MouseButtons.Left) Then
                        Umap = Da.PaintImage(Umap, MB, GW, GH)
                        canvas.Image = Umap
                    Else
                        Dim Graphic As Graphics
                        Graphic = Graphics.FromImage(Umap)
                        Graphic.Clear(Color.Transparent)
                        Umap = Da.PaintImage(Umap, MB, GW, GH)
                        canvas.Image = Umap
                        Graphic.Dispose()
                    End If
                Else
                    If (e.Button = MouseButtons.Left) Then
                        Umap = Da.PaintImage(Umap, MB)
                        canvas.Image = Umap
                    Else
                        Dim Graphic As Graphics
                        Graphic = Graphics.FromImage(Umap)
                        Graphic.Clear(Color.Transparent)
                        Umap = Da.PaintImage(Umap, MB)
                        canvas.Image = Umap
                        Graphic.Dispose()
                    End If
                End If


            Case DMode.Box

            Case DMode.Circle

            Case DMode.Free

            Case DMode.Line

            Case DMode.Text
                ' each moust click will add text to the map.
                If Txt_Text.Text = "" Then
                    Exit Sub
                Else
                    If (e.Button = MouseButtons.Left) Then
                        ' DrawTexture picks between filling the text with the TX texture or with
                        ' the plain stroke colour.
                        If DrawTexture = True Then
                            Umap = Da.TextureText(Umap, Txt_Text.Text, MainFont, TX)
                            canvas.Image = Umap
                        Else
                            Umap = Da.ColorText(Umap, Txt_Text.Text, MainFont, StrokeColor)
                            canvas.Image = Umap
                        End If
                    Else
                        ' Other buttons clear the overlay, then draw the text with the texture
                        ' whatever DrawTexture is set to.
                        Dim Graphic As Graphics
                        Graphic = Graphics.FromImage(Umap)
                        Graphic.Clear(Color.Transparent)
                        Umap = Da.TextureText(Umap, Txt_Text.Text, MainFont, TX)
                        canvas.Image = Umap
                        Graphic.Dispose()
                    End If
                End If
        End Select
    End Sub

End Class
