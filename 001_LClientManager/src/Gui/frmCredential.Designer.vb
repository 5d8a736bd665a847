Namespace Gui
Partial Class frmCredential
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblMSG As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtUser As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtDomain As System.Windows.Forms.TextBox
    Friend WithEvents chkSave As System.Windows.Forms.CheckBox
    Friend WithEvents cmd_OK As System.Windows.Forms.Button
    Friend WithEvents cmd_CAN As System.Windows.Forms.Button
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblMSG = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtUser = New System.Windows.Forms.TextBox
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.txtDomain = New System.Windows.Forms.TextBox
        Me.chkSave = New System.Windows.Forms.CheckBox
        Me.cmd_OK = New System.Windows.Forms.Button
        Me.cmd_CAN = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblMSG
        '
        Me.lblMSG.Location = New System.Drawing.Point(16, 8)
        Me.lblMSG.Name = "lblMSG"
        Me.lblMSG.Size = New System.Drawing.Size(344, 40)
        Me.lblMSG.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "ユーザー名："
        '
        'txtUser
        '
        Me.txtUser.Location = New System.Drawing.Point(112, 56)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(240, 19)
        Me.txtUser.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 84)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "パスワード："
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(112, 84)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(240, 19)
        Me.txtPassword.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 112)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "ドメイン："
        '
        'txtDomain
        '
        Me.txtDomain.Location = New System.Drawing.Point(112, 112)
        Me.txtDomain.Name = "txtDomain"
        Me.txtDomain.Size = New System.Drawing.Size(240, 19)
        Me.txtDomain.TabIndex = 6
        '
        'chkSave
        '
        Me.chkSave.Location = New System.Drawing.Point(112, 140)
        Me.chkSave.Name = "chkSave"
        Me.chkSave.Size = New System.Drawing.Size(240, 16)
        Me.chkSave.TabIndex = 7
        Me.chkSave.Text = "資格情報を保存する"
        '
        'cmd_OK
        '
        Me.cmd_OK.Location = New System.Drawing.Point(208, 168)
        Me.cmd_OK.Name = "cmd_OK"
        Me.cmd_OK.Size = New System.Drawing.Size(72, 24)
        Me.cmd_OK.TabIndex = 8
        Me.cmd_OK.Text = "OK"
        '
        'cmd_CAN
        '
        Me.cmd_CAN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmd_CAN.Location = New System.Drawing.Point(288, 168)
        Me.cmd_CAN.Name = "cmd_CAN"
        Me.cmd_CAN.Size = New System.Drawing.Size(72, 24)
        Me.cmd_CAN.TabIndex = 9
        Me.cmd_CAN.Text = "取消"
        '
        'frmCredential
        '
        Me.AcceptButton = Me.cmd_OK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.CancelButton = Me.cmd_CAN
        Me.ClientSize = New System.Drawing.Size(376, 204)
        Me.Controls.Add(Me.lblMSG)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtUser)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtDomain)
        Me.Controls.Add(Me.chkSave)
        Me.Controls.Add(Me.cmd_OK)
        Me.Controls.Add(Me.cmd_CAN)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCredential"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "資格情報"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
