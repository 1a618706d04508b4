#Region " Imports "
Imports System
Imports System.Drawing
Imports System.Drawing.Graphics
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports DotNetWidgets

Imports System.Data.OleDb
#End Region

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code"

    ''' <summary>
    ''' STAThread is required because Windows Forms clipboard, drag-and-drop and the common dialogs
    ''' declared below (colour, font, open and save) rely on a single-threaded COM apartment.
    ''' Without it those calls can fail at run time.
    ''' </summary>
    <STAThread()> Public Shared Sub Main()
        ' Run shows the form and pumps messages until the form closes. When Run returns, Main ends
        ' and so does the process.
        Application.Run(New Form1)
    End Sub

    ''' <summary>
    ''' Fields declared WithEvents let Handles clauses bind to them. Assigning another instance
    ''' moves those handlers to it, and assigning Nothing detaches them.
    ''' </summary>
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem16 As System.Windows.Forms.MenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    ''' <summary>
    ''' Its click handler sends an error-report email through EvdaLia.MailFunkies.SendEmail, with a
    ''' fixed subject and a body that asks the user to describe what happened.
    ''' </summary>
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents DotNetMenuProvider1 As DotNetWidgets.DotNetMenuProvider
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' MenuItem7_Click passes Laystring to this host's LayoutInfo.SetLayout, so this host is the
    ''' one whose panel arrangement that menu item restores.
    ''' </summary>
    Friend WithEvents DockHost1 As DockingSuite.DockHost
    Friend WithEvents DockHost2 As DockingSuite.DockHost
    Friend WithEvents DockHost3 As DockingSuite.DockHost
    Friend WithEvents DockHost4 As DockingSuite.DockHost
    ''' <summary>
    ''' Every click creates a new FrmAbout and shows it without blocking, so several about windows
    ''' can be open at the same time.
    ''' </summary>
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents DockPanel1 As DockingSuite.DockPanel
    Friend WithEvents DockPanel2 As DockingSuite.DockPanel
    Friend WithEvents DockControl1 As DockingSuite.DockControl
    ''' <summary>
    ''' MenuItem10 and this item both pass a fixed web address to EvdaLia.FileFunk.ShellSomething,
    ''' so each one opens a different page rather than acting on the map.
    ''' </summary>
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents DockControl2 As DockingSuite.DockControl
    Friend WithEvents DockPanel3 As DockingSuite.DockPanel
    Friend WithEvents DockControl3 As DockingSuite.DockControl
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents DockPanel4 As DockingSuite.DockPanel
    Friend WithEvents DockPanel5 As DockingSuite.DockPanel
    Friend WithEvents DockControl4 As DockingSuite.DockControl
    Friend WithEvents DockControl5 As DockingSuite.DockControl
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem

    ''' <summary>
    ''' Dispose releases this container only when disposing is True and the container is not
    ''' Nothing, so the components it holds are freed with the form on an explicit Dispose.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

#End Region

#Region " Declarations  "

    ''' <summary>
    ''' One As clause types every name in the list, so XX and YY are both Integer.
    ''' </summary>
    Dim XX, YY As Integer
#End Region

#Region "Main Stuff"


    Dim DaSave As DungeonArt.EvdaLia.DaImageConverter


    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents DotNetToolbar1 As DotNetWidgets.DotNetToolbar
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem

    ''' <summary>
    ''' The four bitmaps stay Nothing until assigned, so reading any of them earlier throws
    ''' NullReferenceException.
    ''' </summary>
    Dim MB As Bitmap
    Dim TX As Bitmap
    Dim SMap As Bitmap
    Dim UndoMap As Bitmap
    ''' <summary>
    ''' An enum field starts at its zero value, which is DMode.None. Mnu_Open_Click also sets it
    ''' back to None after a load, at the same time as it leaves only D0 pushed.
    ''' </summary>
    Dim DrawModes As DMode
#End Region

#Region " Private Members "

    ''' <summary>
    ''' This is the only argument MenuItem7_Click passes to SetLayout. Nothing in this class assigns
    ''' it, so the layout that gets restored depends on code elsewhere setting it first.
    ''' </summary>
    Dim Laystring As String


#End Region


    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents Mnu_PreMap As System.Windows.Forms.MenuItem
    Friend WithEvents Mnu_SetFont As System.Windows.Forms.MenuItem
    Friend WithEvents Fd1 As System.Windows.Forms.FontDialog
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Ch_DrawToGrid As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Ch_DrawTexture As System.Windows.Forms.CheckBox
    Friend WithEvents Ch_DrawFilled As System.Windows.Forms.CheckBox
    Friend WithEvents ChDrawTextureStroke As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbo_Stroke As DotNetWidgets.FlatComboBox
    Friend WithEvents Cmd_Rotate As System.Windows.Forms.Button
    Friend WithEvents Cmd_Mirror As System.Windows.Forms.Button
    Friend WithEvents Cmd_Flip As System.Windows.Forms.Button
    Friend WithEvents cbo_Alpha As DotNetWidgets.FlatComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Lst_Lib As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents tex As System.Windows.Forms.PictureBox
    Friend WithEvents Cbo_TexAlpha As DotNetWidgets.FlatComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Mnu_New As System.Windows.Forms.MenuItem
    Friend WithEvents Mnu_Open As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents Mnu_Save As System.Windows.Forms.MenuItem
    Friend WithEvents Mnu_Saveas As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents Mnu_Exit As System.Windows.Forms.MenuItem
    Friend WithEvents P_Stroke As System.Windows.Forms.Panel
    Friend WithEvents P_Fill As System.Windows.Forms.Panel
    Friend WithEvents CD1 As System.Windows.Forms.ColorDialog
    Friend WithEvents l_stroke As System.Windows.Forms.Label
    Friend WithEvents L_Fill As System.Windows.Forms.Label
    Friend WithEvents ImageList2 As System.Windows.Forms.ImageList
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Mnu_Open_Click disables this item after it removes every entry from UndoC, because a newly
    ''' opened map has no undo history.
    ''' </summary>
    Friend WithEvents Mnu_Undo As System.Windows.Forms.MenuItem
    Friend WithEvents Txt_Alpha As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents l_style As System.Windows.Forms.Label
    ''' <summary>
    ''' Mnu_Open_Click sets the filter, title and starting folder again on every click and clears
    ''' FileName, so no earlier choice is carried over to the next open.
    ''' </summary>
    Friend WithEvents Of1 As System.Windows.Forms.OpenFileDialog
    ''' <summary>
    ''' SaveMapAs clears FileName before it shows this dialog and again after a successful save.
    ''' Mnu_Open_Click clears it too, so the dialog never offers a previous path.
    ''' </summary>
    Friend WithEvents Sf1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ImageList3 As System.Windows.Forms.ImageList
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents Txt_Text As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Mnu_Save_Click writes to the text of this bar's panel at index 0. It decides between Save
    ''' and Save As from StatusBarPanel1.Text instead, so the two agree only when StatusBarPanel1 is
    ''' the first panel.
    ''' </summary>
    Friend WithEvents Sb1 As System.Windows.Forms.StatusBar
    ''' <summary>
    ''' Its text holds the current file path. It is set after a successful open or Save As, and the
    ''' value "Untitled" makes Mnu_Save_Click fall back to SaveMapAs.
    ''' </summary>
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel3 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel4 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel5 As System.Windows.Forms.StatusBarPanel
    ''' <summary>
    ''' After a load, this is the only tool button left pushed, which matches DrawModes being set to
    ''' DMode.None.
    ''' </summary>
    Friend WithEvents D0 As DotNetWidgets.DotNetToolbarButtonItem
    ''' <summary>
    ''' Mnu_Open_Click releases D1 through D6 one by one. A new tool button added to this set would
    ''' stay pushed after a load unless it is released there as well.
    ''' </summary>
    Friend WithEvents D1 As DotNetWidgets.DotNetToolbarButtonItem
    Friend WithEvents D2 As DotNetWidgets.DotNetToolbarButtonItem
    Friend WithEvents D3 As DotNetWidgets.DotNetToolbarButtonItem
    Friend WithEvents D4 As DotNetWidgets.DotNetToolbarButtonItem
    Friend WithEvents D5 As DotNetWidgets.DotNetToolbarButtonItem
    Friend WithEvents D6 As DotNetWidgets.DotNetToolbarButtonItem
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' After an open succeeds, its Width and Height are set to those of BG, BG becomes its
    ''' BackgroundImage and the control is enabled. Umap is rebuilt at the same size, so the canvas,
    ''' the background and the overlay stay aligned pixel for pixel.
    ''' </summary>
    Friend WithEvents canvas As System.Windows.Forms.PictureBox
    Friend WithEvents Strip As System.Windows.Forms.PictureBox
    Friend WithEvents DockControl6 As DockingSuite.DockControl
    Friend WithEvents StripCM As System.Windows.Forms.ContextMenu
    Friend WithEvents Pre As System.Windows.Forms.PictureBox
End Class
