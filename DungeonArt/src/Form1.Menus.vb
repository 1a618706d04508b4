' Menu handlers for the main form. Opening a bitmap replaces BG, resets the drawing mode, the Umap
' overlay and the undo history, and puts the path in the status bar. Saving writes BG as BMP to
' the status bar path, or goes through SaveMapAs when that text is "Untitled" or the write fails.
' The remaining items restore a dock layout, open web pages, start an error-report email, show the
' about form and call ResetLib.
Imports System.Data.OleDb
Imports System.Web
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.Drawing.Drawing2D
Imports System.Web.Mail

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Of these enums, this file uses only DMode.None, when a map is opened.
    ''' </summary>
    Enum MMode
        MoveNone
        MoveMain
        MoveWidth
        MoveHeight
    End Enum
    Enum DMode
        None
        Paint
        Box
        Circle
        Free
        Line
        Text
    End Enum
    Enum Col
        fore
        stroke
    End Enum

    Private Sub Mnu_Open_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mnu_Open.Click
        Of1.Filter = "*.bmp|*.bmp"
        Of1.FileName = ""
        Of1.Title = "DungeonArt-Save File"
        Of1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim g As Graphics

        Select Case Of1.ShowDialog 'shows the dialog
            Case Windows.Forms.DialogResult.Cancel
                Exit Sub
            Case Windows.Forms.DialogResult.OK

                ' All seven Pushed flags are cleared and the mode set to None before D0 is pushed
                ' again, so exactly one of them ends up pushed.
                D0.Pushed = False
                D1.Pushed = False
                D2.Pushed = False
                D3.Pushed = False
                D4.Pushed = False
                D5.Pushed = False
                D6.Pushed = False
                DrawModes = DMode.None

                D0.Pushed = True

                Try

                    ' The loaded image is copied into a new Bitmap and then disposed. The old BG
                    ' is disposed only after the canvas has been pointed at the new one, so the
                    ' canvas never holds a disposed image.
                    Dim Opened As Bitmap = EvdaLia.DAFunk.OpenFreeImage(Of1.FileName)
                    Dim OldBG As Bitmap = BG
                    BG = New Bitmap(Opened)
                    Opened.Dispose()
                    canvas.Width = BG.Width
                    canvas.Height = BG.Height
                    ' Umap is rebuilt at the new size and cleared to transparent, so it matches
                    ' the canvas and starts empty.
                    Umap = New Bitmap(BG.Width, BG.Height)

                    g = Graphics.FromImage(Umap)


                    g.Clear(Color.Transparent)

                    canvas.BackgroundImage = BG
                    OldBG.Dispose()
                    StatusBarPanel1.Text = Of1.FileName
                    canvas.Enabled = True
                    Sf1.FileName = ""


                    Dim i As Integer
                    ' Removal runs from Count down to 1 so that each index still exists when it is
                    ' removed; with 3 entries it removes 3, then 2, then 1.
                    For i = UndoC.Count To 1 Step -1
                        UndoC.Remove(i)
                    Next
                    Mnu_Undo.Enabled = False

                Catch ex As IndexOutOfRangeException
                    If g IsNot Nothing Then g.Dispose()
                    Exit Sub
                Catch ex As Exception

                    MsgBox(ex.Message, , "DungeonArt2")

                End Try
        End Select


        ' g is still Nothing if loading failed before Graphics.FromImage was reached.
        If g IsNot Nothing Then g.Dispose()
    End Sub

    Private Sub Mnu_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mnu_Save.Click
        ' A status text of "Untitled" is treated as having no known path.
        If StatusBarPanel1.Text = "Untitled" Then
            SaveMapAs()
        Else
            Try
                BG.Save(Sb1.Panels.Item(0).Text, System.Drawing.Imaging.ImageFormat.Bmp)
            Catch

                ' Any failure writing to the stored path falls back to asking for a new one,
                ' without reporting the error.
                SaveMapAs()
            End Try
        End If

    End Sub
    ''' <summary>
    ''' The path is recorded in the status bar only after a successful write, so later Save calls
    ''' reuse it; cancelling changes nothing.
    ''' </summary>
    Private Sub SaveMapAs()


        Sf1.Filter = "*.bmp|*.bmp"
        Sf1.FileName = ""
        Sf1.Title = "DungeonArt-Save File"
        Sf1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

        Select Case Sf1.ShowDialog 'shows the dialog
            Case Windows.Forms.DialogResult.Cancel
                Exit Sub
            Case Windows.Forms.DialogResult.OK
                Try
                    BG.Save(Sf1.FileName, System.Drawing.Imaging.ImageFormat.Bmp)
                    StatusBarPanel1.Text = Sf1.FileName
                    Sf1.FileName = ""
                Catch ex As Exception
                    MsgBox(ex.Message, , "DungeonArt2")
                End Try

        End Select


    End Sub

    Private Sub Mnu_Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Mnu_Exit.Click
        Me.Close()
    End Sub

    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
        DockHost1.LayoutInfo.SetLayout(Laystring)
    End Sub

    Private Sub MenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem10.Click
        EvdaLia.FileFunk.ShellSomething("http://www.mapmaker.example")
    End Sub

    Private Sub MenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem12.Click
        EvdaLia.FileFunk.ShellSomething("http://www.mapmaker.example/maps.html")
    End Sub

    Private Sub MenuItem15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem15.Click
        ' Opens a pre-filled error-report email whose body asks what the user was doing.
        EvdaLia.MailFunkies.SendEmail("support@mapmaker.example", "DungeonArt-Error", "Please, tell me what you where doing and what happened:" & vbCrLf)
    End Sub

    Private Sub MenuItem13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem13.Click
        ' Each click creates and shows a new, modeless about form.
        Dim splash As New FrmAbout
        splash.Show()
    End Sub

    Private Sub MenuItem17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem17.Click
        ResetLib()
    End Sub
End Class
