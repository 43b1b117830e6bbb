Imports NorleNix.Common

'输入密码: 输入控制器口令后 OperatePower = 1,否则不变
Public Class InPW
    Inherits Form
    Private TextBoxPW As New TextBox With {.UseSystemPasswordChar = True, .Left = 12, .Top = 12, .Width = 160}
    Private WithEvents ButtonOK As New Button With {.Text = "确定", .Left = 180, .Top = 10, .DialogResult = DialogResult.OK}

    Public Sub New()
        Text = "输入密码"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(270, 44)
        Controls.AddRange({TextBoxPW, ButtonOK})
        AcceptButton = ButtonOK
    End Sub

    Private Sub InPW_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The box is cleared every time the dialog is shown, so a reused dialog never offers the
        ' previous password.
        TextBoxPW.Text = ""
        TextBoxPW.Focus()
    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        ' A wrong password leaves OperatePower as it was. ButtonOK's DialogResult closes the
        ' dialog in both cases.
        If TextBoxPW.Text = ContrPassword.ToString Then OperatePower = 1
    End Sub
End Class
