Partial Class FrmNew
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
    Friend WithEvents TrackBar1 As System.Windows.Forms.TrackBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Cmd_Cancel As System.Windows.Forms.Button
    Friend WithEvents Cmd_Ok As System.Windows.Forms.Button
    Friend WithEvents L_Height As System.Windows.Forms.Label
    Friend WithEvents L_Width As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TrackBar2 As System.Windows.Forms.TrackBar
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TrackBar1 = New System.Windows.Forms.TrackBar
        Me.TrackBar2 = New System.Windows.Forms.TrackBar
        Me.L_Width = New System.Windows.Forms.Label
        Me.L_Height = New System.Windows.Forms.Label
        Me.Cmd_Ok = New System.Windows.Forms.Button
        Me.Cmd_Cancel = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBar2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TrackBar1
        '
        Me.TrackBar1.LargeChange = 1
        Me.TrackBar1.Location = New System.Drawing.Point(16, 24)
        Me.TrackBar1.Maximum = 800
        Me.TrackBar1.Minimum = 300
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.Size = New System.Drawing.Size(202, 42)
        Me.TrackBar1.TabIndex = 0
        Me.TrackBar1.TickStyle = System.Windows.Forms.TickStyle.None
        Me.TrackBar1.Value = 640
        '
        'TrackBar2
        '
        Me.TrackBar2.LargeChange = 1
        Me.TrackBar2.Location = New System.Drawing.Point(16, 88)
        Me.TrackBar2.Maximum = 800
        Me.TrackBar2.Minimum = 300
        Me.TrackBar2.Name = "TrackBar2"
        Me.TrackBar2.Size = New System.Drawing.Size(202, 42)
        Me.TrackBar2.TabIndex = 1
        Me.TrackBar2.TickStyle = System.Windows.Forms.TickStyle.None
        Me.TrackBar2.Value = 480
        '
        'L_Width
        '
        Me.L_Width.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.L_Width.Location = New System.Drawing.Point(218, 26)
        Me.L_Width.Name = "L_Width"
        Me.L_Width.Size = New System.Drawing.Size(50, 18)
        Me.L_Width.TabIndex = 2
        Me.L_Width.Text = "640"
        '
        'L_Height
        '
        Me.L_Height.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.L_Height.Location = New System.Drawing.Point(218, 92)
        Me.L_Height.Name = "L_Height"
        Me.L_Height.Size = New System.Drawing.Size(50, 18)
        Me.L_Height.TabIndex = 3
        Me.L_Height.Text = "480"
        '
        'Cmd_Ok
        '
        Me.Cmd_Ok.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Cmd_Ok.Location = New System.Drawing.Point(192, 146)
        Me.Cmd_Ok.Name = "Cmd_Ok"
        Me.Cmd_Ok.Size = New System.Drawing.Size(72, 26)
        Me.Cmd_Ok.TabIndex = 4
        Me.Cmd_Ok.Text = "OK"
        '
        'Cmd_Cancel
        '
        Me.Cmd_Cancel.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Cmd_Cancel.Location = New System.Drawing.Point(118, 146)
        Me.Cmd_Cancel.Name = "Cmd_Cancel"
        Me.Cmd_Cancel.Size = New System.Drawing.Size(72, 26)
        Me.Cmd_Cancel.TabIndex = 5
        Me.Cmd_Cancel.Text = "Cancel"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(28, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 12)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Width"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(28, 68)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 16)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Height"
        '
        'FrmNew
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(278, 180)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label2, Me.Label1, Me.Cmd_Cancel, Me.Cmd_Ok, Me.L_Height, Me.L_Width, Me.TrackBar2, Me.TrackBar1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FrmNew"
        Me.Text = "DungeonArt-New Document"
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBar2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
