Imports System.IO
Imports System.Reflection
Imports DungeonArt
Imports DungeonArt.EvdaLia

''' <summary>
''' Drives DungeonArt's main form the way its user does: menus, toolbar, panels and the canvas.
''' </summary>
Public Class Form1Tests

    ''' <summary>
    ''' Instance plus NonPublic finds private and protected members (the form's fields, a control's
    ''' On... methods and the toolbar's GetButtonBounds) but not public ones.
    ''' </summary>
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic

    ''' <summary>
    ''' Show followed by DoEvents lets the form's Load handler and first layout run before a test
    ''' reads its sizes or fields.
    ''' </summary>
    Private Shared Function Start() As Form1
        Dim f As New Form1
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' Reads one of the form's private fields.
    ''' </summary>
    Private Shared Function Field(ByVal f As Form1, ByVal name As String) As Object
        ' An unknown field name makes GetField return Nothing, so the test fails with a
        ' NullReferenceException rather than an assertion message.
        Return GetType(Form1).GetField(name, Flags).GetValue(f)
    End Function

    ''' <summary>
    ''' Calls a control's protected On... method, so its events fire as for a real user.
    ''' </summary>
    Private Shared Sub Raise(ByVal c As Control, ByVal method As String, ByVal e As EventArgs)
        ' The lookup matches on the argument's exact runtime type, so a MouseEventArgs selects the
        ' OnMouse... overload and EventArgs.Empty selects OnClick or OnScroll.
        c.GetType().GetMethod(method, Flags, Nothing, New Type() {e.GetType()}, Nothing).Invoke(c, New Object() {e})
        ' DoEvents runs whatever messages the handler queued, such as invalidations or menu
        ' clicks, before the test checks the result.
        Application.DoEvents()
    End Sub

    Private Shared Function Mouse(ByVal button As MouseButtons, ByVal x As Integer, ByVal y As Integer) As MouseEventArgs
        ' The click count is always one and the wheel delta zero, which is all the canvas and
        ' strip handlers are given here.
        Return New MouseEventArgs(button, 1, x, y, 0)
    End Function

    Private Shared Sub ClickToolbar(ByVal f As Form1, ByVal index As Integer)
        ' The toolbar reports each button's rectangle itself, so the click lands on the button's
        ' centre whatever the button sizes are.
        Dim bounds As Rectangle = f.DotNetToolbar1.GetType().GetMethod("GetButtonBounds", Flags).Invoke(f.DotNetToolbar1, New Object() {index})
        Dim x As Integer = bounds.X + bounds.Width \ 2
        Dim y As Integer = bounds.Y + bounds.Height \ 2
        ' Down and up at the same point, with no move between them, is what the toolbar needs to
        ' register a press of that button.
        Raise(f.DotNetToolbar1, "OnMouseDown", Mouse(MouseButtons.Left, x, y))
        Raise(f.DotNetToolbar1, "OnMouseUp", Mouse(MouseButtons.Left, x, y))
    End Sub

    ''' <summary>
    ''' Drags on the canvas with the left button from one point to another and lets go.
    ''' </summary>
    Private Shared Sub Drag(ByVal c As Control, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        Raise(c, "OnMouseDown", Mouse(MouseButtons.Left, x1, y1))
        Raise(c, "OnMouseMove", Mouse(MouseButtons.Left, x2, y2))
        Raise(c, "OnMouseUp", Mouse(MouseButtons.Left, x2, y2))
        ' The extra move with no button held runs the hover path after release, as a real pointer
        ' would still be over the control.
        Raise(c, "OnMouseMove", Mouse(MouseButtons.None, x2, y2))
    End Sub

    ''' <summary>
    ''' Answers the next modal dialog with the given result, as a click on its button would, and
    ''' tells whether one was shown.
    ''' </summary>
    Private Class DialogAnswer
        Public Shown As Boolean = False
        ''' <summary>
        ''' The timer ticks on the UI message loop, which a modal dialog's own loop keeps pumping,
        ''' so Tick fires while ShowDialog is still blocked.
        ''' </summary>
        Private WithEvents Ticker As New Timer With {.Interval = 100}
        Private ReadOnly Result As DialogResult

        Public Sub New(ByVal result As DialogResult)
            Me.Result = result
            ' The timer starts at construction, so the DialogAnswer must be made before the call
            ' that opens the dialog; if no modal form ever appears it keeps ticking and Shown
            ' stays False.
            Ticker.Start()
        End Sub

        Private Sub Ticker_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Ticker.Tick
            For Each frm As Form In Application.OpenForms
                If frm.Modal Then
                    Ticker.Stop()
                    Shown = True
                    ' Setting DialogResult on a modal form ends ShowDialog with that value, just
                    ' as a button with that result would.
                    frm.DialogResult = Result
                    Exit Sub
                End If
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Writes a tile sheet into the program's tiles folder, white with a red corner and a magenta
    ''' block, and chooses it in the Library.
    ''' </summary>
    Private Shared Function ChooseSheet(ByVal f As Form1, ByVal name As String) As String
        ' The file goes into the tiles folder under the startup path, which is where the Library
        ' list looks; callers delete the returned path in their Finally blocks.
        Dim path As String = Application.StartupPath & "/tiles/" & name & ".bmp"
        Dim sheet As New Bitmap(60, 40)
        Dim g As Graphics = Graphics.FromImage(sheet)
        g.Clear(Color.White)
        g.FillRectangle(Brushes.Red, 0, 0, 5, 5)
        ' The 60 by 40 sheet has red at 0–4,0–4 and magenta at 10–14,0–4, so a 20 by 20 box at the
        ' origin holds both; later tests expect red to survive and magenta to come out with alpha
        ' 0.
        g.FillRectangle(New SolidBrush(Color.Magenta), 10, 0, 5, 5)
        g.Dispose()
        sheet.Save(path, Imaging.ImageFormat.Bmp)
        ' This menu item is clicked before selecting the name so that the list has been refilled
        ' and contains the new sheet.
        f.MenuItem17.PerformClick()
        f.Lst_Lib.SelectedItem = name
        Application.DoEvents()
        Return path
    End Function

    <Fact>
    Public Sub StartShowsCanvasToolbarStatusAndDockedPanels()
        Dim f As Form1 = Start()
        Try
            Assert.Equal(New Size(640, 480), f.canvas.Size)
            Assert.Equal(7, f.DotNetToolbar1.Buttons.Count)
            Assert.Equal(6, f.MainMenu1.MenuItems.Count)
            Assert.True(f.Sb1.Visible)
            ' The Laystring field must already hold a saved layout once the form has shown, before
            ' any panel has been moved.
            Assert.False(String.IsNullOrEmpty(Field(f, "Laystring")))
            For Each c As DockingSuite.DockControl In New DockingSuite.DockControl() {f.DockControl1, f.DockControl2, f.DockControl3, f.DockControl4, f.DockControl5}
                Assert.IsType(Of DockingSuite.DockHost)(c.Parent.Parent)
            Next
            ' Sharing a parent means panels four and six start tabbed together in one container.
            Assert.Same(f.DockControl4.Parent, f.DockControl6.Parent)
            Assert.True(f.DockHost2.Visible)
            Assert.False(f.DockHost4.Visible)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub NewDocumentMakesABlankMapOfTheChosenSize()
        Dim f As Form1 = Start()
        Try
            Dim cancelled As New FrmNew
            cancelled.Init(f)
            cancelled.Show()
            cancelled.TrackBar1.Value = 300
            ' Setting Value does not raise Scroll, so OnScroll is called to make the dialog take
            ' up the new size.
            Raise(cancelled.TrackBar1, "OnScroll", EventArgs.Empty)
            cancelled.Cmd_Cancel.PerformClick()
            ' After Cancel the canvas must keep its starting 640 width.
            Assert.Equal(640, f.canvas.Width)

            Dim fNew As New FrmNew
            fNew.Init(f)
            fNew.Show()
            fNew.TrackBar1.Value = 500
            Raise(fNew.TrackBar1, "OnScroll", EventArgs.Empty)
            fNew.TrackBar2.Value = 800
            Raise(fNew.TrackBar2, "OnScroll", EventArgs.Empty)
            fNew.Cmd_Ok.PerformClick()
            ' OK must give a 500 by 800 canvas, reset the title to Untitled and dispose the
            ' dialog.
            Assert.Equal(New Size(500, 800), f.canvas.Size)
            Assert.Equal("Untitled", f.StatusBarPanel1.Text)
            Assert.True(fNew.IsDisposed)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub OpenReadsABitmapAndRefusesABadFile()
        ' GetTempFileName creates empty files; good is overwritten with a real 30 by 20 bitmap and
        ' bad with text.
        Dim good As String = Path.GetTempFileName()
        Dim bad As String = Path.GetTempFileName()
        Try
            Dim map As New Bitmap(30, 20)
            map.Save(good, Imaging.ImageFormat.Bmp)
            File.WriteAllText(bad, "not a bitmap")
            Assert.Equal(New Size(30, 20), DAFunk.OpenFreeImage(good).Size)
            ' Assert.Throws matches the exact type, so unreadable content must raise a plain
            ' Exception, not a subclass.
            Assert.Throws(Of Exception)(Function() DAFunk.OpenFreeImage(bad))
            ' A path that does not exist must fail with the message File Not Valid.
            Assert.Equal("File Not Valid", Assert.Throws(Of Exception)(Function() DAFunk.OpenFreeImage(bad & ".none")).Message)
        Finally
            File.Delete(good)
            File.Delete(bad)
        End Try
    End Sub

    <Fact>
    Public Sub SaveWritesTheMapAndAsksForANameWhenUntitled()
        Dim f As Form1 = Start()
        Dim saved As String = Path.GetTempFileName()
        Try
            ' The status panel text is used as the save target, so pointing it at a temp file
            ' makes Save write there without a dialog.
            f.StatusBarPanel1.Text = saved
            f.Mnu_Save.PerformClick()
            ' Using releases the bitmap's hold on the file so the Finally block can delete it.
            Using written As New Bitmap(saved)
                Assert.Equal(New Size(640, 480), written.Size)
            End Using

            f.StatusBarPanel1.Text = "Untitled"
            ' With the title Untitled, Save must open a dialog; cancelling it leaves the title
            ' unchanged.
            Dim answer As New DialogAnswer(DialogResult.Cancel)
            f.Mnu_Save.PerformClick()
            Assert.True(answer.Shown)
            Assert.Equal("Untitled", f.StatusBarPanel1.Text)
        Finally
            f.Close()
            File.Delete(saved)
        End Try
    End Sub

    <Fact>
    Public Sub ExitClosesTheProgram()
        Dim f As Form1 = Start()
        f.Mnu_Exit.PerformClick()
        Application.DoEvents()
        ' No Finally is needed because Exit must already have disposed the form.
        Assert.True(f.IsDisposed)
    End Sub

    <Fact>
    Public Sub UndoGoesBackAtMostTwoClicksThenGreysOut()
        Dim f As Form1 = Start()
        Try
            ' Toolbar button 2 selects draw mode 2, whose drag leaves black at the sampled points
            ' on the white map.
            ClickToolbar(f, 2)
            Drag(f.canvas, 10, 10, 50, 50)
            Drag(f.canvas, 100, 10, 150, 50)
            Drag(f.canvas, 200, 10, 250, 50)
            ' The three drags cover x 10–50, 100–150 and 200–250, each through y 30, so each
            ' sample tests one drag on its own.
            Assert.Equal(Color.Black.ToArgb(), Field(f, "BG").GetPixel(200, 30).ToArgb())
            f.Mnu_Undo.PerformClick()
            Assert.Equal(Color.White.ToArgb(), Field(f, "BG").GetPixel(200, 30).ToArgb())
            Assert.True(f.Mnu_Undo.Enabled)
            ' The second undo clears the drag at x 100 but keeps the one at x 10, and then Undo
            ' greys out, so at most two steps are held.
            f.Mnu_Undo.PerformClick()
            Assert.Equal(Color.White.ToArgb(), Field(f, "BG").GetPixel(100, 30).ToArgb())
            Assert.Equal(Color.Black.ToArgb(), Field(f, "BG").GetPixel(10, 30).ToArgb())
            Assert.False(f.Mnu_Undo.Enabled)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub PreviewShowsTheMapAndAClickClosesIt()
        Dim f As Form1 = Start()
        Try
            f.Mnu_PreMap.PerformClick()
            Application.DoEvents()
            ' Single fails if the preview window was not opened or was opened twice.
            Dim pre As frmPre = Application.OpenForms.OfType(Of frmPre)().Single()
            Assert.Equal(New Size(640, 480), pre.PicPre.Size)
            ' A click on the picture must close and dispose the preview window.
            Raise(pre.PicPre, "OnClick", EventArgs.Empty)
            Assert.True(pre.IsDisposed)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub SetFontTakesTheChosenFontAndCancelKeepsTheOld()
        Dim f As Form1 = Start()
        Try
            Dim before As Font = Field(f, "MainFont")
            ' The font dialog is preloaded with a 20 point serif font so that the OK case has a
            ' known size to check.
            f.Fd1.Font = New Font(FontFamily.GenericSerif, 20)
            Dim cancel As New DialogAnswer(DialogResult.Cancel)
            f.Mnu_SetFont.PerformClick()
            Assert.True(cancel.Shown)
            ' Cancel must leave the very same Font object, not an equal copy.
            Assert.Same(before, Field(f, "MainFont"))

            Dim ok As New DialogAnswer(DialogResult.OK)
            f.Mnu_SetFont.PerformClick()
            Assert.True(ok.Shown)
            Assert.Equal(20.0F, Field(f, "MainFont").Size)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub LibraryListsTheSheetsAndShowsTheChosenOne()
        Dim f As Form1 = Start()
        Dim sheet As String = ChooseSheet(f, "librarytest")
        Try
            ' The list must also hold entries named m1 and m2 next to the written sheet.
            Assert.Contains("m1", f.Lst_Lib.Items.Cast(Of String)())
            Assert.Contains("m2", f.Lst_Lib.Items.Cast(Of String)())
            ' The strip and the SMap field both take the 60 by 40 size of the chosen sheet.
            Assert.Equal(New Size(60, 40), f.Strip.Size)
            Assert.Equal(New Size(60, 40), Field(f, "SMap").Size)
        Finally
            f.Close()
            File.Delete(sheet)
        End Try
    End Sub

    <Fact>
    Public Sub SelectionBoxHandlesMoveAndSizeInFivePixelStepsAtLeastTen()
        Dim f As Form1 = Start()
        Try
            ' The box starts at 0,0,20,20; the 23,21 drag snaps to 25,20 in five pixel steps and
            ' keeps the 20 by 20 size.
            Drag(f.Strip, 10, 10, 33, 31)
            Assert.Equal(New Rectangle(25, 20, 20, 20), Field(f, "MainRect"))
            Assert.Equal("GridSize : (20 X 20)", f.Sb1.Panels(1).Text)

            Dim handle As Rectangle = Field(f, "WidthRect")
            ' Dragging the width handle to x 58 gives 58 − 25 = 33, which rounds to 35.
            Drag(f.Strip, handle.X + 2, handle.Y + 2, 58, handle.Y + 2)
            Assert.Equal(35, Field(f, "MainRect").Width)

            handle = Field(f, "HeightRect")
            ' Dragging the height handle to y 22 gives 22 − 20 = 2, which is raised to the floor
            ' of 10.
            Drag(f.Strip, handle.X + 2, handle.Y + 2, handle.X + 2, 22)
            Assert.Equal(10, Field(f, "MainRect").Height)
            ' The status text is expected to update only on a later move with no button held.
            Raise(f.Strip, "OnMouseMove", Mouse(MouseButtons.None, 1, 1))
            Assert.Equal("GridSize : (35 X 10)", f.Sb1.Panels(1).Text)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub StripMenuCopiesTheBoxToBrushAndTextureAndResets()
        Dim f As Form1 = Start()
        Dim sheet As String = ChooseSheet(f, "striptest")
        Try
            ' Items 0 and 1 copy the box into the MB and TX fields, both checked below.
            f.StripCM.MenuItems(0).PerformClick()
            f.StripCM.MenuItems(1).PerformClick()
            For Each name As String In New String() {"MB", "TX"}
                Dim copy As Bitmap = Field(f, name)
                Assert.Equal(New Size(20, 20), copy.Size)
                ' Red at 2,2 comes straight from the sheet's red corner.
                Assert.Equal(Color.Red.ToArgb(), copy.GetPixel(2, 2).ToArgb())
                ' Pixel 12,2 lies in the magenta block, which the copy must turn fully
                ' transparent.
                Assert.Equal(0, copy.GetPixel(12, 2).A)
            Next

            Drag(f.Strip, 10, 10, 33, 31)
            ' Item 3 must put the box back to 0,0,20,20.
            f.StripCM.MenuItems(3).PerformClick()
            Assert.Equal(New Rectangle(0, 0, 20, 20), Field(f, "MainRect"))
        Finally
            f.Close()
            File.Delete(sheet)
        End Try
    End Sub

    <Fact>
    Public Sub ToolbarPicksTheModeAndTheCanvasDrawsWithIt()
        Dim f As Form1 = Start()
        Try
            ClickToolbar(f, 2)
            Assert.True(f.D2.Pushed)
            Assert.Equal(2, CInt(Field(f, "DrawModes")))
            f.Ch_DrawFilled.Checked = True
            Drag(f.canvas, 10, 10, 60, 60)
            ' Mode 2 with Ch_DrawFilled checked fills the dragged rectangle, and the point 35,35
            ' lies inside it.
            Assert.Equal(Color.Blue.ToArgb(), Field(f, "BG").GetPixel(35, 35).ToArgb())
            ' Dragged from the bottom right up to the top left.
            Drag(f.canvas, 200, 200, 150, 150)
            Assert.Equal(Color.Blue.ToArgb(), Field(f, "BG").GetPixel(175, 175).ToArgb())

            ' Picking button 6 must release D2, so only one mode is pushed at a time.
            ClickToolbar(f, 6)
            Assert.False(f.D2.Pushed)
            Assert.Equal(6, CInt(Field(f, "DrawModes")))
            ' Mode 6 with an empty Txt_Text must leave the map white.
            Drag(f.canvas, 100, 100, 100, 100)
            Assert.Equal(Color.White.ToArgb(), Field(f, "BG").GetPixel(105, 105).ToArgb())

            f.Txt_Text.Text = "WWWW"
            Drag(f.canvas, 100, 100, 100, 100)
            Dim drawn As Boolean = False
            ' Any non-white pixel along y 105 from x 100 to 140 counts as drawn text.
            For x As Integer = 100 To 140
                If Field(f, "BG").GetPixel(x, 105).ToArgb() <> Color.White.ToArgb() Then drawn = True
            Next
            Assert.True(drawn)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub RotateMirrorAndFlipChangeTheBrush()
        Dim f As Form1 = Start()
        Dim sheet As String = ChooseSheet(f, "brushtest")
        Try
            f.StripCM.MenuItems(0).PerformClick()
            f.Cmd_Mirror.PerformClick()
            ' Mirroring a 20-pixel-wide copy moves red from x 2 to 20 − 1 − 2 = 17.
            Assert.Equal(Color.Red.ToArgb(), Field(f, "MB").GetPixel(17, 2).ToArgb())
            f.Cmd_Flip.PerformClick()
            ' The flip moves it in the same way from y 2 to y 17.
            Assert.Equal(Color.Red.ToArgb(), Field(f, "MB").GetPixel(17, 17).ToArgb())

            Dim handle As Rectangle = Field(f, "WidthRect")
            ' Dragging the width handle to x 30 makes the box 30 by 20 before it is copied again.
            Drag(f.Strip, handle.X + 2, handle.Y + 2, 30, handle.Y + 2)
            f.StripCM.MenuItems(0).PerformClick()
            f.Cmd_Rotate.PerformClick()
            ' Rotation must swap the copy to 20 by 30 and set GW and GH to match.
            Assert.Equal(New Size(20, 30), Field(f, "MB").Size)
            Assert.Equal(20, Field(f, "GW"))
            Assert.Equal(30, Field(f, "GH"))
        Finally
            f.Close()
            File.Delete(sheet)
        End Try
    End Sub

    <Fact>
    Public Sub AlphaListsSetBrushAndTextureTransparency()
        Dim f As Form1 = Start()
        Try
            ' Setting Text alone must apply the change; 40% is expected to give alpha 100 and 20%
            ' alpha 50.
            f.cbo_Alpha.Text = "40%"
            Assert.Equal(100, Field(f, "MB").GetPixel(5, 5).A)
            f.Cbo_TexAlpha.Text = "20%"
            Assert.Equal(50, Field(f, "TX").GetPixel(5, 5).A)
            ' Changing TX's alpha must leave MB's at 100.
            Assert.Equal(100, Field(f, "MB").GetPixel(5, 5).A)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub StrokeListSetsThePenWidth()
        Dim f As Form1 = Start()
        Try
            ' The pen width starts at 20 before any choice is made.
            Assert.Equal(20, Field(f, "Stroke"))
            f.cbo_Stroke.Text = "5"
            Assert.Equal(5, Field(f, "Stroke"))
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub SwatchesPickColoursAndAlphaSetsTheChosenOne()
        Dim f As Form1 = Start()
        Try
            f.CD1.Color = Color.Red
            Dim answer As New DialogAnswer(DialogResult.OK)
            ' A double-click on the stroke swatch opens the colour dialog, preloaded with red, and
            ' must also show alpha 255.
            Raise(f.l_stroke, "OnDoubleClick", EventArgs.Empty)
            Assert.True(answer.Shown)
            Assert.Equal(Color.Red.ToArgb(), Field(f, "StrokeColor").ToArgb())
            Assert.Equal("255", f.Txt_Alpha.Text)

            ' A click on the fill swatch makes Fill the target of later alpha edits.
            Raise(f.L_Fill, "OnClick", EventArgs.Empty)
            Assert.Equal("Fill", f.l_style.Text)
            ' Alpha text above 255 is expected to clamp to 255.
            f.Txt_Alpha.Text = "300"
            Assert.Equal(255, Field(f, "FillColor").A)
            ' 12px must give alpha 12 from its leading digits, and only the fill colour changes.
            f.Txt_Alpha.Text = "12px"
            Assert.Equal(12, Field(f, "FillColor").A)
            Assert.Equal(255, Field(f, "StrokeColor").A)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ResetWindowsBringsBackTheStartingLayout()
        Dim f As Form1 = Start()
        Try
            ' The layout string of the whole dock host gives one value to compare before and after
            ' the changes.
            Dim start As String = f.DockHost1.LayoutInfo.GetLayout()
            f.DockPanel1.Pop()
            f.DockControl6.Pop()
            f.DockPanel3.AutoHide = True
            Assert.NotEqual(start, f.DockHost1.LayoutInfo.GetLayout())
            ' This menu item must rebuild the starting layout, including the tab grouping of
            ' panels four and six.
            f.MenuItem7.PerformClick()
            Application.DoEvents()
            Assert.Equal(start, f.DockHost1.LayoutInfo.GetLayout())
            Assert.Same(f.DockHost2, f.DockControl1.Parent.Parent)
            Assert.Same(f.DockControl4.Parent, f.DockControl6.Parent)

            ' Tile Strips dropped into the Brush/Texture tab strip, as a drag by its caption does.
            f.DockHost2.Controls.Remove(f.DockPanel1)
            ' A dock control moved into another panel's tab group must also be put back by the
            ' reset.
            f.DockPanel5.Controls.Add(f.DockControl1)
            f.MenuItem7.PerformClick()
            Application.DoEvents()
            Assert.Equal(start, f.DockHost1.LayoutInfo.GetLayout())
        Finally
            f.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The addresses the xdg-open stand-in has been handed, waiting a little for them to arrive.
    ''' </summary>
    Private Shared Function Opened(ByVal count As Integer) As String()
        Dim record As String = Environment.GetEnvironmentVariable("DUNGEONART_OPENED")
        If String.IsNullOrEmpty(record) Then record = "/tmp/dungeonart-opened.txt"
        Dim lines As String() = New String() {}
        ' This polls up to 50 times at 100 ms, about five seconds, because the opener writes the
        ' record from another process.
        For i As Integer = 1 To 50
            If File.Exists(record) Then lines = File.ReadAllLines(record)
            ' If fewer lines than count ever arrive, whatever was read is returned, so the
            ' assertion fails and shows it.
            If lines.Length >= count Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return lines
    End Function

    Private Shared Sub ClearOpened()
        Dim record As String = Environment.GetEnvironmentVariable("DUNGEONART_OPENED")
        If String.IsNullOrEmpty(record) Then record = "/tmp/dungeonart-opened.txt"
        ' File.Delete ignores a missing file; clearing first keeps earlier entries from meeting
        ' the count.
        File.Delete(record)
    End Sub

    <Fact>
    Public Sub HelpItemsOpenTheirAddresses()
        Dim f As Form1 = Start()
        Try
            ClearOpened()
            ' Each help item adds one line, so the second item's address is the second line.
            f.MenuItem10.PerformClick()
            Assert.Equal(New String() {"http://www.mapmaker.example"}, Opened(1))
            f.MenuItem12.PerformClick()
            Assert.Equal("http://www.mapmaker.example/maps.html", Opened(2)(1))
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AboutOpensAndCloses()
        Dim f As Form1 = Start()
        Try
            f.MenuItem13.PerformClick()
            f.MenuItem13.PerformClick()
            Dim abouts As FrmAbout() = Application.OpenForms.OfType(Of FrmAbout)().ToArray()
            ' Two clicks must give two About windows, so it is shown without blocking.
            Assert.Equal(2, abouts.Length)
            For Each about As FrmAbout In abouts
                about.Close()
            Next
            Assert.Empty(Application.OpenForms.OfType(Of FrmAbout)())
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub EMailErrorsOpensAMailtoLinkWithSubjectAndBody()
        Dim f As Form1 = Start()
        Try
            ClearOpened()
            f.MenuItem15.PerformClick()
            ' The expected link percent-encodes the body, with its ending CRLF written as %0D%0A.
            Assert.Equal("mailto:support@mapmaker.example?subject=DungeonArt-Error&body=Please%2C%20tell%20me%20what%20you%20where%20doing%20and%20what%20happened%3A%0D%0A", Opened(1)(0))
        Finally
            f.Close()
        End Try
    End Sub
End Class
