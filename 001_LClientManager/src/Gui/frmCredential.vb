Namespace Gui
''' <summary>
''' 資格情報入力画面。呼出し元は frmDL と lblMSG を設定してから表示します。
''' </summary>
Public Class frmCredential

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    Public frmDL As frmDownLoader = Nothing

    Private Sub cmd_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_OK.Click
        ' User name and domain are trimmed, but the password is taken exactly as typed, so
        ' surrounding spaces stay part of it.
        frmDL.SysNC = New System.Net.NetworkCredential(txtUser.Text.Trim, txtPassword.Text, txtDomain.Text.Trim)
        frmDL.SaveCredMode = chkSave.Checked
        ' The caller's ShowDialog then returns OK.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
End Namespace
