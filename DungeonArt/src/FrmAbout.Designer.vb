Partial Class FrmAbout
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents L_Name As System.Windows.Forms.Label
    Friend WithEvents L_About As System.Windows.Forms.Label
    Friend WithEvents Cmd_Ok As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.L_Name = New System.Windows.Forms.Label
        Me.L_About = New System.Windows.Forms.Label
        Me.Cmd_Ok = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'L_Name
        '
        Me.L_Name.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_Name.Location = New System.Drawing.Point(16, 14)
        Me.L_Name.Name = "L_Name"
        Me.L_Name.Size = New System.Drawing.Size(246, 24)
        Me.L_Name.TabIndex = 0
        Me.L_Name.Text = "DungeonArt"
        '
        'L_About
        '
        Me.L_About.Location = New System.Drawing.Point(16, 44)
        Me.L_About.Name = "L_About"
        Me.L_About.Size = New System.Drawing.Size(246, 32)
        Me.L_About.TabIndex = 1
        Me.L_About.Text = "A painter for dungeon maps."
        '
        'Cmd_Ok
        '
        Me.Cmd_Ok.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Cmd_Ok.Location = New System.Drawing.Point(192, 86)
        Me.Cmd_Ok.Name = "Cmd_Ok"
        Me.Cmd_Ok.Size = New System.Drawing.Size(72, 26)
        Me.Cmd_Ok.TabIndex = 2
        Me.Cmd_Ok.Text = "OK"
        '
        'FrmAbout
        '
        Me.AcceptButton = Me.Cmd_Ok
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(278, 120)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Cmd_Ok, Me.L_About, Me.L_Name})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FrmAbout"
        Me.Text = "DungeonArt-About"
        Me.ResumeLayout(False)

    End Sub

End Class
