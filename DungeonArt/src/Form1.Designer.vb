Imports DotNetWidgets
Imports DockingSuite
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Web.Mail


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form1))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.Mnu_New = New System.Windows.Forms.MenuItem
        Me.Mnu_Open = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.Mnu_Save = New System.Windows.Forms.MenuItem
        Me.Mnu_Saveas = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.Mnu_Exit = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.Mnu_Undo = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.Mnu_PreMap = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.Mnu_SetFont = New System.Windows.Forms.MenuItem
        Me.MenuItem16 = New System.Windows.Forms.MenuItem
        Me.MenuItem17 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.MenuItem13 = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.MenuItem12 = New System.Windows.Forms.MenuItem
        Me.MenuItem14 = New System.Windows.Forms.MenuItem
        Me.MenuItem15 = New System.Windows.Forms.MenuItem
        Me.DotNetMenuProvider1 = New DotNetWidgets.DotNetMenuProvider
        Me.ImageList3 = New System.Windows.Forms.ImageList(Me.components)
        Me.Sb1 = New System.Windows.Forms.StatusBar
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel3 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel4 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel5 = New System.Windows.Forms.StatusBarPanel
        Me.DockHost1 = New DockingSuite.DockHost
        Me.DockPanel5 = New DockingSuite.DockPanel
        Me.DockControl4 = New DockingSuite.DockControl
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Pre = New System.Windows.Forms.PictureBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.cbo_Alpha = New DotNetWidgets.FlatComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Cmd_Flip = New System.Windows.Forms.Button
        Me.Cmd_Mirror = New System.Windows.Forms.Button
        Me.Cmd_Rotate = New System.Windows.Forms.Button
        Me.DockControl6 = New DockingSuite.DockControl
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.tex = New System.Windows.Forms.PictureBox
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.Cbo_TexAlpha = New DotNetWidgets.FlatComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.DockPanel4 = New DockingSuite.DockPanel
        Me.DockControl5 = New DockingSuite.DockControl
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.cbo_Stroke = New DotNetWidgets.FlatComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ChDrawTextureStroke = New System.Windows.Forms.CheckBox
        Me.Ch_DrawFilled = New System.Windows.Forms.CheckBox
        Me.Ch_DrawTexture = New System.Windows.Forms.CheckBox
        Me.Ch_DrawToGrid = New System.Windows.Forms.CheckBox
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.l_style = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Txt_Alpha = New System.Windows.Forms.TextBox
        Me.P_Stroke = New System.Windows.Forms.Panel
        Me.l_stroke = New System.Windows.Forms.Label
        Me.P_Fill = New System.Windows.Forms.Panel
        Me.L_Fill = New System.Windows.Forms.Label
        Me.DockHost2 = New DockingSuite.DockHost
        Me.DockPanel2 = New DockingSuite.DockPanel
        Me.DockControl2 = New DockingSuite.DockControl
        Me.Lst_Lib = New System.Windows.Forms.ListBox
        Me.DockPanel1 = New DockingSuite.DockPanel
        Me.DockControl1 = New DockingSuite.DockControl
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Strip = New System.Windows.Forms.PictureBox
        Me.StripCM = New System.Windows.Forms.ContextMenu
        Me.DockHost3 = New DockingSuite.DockHost
        Me.DockPanel3 = New DockingSuite.DockPanel
        Me.DockControl3 = New DockingSuite.DockControl
        Me.Txt_Text = New System.Windows.Forms.TextBox
        Me.DockHost4 = New DockingSuite.DockHost
        Me.DotNetToolbar1 = New DotNetWidgets.DotNetToolbar
        Me.D0 = New DotNetWidgets.DotNetToolbarButtonItem
        Me.D1 = New DotNetWidgets.DotNetToolbarButtonItem
        Me.D2 = New DotNetWidgets.DotNetToolbarButtonItem
        Me.D3 = New DotNetWidgets.DotNetToolbarButtonItem
        Me.D4 = New DotNetWidgets.DotNetToolbarButtonItem
        Me.D5 = New DotNetWidgets.DotNetToolbarButtonItem
        Me.D6 = New DotNetWidgets.DotNetToolbarButtonItem
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.canvas = New System.Windows.Forms.PictureBox
        Me.Fd1 = New System.Windows.Forms.FontDialog
        Me.CD1 = New System.Windows.Forms.ColorDialog
        Me.Of1 = New System.Windows.Forms.OpenFileDialog
        Me.Sf1 = New System.Windows.Forms.SaveFileDialog
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DockHost1.SuspendLayout()
        Me.DockPanel5.SuspendLayout()
        Me.DockControl4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.DockControl6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.DockPanel4.SuspendLayout()
        Me.DockControl5.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.P_Stroke.SuspendLayout()
        Me.P_Fill.SuspendLayout()
        Me.DockHost2.SuspendLayout()
        Me.DockPanel2.SuspendLayout()
        Me.DockControl2.SuspendLayout()
        Me.DockPanel1.SuspendLayout()
        Me.DockControl1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.DockHost3.SuspendLayout()
        Me.DockPanel3.SuspendLayout()
        Me.DockControl3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem5, Me.MenuItem2, Me.MenuItem3, Me.MenuItem4, Me.MenuItem8})
        '
        'MenuItem1
        '
        Me.DotNetMenuProvider1.SetDrawSpecial(Me.MenuItem1, True)
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Mnu_New, Me.Mnu_Open, Me.MenuItem6, Me.Mnu_Save, Me.Mnu_Saveas, Me.MenuItem9, Me.Mnu_Exit})
        Me.MenuItem1.Text = "&File"
        '
        'Mnu_New
        '
        Me.DotNetMenuProvider1.SetDrawSpecial(Me.Mnu_New, True)
        Me.DotNetMenuProvider1.SetImageIndex(Me.Mnu_New, 8)
        Me.Mnu_New.Index = 0
        Me.Mnu_New.Text = "New"
        '
        'Mnu_Open
        '
        Me.DotNetMenuProvider1.SetDrawSpecial(Me.Mnu_Open, True)
        Me.DotNetMenuProvider1.SetImageIndex(Me.Mnu_Open, 7)
        Me.Mnu_Open.Index = 1
        Me.Mnu_Open.Text = "Open"
        '
        'MenuItem6
        '
        Me.DotNetMenuProvider1.SetDrawSpecial(Me.MenuItem6, True)
        Me.MenuItem6.Index = 2
        Me.MenuItem6.Text = "-"
        '
        'Mnu_Save
        '
        Me.DotNetMenuProvider1.SetDrawSpecial(Me.Mnu_Save, True)
        Me.Mnu_Save.Index = 3
        Me.Mnu_Save.Text = "Save"
        '
        'Mnu_Saveas
        '
        Me.DotNetMenuProvider1.SetDrawSpecial(Me.Mnu_Saveas, True)
        Me.Mnu_Saveas.Index = 4
        Me.Mnu_Saveas.Text = "SaveAs"
        '
        'MenuItem9
        '
        Me.DotNetMenuProvider1.SetDrawSpecial(Me.MenuItem9, True)
        Me.MenuItem9.Index = 5
        Me.MenuItem9.Text = "-"
        '
        'Mnu_Exit
        '
        Me.DotNetMenuProvider1.SetDrawSpecial(Me.Mnu_Exit, True)
        Me.Mnu_Exit.Index = 6
        Me.Mnu_Exit.Text = "Exit"
        '
        'MenuItem5
        '
        Me.DotNetMenuProvider1.SetDrawSpecial(Me.MenuItem5, True)
        Me.MenuItem5.Index = 1
        Me.MenuItem5.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Mnu_Undo})
        Me.MenuItem5.Text = "Edit"
        '
        'Mnu_Undo
        '
        Me.DotNetMenuProvider1.SetDrawSpecial(Me.Mnu_Undo, True)
        Me.Mnu_Undo.Index = 0
        Me.Mnu_Undo.Text = "Undo"
        '
        'MenuItem2
        '
        Me.DotNetMenuProvider1.SetDrawSpecial(Me.MenuItem2, True)
        Me.MenuItem2.Index = 2
        Me.MenuItem2.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Mnu_PreMap})
        Me.MenuItem2.Text = "Preview"
        '
        'Mnu_PreMap
        '
        Me.DotNetMenuProvider1.SetDrawSpecial(Me.Mnu_PreMap, True)
        Me.Mnu_PreMap.Index = 0
        Me.Mnu_PreMap.Text = "Map"
        '
        'MenuItem3
        '
        Me.DotNetMenuProvider1.SetDrawSpecial(Me.MenuItem3, True)
        Me.MenuItem3.Index = 3
        Me.MenuItem3.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Mnu_SetFont, Me.MenuItem16, Me.MenuItem17})
        Me.MenuItem3.Text = "Tools"
        '
        'Mnu_SetFont
        '
        Me.DotNetMenuProvider1.SetDrawSpecial(Me.Mnu_SetFont, True)
        Me.Mnu_SetFont.Index = 0
        Me.Mnu_SetFont.Text = "Set Font"
        '
        'MenuItem16
        '
        Me.DotNetMenuProvider1.SetDrawSpecial(Me.MenuItem16, True)
        Me.MenuItem16.Index = 1
        Me.MenuItem16.Text = "-"
        '
        'MenuItem17
        '
        Me.DotNetMenuProvider1.SetDrawSpecial(Me.MenuItem17, True)
        Me.MenuItem17.Index = 2
        Me.MenuItem17.Text = "Refresh Library"
        '
        'MenuItem4
        '
        Me.DotNetMenuProvider1.SetDrawSpecial(Me.MenuItem4, True)
        Me.MenuItem4.Index = 4
        Me.MenuItem4.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem7})
        Me.MenuItem4.Text = "Windows"
        '
        'MenuItem7
        '
        Me.DotNetMenuProvider1.SetDrawSpecial(Me.MenuItem7, True)
        Me.MenuItem7.Index = 0
        Me.MenuItem7.Text = "Reset Windows"
        '
        'MenuItem8
        '
        Me.DotNetMenuProvider1.SetDrawSpecial(Me.MenuItem8, True)
        Me.MenuItem8.Index = 5
        Me.MenuItem8.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem10, Me.MenuItem13, Me.MenuItem11, Me.MenuItem12, Me.MenuItem14, Me.MenuItem15})
        Me.MenuItem8.Text = "Help/About"
        '
        'MenuItem10
        '
        Me.DotNetMenuProvider1.SetDrawSpecial(Me.MenuItem10, True)
        Me.MenuItem10.Index = 0
        Me.MenuItem10.Text = "Online Help"
        '
        'MenuItem13
        '
        Me.DotNetMenuProvider1.SetDrawSpecial(Me.MenuItem13, True)
        Me.MenuItem13.Index = 1
        Me.MenuItem13.Text = "About"
        '
        'MenuItem11
        '
        Me.DotNetMenuProvider1.SetDrawSpecial(Me.MenuItem11, True)
        Me.MenuItem11.Index = 2
        Me.MenuItem11.Text = "-"
        '
        'MenuItem12
        '
        Me.DotNetMenuProvider1.SetDrawSpecial(Me.MenuItem12, True)
        Me.MenuItem12.Index = 3
        Me.MenuItem12.Text = "Maps And Strips"
        '
        'MenuItem14
        '
        Me.DotNetMenuProvider1.SetDrawSpecial(Me.MenuItem14, True)
        Me.MenuItem14.Index = 4
        Me.MenuItem14.Text = "-"
        '
        'MenuItem15
        '
        Me.DotNetMenuProvider1.SetDrawSpecial(Me.MenuItem15, True)
        Me.MenuItem15.Index = 5
        Me.MenuItem15.Text = "E-Mail Errors"
        '
        'DotNetMenuProvider1
        '
        Me.DotNetMenuProvider1.ImageList = Me.ImageList3
        Me.DotNetMenuProvider1.OwnerForm = Me
        '
        'ImageList3
        '
        Me.ImageList3.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList3.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList3.ImageStream = CType(resources.GetObject("ImageList3.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList3.TransparentColor = System.Drawing.Color.Transparent
        '
        'Sb1
        '
        Me.Sb1.Location = New System.Drawing.Point(0, 705)
        Me.Sb1.Name = "Sb1"
        Me.Sb1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1, Me.StatusBarPanel2, Me.StatusBarPanel3, Me.StatusBarPanel4, Me.StatusBarPanel5})
        Me.Sb1.ShowPanels = True
        Me.Sb1.Size = New System.Drawing.Size(1028, 20)
        Me.Sb1.TabIndex = 0
        Me.Sb1.Text = "StatusBar1"
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarPanel1.Width = 562
        '
        'StatusBarPanel2
        '
        Me.StatusBarPanel2.Width = 150
        '
        'DockHost1
        '
        Me.DockHost1.Controls.AddRange(New System.Windows.Forms.Control() {Me.DockPanel5, Me.DockPanel4})
        Me.DockHost1.Dock = System.Windows.Forms.DockStyle.Right
        Me.DockHost1.Location = New System.Drawing.Point(848, 0)
        Me.DockHost1.Name = "DockHost1"
        Me.DockHost1.Size = New System.Drawing.Size(180, 705)
        Me.DockHost1.TabIndex = 1
        Me.DockHost1.Visible = True
        '
        'DockPanel5
        '
        Me.DockPanel5.AutoHide = False
        Me.DockPanel5.Controls.AddRange(New System.Windows.Forms.Control() {Me.DockControl4, Me.DockControl6})
        Me.DockPanel5.DockedHeight = 282
        Me.DockPanel5.DockedWidth = 0
        Me.DockPanel5.Location = New System.Drawing.Point(10, 0)
        Me.DockPanel5.Name = "DockPanel5"
        Me.DockPanel5.SelectedTab = Me.DockControl4
        Me.DockPanel5.Size = New System.Drawing.Size(170, 279)
        Me.DockPanel5.TabIndex = 1
        Me.DockPanel5.Text = "Docked Panel"
        Me.ToolTip1.SetToolTip(Me.DockPanel5, "Preview")
        '
        'DockControl4
        '
        Me.DockControl4.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox3, Me.GroupBox2})
        Me.DockControl4.Guid = New System.Guid("16184e8c-d9c6-48a2-a54a-2cce062047b5")
        Me.DockControl4.Location = New System.Drawing.Point(0, 20)
        Me.DockControl4.Name = "DockControl4"
        Me.DockControl4.Size = New System.Drawing.Size(170, 236)
        Me.DockControl4.TabImage = CType(resources.GetObject("DockControl4.TabImage"), System.Drawing.Bitmap)
        Me.DockControl4.TabIndex = 0
        Me.DockControl4.Text = "Brush"
        Me.ToolTip1.SetToolTip(Me.DockControl4, "Brush preview tab")
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.AddRange(New System.Windows.Forms.Control() {Me.Panel3})
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(170, 190)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        '
        'Panel3
        '
        Me.Panel3.AutoScroll = True
        Me.Panel3.BackColor = System.Drawing.Color.White
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.AddRange(New System.Windows.Forms.Control() {Me.Pre})
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(3, 16)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(164, 171)
        Me.Panel3.TabIndex = 0
        '
        'Pre
        '
        Me.Pre.Name = "Pre"
        Me.Pre.Size = New System.Drawing.Size(90, 90)
        Me.Pre.TabIndex = 0
        Me.Pre.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.AddRange(New System.Windows.Forms.Control() {Me.cbo_Alpha, Me.Label2, Me.Cmd_Flip, Me.Cmd_Mirror, Me.Cmd_Rotate})
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox2.Location = New System.Drawing.Point(0, 190)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(170, 46)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        '
        'cbo_Alpha
        '
        Me.cbo_Alpha.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Alpha.InitialText = ""
        Me.cbo_Alpha.Items.AddRange(New Object() {"20%", "40%", "60%", "80%", "100%"})
        Me.cbo_Alpha.Location = New System.Drawing.Point(114, 14)
        Me.cbo_Alpha.Name = "cbo_Alpha"
        Me.cbo_Alpha.Size = New System.Drawing.Size(50, 21)
        Me.cbo_Alpha.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.cbo_Alpha, "Set the alpha transparency of the brush")
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(82, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 14)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Alpha"
        '
        'Cmd_Flip
        '
        Me.Cmd_Flip.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Cmd_Flip.Image = CType(resources.GetObject("Cmd_Flip.Image"), System.Drawing.Bitmap)
        Me.Cmd_Flip.Location = New System.Drawing.Point(58, 16)
        Me.Cmd_Flip.Name = "Cmd_Flip"
        Me.Cmd_Flip.Size = New System.Drawing.Size(21, 21)
        Me.Cmd_Flip.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.Cmd_Flip, "Flip Brush")
        '
        'Cmd_Mirror
        '
        Me.Cmd_Mirror.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Cmd_Mirror.Image = CType(resources.GetObject("Cmd_Mirror.Image"), System.Drawing.Bitmap)
        Me.Cmd_Mirror.Location = New System.Drawing.Point(34, 16)
        Me.Cmd_Mirror.Name = "Cmd_Mirror"
        Me.Cmd_Mirror.Size = New System.Drawing.Size(21, 21)
        Me.Cmd_Mirror.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.Cmd_Mirror, "Mirror Brush")
        '
        'Cmd_Rotate
        '
        Me.Cmd_Rotate.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Cmd_Rotate.Image = CType(resources.GetObject("Cmd_Rotate.Image"), System.Drawing.Bitmap)
        Me.Cmd_Rotate.Location = New System.Drawing.Point(10, 16)
        Me.Cmd_Rotate.Name = "Cmd_Rotate"
        Me.Cmd_Rotate.Size = New System.Drawing.Size(21, 21)
        Me.Cmd_Rotate.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.Cmd_Rotate, "Rotate Brush")
        '
        'DockControl6
        '
        Me.DockControl6.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox5})
        Me.DockControl6.Guid = New System.Guid("bdeb8272-1105-4598-b570-faab9976705c")
        Me.DockControl6.Location = New System.Drawing.Point(0, 20)
        Me.DockControl6.Name = "DockControl6"
        Me.DockControl6.Size = New System.Drawing.Size(170, 236)
        Me.DockControl6.TabImage = CType(resources.GetObject("DockControl6.TabImage"), System.Drawing.Bitmap)
        Me.DockControl6.TabIndex = 1
        Me.DockControl6.Text = "Texture"
        Me.ToolTip1.SetToolTip(Me.DockControl6, "Texture preview tab")
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.AddRange(New System.Windows.Forms.Control() {Me.Panel5, Me.GroupBox8})
        Me.GroupBox5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(170, 236)
        Me.GroupBox5.TabIndex = 0
        Me.GroupBox5.TabStop = False
        '
        'Panel5
        '
        Me.Panel5.AutoScroll = True
        Me.Panel5.BackColor = System.Drawing.Color.White
        Me.Panel5.Controls.AddRange(New System.Windows.Forms.Control() {Me.tex})
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(3, 16)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(164, 177)
        Me.Panel5.TabIndex = 1
        '
        'tex
        '
        Me.tex.Name = "tex"
        Me.tex.Size = New System.Drawing.Size(60, 72)
        Me.tex.TabIndex = 0
        Me.tex.TabStop = False
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.AddRange(New System.Windows.Forms.Control() {Me.Cbo_TexAlpha, Me.Label3})
        Me.GroupBox8.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox8.Location = New System.Drawing.Point(3, 193)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(164, 40)
        Me.GroupBox8.TabIndex = 0
        Me.GroupBox8.TabStop = False
        '
        'Cbo_TexAlpha
        '
        Me.Cbo_TexAlpha.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_TexAlpha.InitialText = ""
        Me.Cbo_TexAlpha.Items.AddRange(New Object() {"20%", "40%", "60%", "80%", "100%"})
        Me.Cbo_TexAlpha.Location = New System.Drawing.Point(72, 12)
        Me.Cbo_TexAlpha.Name = "Cbo_TexAlpha"
        Me.Cbo_TexAlpha.Size = New System.Drawing.Size(50, 21)
        Me.Cbo_TexAlpha.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.Cbo_TexAlpha, "Set the alpha transparency of the texture")
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(40, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 14)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Alpha"
        '
        'DockPanel4
        '
        Me.DockPanel4.AutoHide = False
        Me.DockPanel4.Controls.AddRange(New System.Windows.Forms.Control() {Me.DockControl5})
        Me.DockPanel4.DockedHeight = 423
        Me.DockPanel4.DockedWidth = 0
        Me.DockPanel4.Location = New System.Drawing.Point(10, 282)
        Me.DockPanel4.Name = "DockPanel4"
        Me.DockPanel4.SelectedTab = Me.DockControl5
        Me.DockPanel4.Size = New System.Drawing.Size(170, 423)
        Me.DockPanel4.TabIndex = 0
        Me.DockPanel4.Text = "Docked Panel"
        Me.ToolTip1.SetToolTip(Me.DockPanel4, "Draw Style")
        '
        'DockControl5
        '
        Me.DockControl5.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox1})
        Me.DockControl5.Guid = New System.Guid("8dab8a55-3d1c-4694-87ed-ce598b2cba29")
        Me.DockControl5.Location = New System.Drawing.Point(0, 20)
        Me.DockControl5.Name = "DockControl5"
        Me.DockControl5.Size = New System.Drawing.Size(170, 380)
        Me.DockControl5.TabImage = CType(resources.GetObject("DockControl5.TabImage"), System.Drawing.Bitmap)
        Me.DockControl5.TabIndex = 0
        Me.DockControl5.Text = "Draw Style"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Panel2})
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(170, 380)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.AutoScroll = True
        Me.Panel2.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox7, Me.GroupBox6})
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 16)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(164, 361)
        Me.Panel2.TabIndex = 0
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.AddRange(New System.Windows.Forms.Control() {Me.cbo_Stroke, Me.Label1, Me.ChDrawTextureStroke, Me.Ch_DrawFilled, Me.Ch_DrawTexture, Me.Ch_DrawToGrid})
        Me.GroupBox7.Location = New System.Drawing.Point(12, 116)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(140, 198)
        Me.GroupBox7.TabIndex = 1
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Style"
        '
        'cbo_Stroke
        '
        Me.cbo_Stroke.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbo_Stroke.InitialText = ""
        Me.cbo_Stroke.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "15", "20", "25", "30", "35", "40", "45", "50", "55", "60"})
        Me.cbo_Stroke.Location = New System.Drawing.Point(14, 154)
        Me.cbo_Stroke.Name = "cbo_Stroke"
        Me.cbo_Stroke.Size = New System.Drawing.Size(104, 21)
        Me.cbo_Stroke.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.cbo_Stroke, "Stroke size in pixels")
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(14, 138)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(102, 20)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Stroke"
        '
        'ChDrawTextureStroke
        '
        Me.ChDrawTextureStroke.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ChDrawTextureStroke.Location = New System.Drawing.Point(12, 86)
        Me.ChDrawTextureStroke.Name = "ChDrawTextureStroke"
        Me.ChDrawTextureStroke.Size = New System.Drawing.Size(116, 30)
        Me.ChDrawTextureStroke.TabIndex = 3
        Me.ChDrawTextureStroke.Text = "Draw Texture Filled w/Stroke"
        Me.ToolTip1.SetToolTip(Me.ChDrawTextureStroke, "This allows you to draw a box or circle with texture both filled and stroked.")
        '
        'Ch_DrawFilled
        '
        Me.Ch_DrawFilled.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Ch_DrawFilled.Location = New System.Drawing.Point(12, 42)
        Me.Ch_DrawFilled.Name = "Ch_DrawFilled"
        Me.Ch_DrawFilled.Size = New System.Drawing.Size(98, 20)
        Me.Ch_DrawFilled.TabIndex = 2
        Me.Ch_DrawFilled.Text = "Draw Filled"
        Me.ToolTip1.SetToolTip(Me.Ch_DrawFilled, "Draw filled")
        '
        'Ch_DrawTexture
        '
        Me.Ch_DrawTexture.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Ch_DrawTexture.Location = New System.Drawing.Point(12, 64)
        Me.Ch_DrawTexture.Name = "Ch_DrawTexture"
        Me.Ch_DrawTexture.Size = New System.Drawing.Size(102, 20)
        Me.Ch_DrawTexture.TabIndex = 1
        Me.Ch_DrawTexture.Text = "Draw Texture"
        Me.ToolTip1.SetToolTip(Me.Ch_DrawTexture, "Draw Texture")
        '
        'Ch_DrawToGrid
        '
        Me.Ch_DrawToGrid.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Ch_DrawToGrid.Location = New System.Drawing.Point(12, 20)
        Me.Ch_DrawToGrid.Name = "Ch_DrawToGrid"
        Me.Ch_DrawToGrid.Size = New System.Drawing.Size(96, 20)
        Me.Ch_DrawToGrid.TabIndex = 0
        Me.Ch_DrawToGrid.Text = "Draw To Grid"
        Me.ToolTip1.SetToolTip(Me.Ch_DrawToGrid, "Draw to the grid")
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.AddRange(New System.Windows.Forms.Control() {Me.l_style, Me.Label4, Me.Txt_Alpha, Me.P_Stroke, Me.P_Fill})
        Me.GroupBox6.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(138, 102)
        Me.GroupBox6.TabIndex = 0
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Color"
        '
        'l_style
        '
        Me.l_style.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.l_style.Location = New System.Drawing.Point(10, 58)
        Me.l_style.Name = "l_style"
        Me.l_style.Size = New System.Drawing.Size(50, 18)
        Me.l_style.TabIndex = 4
        Me.l_style.Text = "Stroke"
        Me.ToolTip1.SetToolTip(Me.l_style, "Color Information")
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(32, 18)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(36, 16)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Alpha"
        '
        'Txt_Alpha
        '
        Me.Txt_Alpha.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Txt_Alpha.Location = New System.Drawing.Point(72, 16)
        Me.Txt_Alpha.Name = "Txt_Alpha"
        Me.Txt_Alpha.Size = New System.Drawing.Size(58, 20)
        Me.Txt_Alpha.TabIndex = 2
        Me.Txt_Alpha.Text = "255"
        Me.ToolTip1.SetToolTip(Me.Txt_Alpha, "Set alpha transparency of the color")
        '
        'P_Stroke
        '
        Me.P_Stroke.BackgroundImage = CType(resources.GetObject("P_Stroke.BackgroundImage"), System.Drawing.Bitmap)
        Me.P_Stroke.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.P_Stroke.Controls.AddRange(New System.Windows.Forms.Control() {Me.l_stroke})
        Me.P_Stroke.Location = New System.Drawing.Point(66, 44)
        Me.P_Stroke.Name = "P_Stroke"
        Me.P_Stroke.Size = New System.Drawing.Size(40, 38)
        Me.P_Stroke.TabIndex = 0
        '
        'l_stroke
        '
        Me.l_stroke.BackColor = System.Drawing.Color.Black
        Me.l_stroke.Dock = System.Windows.Forms.DockStyle.Fill
        Me.l_stroke.Name = "l_stroke"
        Me.l_stroke.Size = New System.Drawing.Size(36, 34)
        Me.l_stroke.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.l_stroke, "Stroke")
        '
        'P_Fill
        '
        Me.P_Fill.BackgroundImage = CType(resources.GetObject("P_Fill.BackgroundImage"), System.Drawing.Bitmap)
        Me.P_Fill.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.P_Fill.Controls.AddRange(New System.Windows.Forms.Control() {Me.L_Fill})
        Me.P_Fill.Location = New System.Drawing.Point(92, 60)
        Me.P_Fill.Name = "P_Fill"
        Me.P_Fill.Size = New System.Drawing.Size(40, 38)
        Me.P_Fill.TabIndex = 1
        '
        'L_Fill
        '
        Me.L_Fill.BackColor = System.Drawing.Color.Black
        Me.L_Fill.Dock = System.Windows.Forms.DockStyle.Fill
        Me.L_Fill.Name = "L_Fill"
        Me.L_Fill.Size = New System.Drawing.Size(36, 34)
        Me.L_Fill.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.L_Fill, "Fill")
        '
        'DockHost2
        '
        Me.DockHost2.Controls.AddRange(New System.Windows.Forms.Control() {Me.DockPanel2, Me.DockPanel1})
        Me.DockHost2.Dock = System.Windows.Forms.DockStyle.Left
        Me.DockHost2.Name = "DockHost2"
        Me.DockHost2.Size = New System.Drawing.Size(192, 705)
        Me.DockHost2.TabIndex = 2
        Me.DockHost2.Visible = True
        '
        'DockPanel2
        '
        Me.DockPanel2.AutoHide = False
        Me.DockPanel2.Controls.AddRange(New System.Windows.Forms.Control() {Me.DockControl2})
        Me.DockPanel2.DockedHeight = 175
        Me.DockPanel2.DockedWidth = 0
        Me.DockPanel2.Name = "DockPanel2"
        Me.DockPanel2.SelectedTab = Me.DockControl2
        Me.DockPanel2.Size = New System.Drawing.Size(182, 172)
        Me.DockPanel2.TabIndex = 1
        Me.DockPanel2.Text = "Docked Panel"
        Me.ToolTip1.SetToolTip(Me.DockPanel2, "Library")
        '
        'DockControl2
        '
        Me.DockControl2.Controls.AddRange(New System.Windows.Forms.Control() {Me.Lst_Lib})
        Me.DockControl2.Guid = New System.Guid("279d78f5-bbb6-4e92-af75-9028fb3c7ecb")
        Me.DockControl2.Location = New System.Drawing.Point(0, 20)
        Me.DockControl2.Name = "DockControl2"
        Me.DockControl2.Size = New System.Drawing.Size(182, 129)
        Me.DockControl2.TabImage = CType(resources.GetObject("DockControl2.TabImage"), System.Drawing.Bitmap)
        Me.DockControl2.TabIndex = 0
        Me.DockControl2.Text = "Library"
        Me.ToolTip1.SetToolTip(Me.DockControl2, "Library")
        '
        'Lst_Lib
        '
        Me.Lst_Lib.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Lst_Lib.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Lst_Lib.Name = "Lst_Lib"
        Me.Lst_Lib.Size = New System.Drawing.Size(182, 119)
        Me.Lst_Lib.TabIndex = 0
        '
        'DockPanel1
        '
        Me.DockPanel1.AutoHide = False
        Me.DockPanel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.DockControl1})
        Me.DockPanel1.DockedHeight = 530
        Me.DockPanel1.DockedWidth = 0
        Me.DockPanel1.Location = New System.Drawing.Point(0, 175)
        Me.DockPanel1.Name = "DockPanel1"
        Me.DockPanel1.SelectedTab = Me.DockControl1
        Me.DockPanel1.Size = New System.Drawing.Size(182, 530)
        Me.DockPanel1.TabIndex = 0
        Me.DockPanel1.Text = "Docked Panel"
        Me.ToolTip1.SetToolTip(Me.DockPanel1, "Current Tile-Strips")
        '
        'DockControl1
        '
        Me.DockControl1.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox4})
        Me.DockControl1.Guid = New System.Guid("4f3e3f97-5c24-461b-b4f0-fa21e2970567")
        Me.DockControl1.Location = New System.Drawing.Point(0, 20)
        Me.DockControl1.Name = "DockControl1"
        Me.DockControl1.Size = New System.Drawing.Size(182, 487)
        Me.DockControl1.TabImage = CType(resources.GetObject("DockControl1.TabImage"), System.Drawing.Bitmap)
        Me.DockControl1.TabIndex = 0
        Me.DockControl1.Text = "Tile Strips"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.AddRange(New System.Windows.Forms.Control() {Me.Panel4})
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(182, 487)
        Me.GroupBox4.TabIndex = 0
        Me.GroupBox4.TabStop = False
        '
        'Panel4
        '
        Me.Panel4.AutoScroll = True
        Me.Panel4.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel4.Controls.AddRange(New System.Windows.Forms.Control() {Me.Strip})
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(3, 16)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(176, 468)
        Me.Panel4.TabIndex = 0
        '
        'Strip
        '
        Me.Strip.BackColor = System.Drawing.Color.White
        Me.Strip.ContextMenu = Me.StripCM
        Me.Strip.Name = "Strip"
        Me.Strip.Size = New System.Drawing.Size(118, 110)
        Me.Strip.TabIndex = 0
        Me.Strip.TabStop = False
        '
        'DockHost3
        '
        Me.DockHost3.Controls.AddRange(New System.Windows.Forms.Control() {Me.DockPanel3})
        Me.DockHost3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DockHost3.Location = New System.Drawing.Point(192, 588)
        Me.DockHost3.Name = "DockHost3"
        Me.DockHost3.Size = New System.Drawing.Size(656, 117)
        Me.DockHost3.TabIndex = 3
        Me.DockHost3.Visible = True
        '
        'DockPanel3
        '
        Me.DockPanel3.AutoHide = False
        Me.DockPanel3.Controls.AddRange(New System.Windows.Forms.Control() {Me.DockControl3})
        Me.DockPanel3.DockedHeight = 300
        Me.DockPanel3.DockedWidth = 656
        Me.DockPanel3.Location = New System.Drawing.Point(0, 10)
        Me.DockPanel3.Name = "DockPanel3"
        Me.DockPanel3.SelectedTab = Me.DockControl3
        Me.DockPanel3.Size = New System.Drawing.Size(656, 107)
        Me.DockPanel3.TabIndex = 0
        Me.DockPanel3.Text = "Docked Panel"
        Me.ToolTip1.SetToolTip(Me.DockPanel3, "Text editor")
        '
        'DockControl3
        '
        Me.DockControl3.Controls.AddRange(New System.Windows.Forms.Control() {Me.Txt_Text})
        Me.DockControl3.Guid = New System.Guid("5182318b-fd91-4ffc-bb37-6d631a7a22a6")
        Me.DockControl3.Location = New System.Drawing.Point(0, 20)
        Me.DockControl3.Name = "DockControl3"
        Me.DockControl3.Size = New System.Drawing.Size(656, 64)
        Me.DockControl3.TabImage = CType(resources.GetObject("DockControl3.TabImage"), System.Drawing.Bitmap)
        Me.DockControl3.TabIndex = 0
        Me.DockControl3.Text = "Text"
        Me.ToolTip1.SetToolTip(Me.DockControl3, "Text editor")
        '
        'Txt_Text
        '
        Me.Txt_Text.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Txt_Text.Multiline = True
        Me.Txt_Text.Name = "Txt_Text"
        Me.Txt_Text.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.Txt_Text.Size = New System.Drawing.Size(656, 64)
        Me.Txt_Text.TabIndex = 0
        Me.Txt_Text.Text = ""
        Me.Txt_Text.WordWrap = False
        '
        'DockHost4
        '
        Me.DockHost4.Dock = System.Windows.Forms.DockStyle.Top
        Me.DockHost4.Location = New System.Drawing.Point(192, 0)
        Me.DockHost4.Name = "DockHost4"
        Me.DockHost4.Size = New System.Drawing.Size(656, 110)
        Me.DockHost4.TabIndex = 4
        Me.DockHost4.Visible = True
        '
        'DotNetToolbar1
        '
        Me.DotNetToolbar1.Buttons.Add(Me.D0)
        Me.DotNetToolbar1.Buttons.Add(Me.D1)
        Me.DotNetToolbar1.Buttons.Add(Me.D2)
        Me.DotNetToolbar1.Buttons.Add(Me.D3)
        Me.DotNetToolbar1.Buttons.Add(Me.D4)
        Me.DotNetToolbar1.Buttons.Add(Me.D5)
        Me.DotNetToolbar1.Buttons.Add(Me.D6)
        Me.DotNetToolbar1.Cursor = System.Windows.Forms.Cursors.Default
        Me.DotNetToolbar1.ImageList = Me.ImageList2
        Me.DotNetToolbar1.Location = New System.Drawing.Point(192, 110)
        Me.DotNetToolbar1.Name = "DotNetToolbar1"
        Me.DotNetToolbar1.Size = New System.Drawing.Size(656, 26)
        Me.DotNetToolbar1.TabIndex = 5
        '
        'D0
        '
        Me.D0.ImageIndex = 0
        Me.D0.ToolTipText = "None"
        '
        'D1
        '
        Me.D1.ImageIndex = 1
        Me.D1.ToolTipText = "Paint"
        '
        'D2
        '
        Me.D2.ImageIndex = 2
        Me.D2.ToolTipText = "Box"
        '
        'D3
        '
        Me.D3.ImageIndex = 3
        Me.D3.ToolTipText = "Circle"
        '
        'D4
        '
        Me.D4.ImageIndex = 4
        Me.D4.ToolTipText = "Free"
        '
        'D5
        '
        Me.D5.ImageIndex = 5
        Me.D5.ToolTipText = "Line"
        '
        'D6
        '
        Me.D6.ImageIndex = 6
        Me.D6.ToolTipText = "Text"
        '
        'ImageList2
        '
        Me.ImageList2.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList2.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.canvas})
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(192, 136)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(656, 452)
        Me.Panel1.TabIndex = 6
        '
        'canvas
        '
        Me.canvas.BackColor = System.Drawing.Color.White
        Me.canvas.Cursor = System.Windows.Forms.Cursors.Cross
        Me.canvas.Name = "canvas"
        Me.canvas.Size = New System.Drawing.Size(640, 480)
        Me.canvas.TabIndex = 0
        Me.canvas.TabStop = False
        '
        'Sf1
        '
        Me.Sf1.FileName = "doc1"
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(1028, 725)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Panel1, Me.DotNetToolbar1, Me.DockHost4, Me.DockHost3, Me.DockHost2, Me.DockHost1, Me.Sb1})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "Form1"
        Me.Text = "DungeonArt"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DockHost1.ResumeLayout(False)
        Me.DockPanel5.ResumeLayout(False)
        Me.DockControl4.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.DockControl6.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.DockPanel4.ResumeLayout(False)
        Me.DockControl5.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.P_Stroke.ResumeLayout(False)
        Me.P_Fill.ResumeLayout(False)
        Me.DockHost2.ResumeLayout(False)
        Me.DockPanel2.ResumeLayout(False)
        Me.DockControl2.ResumeLayout(False)
        Me.DockPanel1.ResumeLayout(False)
        Me.DockControl1.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.DockHost3.ResumeLayout(False)
        Me.DockPanel3.ResumeLayout(False)
        Me.DockControl3.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub


#End Region

End Class
