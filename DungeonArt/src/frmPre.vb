Public Class frmPre

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub frmPre_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Main.Output must be set before this form loads. The maximized form scrolls when the picture
    ''' is larger than the screen.
    ''' </summary>
    Private Sub frmPre_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With Me.PicPre
            .Width = Main.Output.Width
            .Height = Main.Output.Height
            .Image = Main.Output
            .Visible = True
        End With
    End Sub

    ''' <summary>
    ''' The picture covers part of the form, so both clicks close it.
    ''' </summary>
    Private Sub PicPre_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PicPre.Click
        Me.Close()
    End Sub
End Class
