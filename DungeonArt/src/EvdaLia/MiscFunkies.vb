Imports System.io
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Web
Imports System.Web.Mail
Imports System.Security.Cryptography
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Threading

#Region "MiscFunkies.vb"
Namespace EvdaLia
    Public Class MiscFunkies
        'Searching for a file on the path.
        Declare Function SearchPath Lib "kernel32" _
 (ByVal path As String, ByVal fileName As String, ByVal extension As String, ByVal bufferLength As Integer, ByVal buffer As System.Text.StringBuilder, ByVal filePart As String) As Integer

        Declare Function GetWindowLong Lib "user32" (ByVal hWnd As Integer, ByVal nIndex As Integer) As Integer
        Declare Function SetWindowLong Lib "user32" (ByVal hWnd As Integer, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer


        ' Creates a wait procedure in my program.
        Private Const SND_ASYNC As Integer = &H1 ' play asynchronously
        Declare Function PlaySound Lib "winmm.dll" (ByVal lpszName As String, ByVal hModule As Integer, ByVal dwFlags As Integer) As Integer
        Public Shared Function Wait(ByVal TRBSeconds As Double) As Double
            Dim EndTime As Object
            Dim StartTime As Object
            Dim Seconds As Object
            Seconds = TRBSeconds
            StartTime = Microsoft.VisualBasic.DateAndTime.Timer
            Do Until Microsoft.VisualBasic.DateAndTime.Timer >= StartTime + Seconds
                System.Windows.Forms.Application.DoEvents()
            Loop
            EndTime = Microsoft.VisualBasic.DateAndTime.Timer
            Wait = EndTime - StartTime
        End Function


        Public Shared Function StringToFormattedCodeString(ByVal Source As String) As String
            Dim FormattedString As New System.Text.StringBuilder()
            Dim Literal As Boolean
            Dim LastCharWasLiteral As Boolean
            Dim Ch As Char
            Dim I As Integer
            If (Source Is Nothing) OrElse (Source.Length = 0) Then
                Return """"""
            End If
            For I = 0 To Source.Length - 1
                Ch = Source.Chars(I)
                If Not Char.IsControl(Ch) Then
                    If Not Literal Then
                        FormattedString.Append("""")
                        Literal = True
                    End If
                    FormattedString.Append(Ch)
                    If Ch = """" Then
                        FormattedString.Append(Ch)
                    End If
                    LastCharWasLiteral = False
                Else
                    If Literal Then
                        FormattedString.Append(""" & ")
                        Literal = False
                    End If
                    Select Case Asc(Ch)
                        Case 0
                            FormattedString.Append("ControlChars.NullChar & ")
                        Case 13
                            FormattedString.Append("ControlChars.Cr & ")
                        Case 10
                            FormattedString.Append("ControlChars.Lf & ")
                        Case 9
                            FormattedString.Append("ControlChars.Tab & ")
                        Case Else
                            FormattedString.Append("Chr(")
                            FormattedString.Append(Asc(Ch).ToString)
                            FormattedString.Append(") & ")
                    End Select
                    LastCharWasLiteral = True
                End If
            Next
            If Literal Then
                FormattedString.Append("""")
            ElseIf LastCharWasLiteral Then
                FormattedString.Remove(FormattedString.Length - 3, 3)
            End If
            Return FormattedString.ToString().Replace("ControlChars.Cr & ControlChars.Lf", "ControlChars.CrLf")
        End Function


        'Saves a text File
        Public Shared Function SaveTextFile(ByVal FilePath As String, ByVal FileContent As String, Optional ByVal Append As Boolean = False) As Boolean
            Dim objStreamWriter As StreamWriter
            Try
                'Pass the file path and the file name to the StreamWriter constructor.
                objStreamWriter = New StreamWriter(FilePath, Append)
                'Write the text.
                objStreamWriter.Write(FileContent)

                SaveTextFile = True
            Catch ex As Exception
                SaveTextFile = False
            Finally
                'Close the file
                If Not (objStreamWriter Is Nothing) Then objStreamWriter.Close()
            End Try
        End Function


        'Loads a text File
        Public Shared Function LoadTextFile(ByVal FilePath As String) As String
            Dim fileReader As String
            Dim objStreamReader As StreamReader
            Try
                'Pass the file path and the file name to the StreamReader constructor.
                objStreamReader = New StreamReader(FilePath)
                'Read the whole text.
                fileReader = objStreamReader.ReadToEnd
            Finally
                'Close the file
                If Not (objStreamReader Is Nothing) Then objStreamReader.Close()
            End Try
            Return fileReader
        End Function
        Public Shared Function ProperCase(ByVal stringIn As String) As String
            Dim i As Integer
            Dim prevChar As String = " "
            Dim thisChar As String
            Dim strBuff As New StringBuilder(stringIn.ToLower())
            'Single pass through string
            For i = 0 To strBuff.Length - 1
                thisChar = strBuff.Chars(i)
                If (prevChar < "a" Or prevChar > "z" _
                   And prevChar < "à") _
                   AndAlso (thisChar >= "a" And thisChar <= "z" _
                   Or (prevChar >= "à" Or prevChar <= "þ")) Then
                    'Handles AN adding UCase at beginning or after space
                    strBuff.Replace(strBuff.Chars(i), thisChar.ToUpper, i, 1)
                End If
                prevChar = thisChar
            Next i
            'Return the result
            Return strBuff.ToString()
        End Function

        Public Shared Function SearchFileOnPath(ByVal fileName As String, Optional ByVal searchDirs As String = "") As String
            ' search for a file in the current directory and then on the PATH environment variable
            Dim valueBuffer As New StringBuilder(260)
            SearchPath(searchDirs, fileName, Nothing, valueBuffer.Capacity, valueBuffer, Nothing)
            Return valueBuffer.ToString()
        End Function
        ' Force a TextBox control so that it accepts numeric data only.
        Public Shared Sub ForceTextBoxNumeric(ByVal ctl As System.Windows.Forms.TextBox, Optional ByVal force As Boolean = True)
            ' retrieve the style of the control
            Dim style As Integer = GetWindowLong(ctl.Handle.ToInt32, -16)
            If force Then
                ' if asked to force numeric data, add the ES_NUMBER style
                style = style Or &H2000
            Else
                ' otherwise remove that style
                style = style And (Not &H2000)
            End If
            ' update the control
            SetWindowLong(ctl.Handle.ToInt32, -16, style)
        End Sub
        Public Shared Sub SaveBinaryData(ByVal path As String, ByVal o As Object)
            ' save or update an object into a file
            Dim fs As New System.IO.FileStream(path, System.IO.FileMode.Create)
            Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            Try
                bf.Serialize(fs, o)
            Finally
                fs.Close()
            End Try
        End Sub
        Public Shared Function LoadBinaryData(ByVal path As String) As Object
            ' get an object from a file
            Dim fs As New System.IO.FileStream(path, System.IO.FileMode.Open)
            Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            Try
                LoadBinaryData = bf.Deserialize(fs)
            Finally
                fs.Close()
            End Try
        End Function
        Public Shared Function PlayWAV(ByVal fileName As String) As Boolean
            ' play a WAV file asynchronously
            Return (PlaySound(fileName, 0, SND_ASYNC) <> 0)
        End Function
        Public Shared Function PlayWAV(ByVal fileName As String, ByVal synchronousMode As Boolean) As Boolean
            If synchronousMode Then
                ' play the WAV file synchronously
                Return (PlaySound(fileName, 0, 0) <> 0)
            Else
                ' play the WAV file asynchronously
                Return (PlaySound(fileName, 0, SND_ASYNC) <> 0)
            End If
        End Function
        ' Make it easier to add the name of any files created or modified
        ' by a Visual Basic application to the Documents menu in the 
        ' Windows Taskbar.
        ' To add a file to this menu, declare a reference to the 
        ' Win32 SHAddToRecentDocs function (or the appropriate Shell declaration 
        ' if .NET is used). Then call it each time you save a file.
        ' Pass a fully qualified file name to add a file to the list.
        ' Provide an empty string ("") if you want to clear the list.
        Declare Function SHAddToRecentDocs Lib "shell32" (ByVal uFlags As Integer, ByVal filePath As String) As Integer
        ' constants used to control the behavior of the SHAddToRecentDocs function
        Private Const SHARD_PATHA As Integer = &H2
        Public Sub AddToRecentDocs(ByVal fileName As String)
            If fileName = "" Then
                ' clear the Recent Docs list
                SHAddToRecentDocs(SHARD_PATHA, Nothing)
            Else
                ' add a file to the Recent Docs list
                SHAddToRecentDocs(SHARD_PATHA, fileName)
            End If
        End Sub
        ' Perform a better check about the presence of a given font.
        Public Shared Function IsFontInstalled(ByRef fontName As String, Optional ByRef fontSize As Single = 8) As Boolean
            ' the return value
            Dim ok As Boolean
            Try
                ' Create a Font object with the given name and size.
                Dim fnt As New System.Drawing.Font(fontName, fontSize)
                ' input font name is in current locale code page (usually 1252).
                ' .NET framework internally stores font names in 
                ' current UI culture encoding (usually 1033)
                ok = (fnt.FontFamily.Name = fontName)
                fontName = fnt.FontFamily.Name
                fontSize = fnt.Size
                fnt.Dispose()
            Catch
                ' if an exception is trapped, assume the font is not installed
                ok = False
            End Try
            ' return the result of this function
            Return ok
        End Function
    End Class


    'Email Related Functions class
    Public Class MailFunkies
        Public Shared Function SendEmail(ByVal EmailAddress As String, Optional ByVal Subject As String = "", Optional ByVal Body As String = "") As Boolean
            Dim EmailLink As String

            SendEmail = True
            EmailLink = EmailAddress
            If LCase(Left$(EmailLink, 7)) <> "mailto:" Then EmailLink = "mailto:" & EmailLink
            If Subject <> "" Then
                EmailLink = EmailLink & "?subject=" & Uri.EscapeDataString(Subject)
            End If
            If Body <> "" Then
                EmailLink = EmailLink & IIf(Subject = "", "?", "&")
                EmailLink = EmailLink & "body=" & Uri.EscapeDataString(Body)
            End If
            Try
                If Not FileFunk.ShellSomething(EmailLink) Then SendEmail = False
            Catch
                SendEmail = False
            End Try
        End Function

        'Function to send emails with one attachment
        Shared Sub SendMailOneAttachment(ByVal From As String, ByVal sendTo As String, ByVal Subject As String, ByVal Body As String, Optional ByVal AttachmentFile As String = "", Optional ByVal CC As String = "", Optional ByVal BCC As String = "", Optional ByVal SMTPServer As String = "")
            Try
                Dim Email As New MailMessage
                With Email

                    .To = sendTo
                    .From = From

                    .Subject = Subject
                    .Body = Body

                    .BodyFormat = Web.Mail.MailFormat.Text

                    If CC <> "" Then .Cc = CC
                    If BCC <> "" Then .Bcc = BCC
                    If FileExists(AttachmentFile) Then .Attachments.Add(New MailAttachment(AttachmentFile))
                End With

                If SMTPServer <> "" Then SmtpMail.SmtpServer = SMTPServer

                SmtpMail.Send(Email)
            Catch ex As Exception
                Throw ex
            End Try
        End Sub


        'Function to send emails with more than one attachments
        Shared Sub SendMailMultipleAttachments(ByVal From As String, ByVal sendTo As String, ByVal Subject As String, ByVal Body As String, Optional ByVal AttachmentFiles As ArrayList = Nothing, Optional ByVal CC As String = "", Optional ByVal BCC As String = "", Optional ByVal SMTPServer As String = "")
            Try
                Dim Email As New MailMessage
                With Email
                    .To = sendTo
                    .From = From

                    .Subject = Subject

                    .Body = Body

                    .BodyFormat = MailFormat.Text

                    If CC <> "" Then .Cc = CC
                    If BCC <> "" Then .Bcc = BCC

                    Dim intMax, intCounter As Integer
                    If Not AttachmentFiles Is Nothing Then
                        intMax = AttachmentFiles.Count - 1
                        For intCounter = 0 To intMax
                            If FileExists(AttachmentFiles.Item(intCounter)) Then .Attachments.Add(New MailAttachment(AttachmentFiles.Item(intCounter)))
                        Next
                    End If
                End With

                If SMTPServer <> "" Then SmtpMail.SmtpServer = SMTPServer

                SmtpMail.Send(Email)
            Catch ex As Exception
                Throw ex
            End Try
        End Sub
        Shared Function FileExists(ByVal FileFullPath As String) As Boolean
            If Trim(FileFullPath) = "" Then Return False
            Dim fExist As New FileInfo(FileFullPath)
            Return fExist.Exists
        End Function
    End Class


    Public Class DAFunk
        '------------------------------------------------------------------
        'DAFunk routines
        '------------------------------------------------------------------


        '----------------------------------------------------
        'Populates a listbox with the names of all bitmap files
        'in a directory the first parameter is the Listbox, the second is the folder in stringformat.
        '---------------------------------------------------------------------
        Shared Sub GetCollectionOfBitmaps(ByVal ListBox As System.Windows.Forms.ListBox, ByVal StrFileName As String)
            ListBox.Items.Clear()
            Dim StrArray() As String = Directory.GetFiles(StrFileName, "*.bmp")
            Dim intLoopKey As Integer
            For intLoopKey = 0 To StrArray.GetUpperBound(0)
                StrArray(intLoopKey) = System.IO.Path.GetFileNameWithoutExtension(StrArray(intLoopKey))
                ListBox.Items.Add(StrArray(intLoopKey))
                StrArray(intLoopKey) = Nothing
            Next
        End Sub
        '--------------------------------------
        'Snapping the Y coordinate to the grid.
        '----------------------------------------
        Shared Function GridY(ByVal Y As Integer, ByVal GridSizeY As Integer) As Integer
            Dim ValidYDistance As Integer
            ValidYDistance = (Y Mod GridSizeY)
            GridY = (Y - ValidYDistance - GridSizeY * (ValidYDistance > (GridSizeY / 2)))
        End Function
        '--------------------------------------
        'Snapping the X coordinate to the grid.
        '-----------------------------------------
        Shared Function GridX(ByVal X As Integer, ByVal GridSizeX As Integer) As Integer
            Dim ValidXDistance As Integer
            ValidXDistance = (X Mod GridSizeX)
            GridX = (X - ValidXDistance - GridSizeX * (ValidXDistance > (GridSizeX / 2)))
        End Function
#Region "Image Property Functions"

        '------------------------------------------------------------------
        'Image Property Functions
        '============================

        Shared Function RotateBitmap(ByVal mBitmap As Bitmap) As Bitmap
            'Rotates a selected Bitmap   
            If mBitmap Is Nothing Then Exit Function
            Dim Image As System.Drawing.Image
            Image = mBitmap
            Image.RotateFlip(RotateFlipType.Rotate90FlipNone)
            Return New Bitmap(Image)
        End Function

        Shared Function MirrorBitmap(ByVal Bitmap As Bitmap) As Bitmap
            'Mirrors The Selected Bitmap   
            If Bitmap Is Nothing Then Exit Function
            Dim Image As System.Drawing.Image
            'A 32 bpp clone: Mono's libgdiplus ignores flips of a bitmap that was drawn on
            Image = Bitmap.Clone(New Rectangle(0, 0, Bitmap.Width, Bitmap.Height), PixelFormat.Format32bppArgb)
            Image.RotateFlip(RotateFlipType.RotateNoneFlipX)
            Return New Bitmap(Image)
        End Function

        Shared Function FlipBitmap(ByVal Bitmap As Bitmap) As Bitmap
            'Flips The Selected Bitmap  
            If Bitmap Is Nothing Then Exit Function
            Dim Image As System.Drawing.Image
            'A 32 bpp clone: Mono's libgdiplus ignores flips of a bitmap that was drawn on
            Image = Bitmap.Clone(New Rectangle(0, 0, Bitmap.Width, Bitmap.Height), PixelFormat.Format32bppArgb)
            Image.RotateFlip(RotateFlipType.RotateNoneFlipY)
            Return New Bitmap(Image)
        End Function

        Function CenterCursorX(ByVal GridXSize As Integer) As Integer
            'Returns the middle of the X axis of the given size
            'In this case the Bitmap GridSize
            Try
                Return (GridXSize / 2)
            Catch Exception As DivideByZeroException
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Function CenterCursorY(ByVal GridYSize As Integer) As Integer
            'Returns the middle of the Y axis of the given size
            'In this case the Bitmap Gridsize
            Try
                Return (GridYSize / 2)
            Catch exception As DivideByZeroException
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Shared Function ResizeRectangle(ByVal Rect As Rectangle, ByVal NewX As Integer, ByVal NewY As Integer, ByVal NewWidth As Integer, ByVal NewHeight As Integer) As Rectangle
            'Changes a selected rectangles properties
            Rect.X = NewX
            Rect.Y = NewY
            Rect.Width = NewWidth
            Rect.Height = NewHeight
            Return Rect
        End Function
#End Region
#Region "Bitmap Related"

        '____________________________________________________
        'Bitmap Related Routines
        '____________________________________________________


        Shared Function SaveBitmap(ByVal StrFileName As String, ByVal Bitmap As Bitmap) As Boolean
            'A straight bitmap saving un-encrypted in the the format of FileName.bmp    
            If Bitmap Is Nothing Then Return False
            Bitmap.Save(StrFileName, System.Drawing.Imaging.ImageFormat.Bmp)
            Return True
        End Function

        Shared Function OpenFreeImage(ByVal StrFileName As String) As Bitmap
            'Opens All Jpeg,gif,Bmp files In Windows               
            'Usage OpenFreeImage("C:\Image.gif")
            If File.Exists(StrFileName) = True Then
                Try

                    Dim NewImage As Image = Image.FromFile(StrFileName)
                    Dim NewBitmap As New Bitmap(NewImage)
                    NewImage.Dispose()
                    Return NewBitmap

                Catch exception As BadImageFormatException
                    Throw New Exception("Not an Image")
                Catch
                    Throw New Exception("Unknown Error")
                End Try
            Else : Throw New Exception("File Not Valid")
            End If
        End Function

        Shared Function GetHtmlColor(ByVal clr As System.Drawing.Color) As Integer
            'This gets you the numeric parameter from the "HTML Color Number" of your favorite   
            'program that says BACKGROUND=#FFFFFF"   
            'Usage: MsgBox(GetHtmlColor(MyPictureBox.BackColor))         
            Return Convert.ToInt32(clr.ToArgb.ToString("x8").Substring(2), 16)
        End Function

        Shared Function FromHTMLColor(ByVal StrHTMLColorNumbers As String) As Color
            'Makes a Color from an HTML numeric string   
            'Usage: MyPictureBox.BackColor = FromHTMLColor("FFFFFF")
            Try
                Return System.Drawing.ColorTranslator.FromHtml("#" & StrHTMLColorNumbers)
            Catch
                Return Color.Black
            End Try
        End Function

        Shared Sub DrawRotateImage(ByVal gr As System.Drawing.Graphics, ByVal bmp As Bitmap, ByVal x As Single, ByVal y As Single, ByVal angle As Single)
            'Draws a bitmap onto any surface at the given position
            'rotated by the given angle in degrees; usually used in a Select or Timer Case.
            angle = angle / (180 / Math.PI)
            Dim x_new2 As Single = x + bmp.Width * Math.Cos(angle)
            Dim y_new2 As Single = y + bmp.Width * Math.Sin(angle)
            Dim x_new1 As Single = x - bmp.Height * Math.Sin(angle)
            Dim y_new1 As Single = y + bmp.Height * Math.Cos(angle)
            Dim DestPoints() As Point = {New Point(CInt(x), CInt(y)), _
                                         New Point(CInt(x_new2), CInt(y_new2)), _
                                         New Point(CInt(x_new1), CInt(y_new1))}
            gr.DrawImage(bmp, DestPoints)
        End Sub

        Sub DrawSkewImage(ByVal gr As System.Drawing.Graphics, ByVal bmp As Bitmap, ByVal x As Single, ByVal y As Single, ByVal dx As Single, ByVal dy As Single)
            'Use this program that allows duplicates of images onto any surface and
            'skews them as they come on the screen. usually called in 
            'a Timer or Select case
            Dim x_new2 As Single = x + bmp.Width
            Dim y_new2 As Single = y + dy
            Dim x_new1 As Single = x + dx
            Dim y_new1 As Single = y + bmp.Height
            Dim DestPoints() As Point = {New Point(CInt(x), CInt(y)), _
                                         New Point(CInt(x_new2), CInt(y_new2)), _
                                         New Point(CInt(x_new1), CInt(y_new1))}
            gr.DrawImage(bmp, DestPoints)
        End Sub
#End Region
    End Class
End Namespace
#End Region
