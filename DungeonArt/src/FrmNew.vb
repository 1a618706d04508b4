''' <summary>
''' Dialog that asks the owning Form1 to start a new document whose width and height are picked on
''' two track bars. Init must be called first, since OK calls through frm1.
''' </summary>
Public Class FrmNew

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private frm1 As Form1
    Public Sub Init(ByVal frm As Form1)
        Me.frm1 = frm
    End Sub
    Private Sub TrackBar1_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar1.Scroll
        L_Width.Text = TrackBar1.Value
    End Sub

    Private Sub TrackBar2_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar2.Scroll
        L_Height.Text = TrackBar2.Value
    End Sub

    Private Sub Cmd_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_Cancel.Click
        Me.Close()
    End Sub

    Private Sub Cmd_Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_Ok.Click
        ' Sizes are parsed from the labels, which change only on scroll, so an unmoved track bar
        ' contributes the label's starting text.
        frm1.newDoc(Val(L_Width.Text), Val(L_Height.Text))
        frm1.StatusBarPanel1.Text = "Untitled"
        Me.Close()
    End Sub
End Class
