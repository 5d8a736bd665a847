Namespace Gui
Partial Public Class frmLogin
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

    'フォームは、コンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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

    Friend WithEvents cmd_OK As System.Windows.Forms.Button
    Friend WithEvents cmd_CAN As System.Windows.Forms.Button
    Friend WithEvents InputPwd As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使って変更してください。
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmLogin))
        Me.InputPwd = New System.Windows.Forms.TextBox
        Me.cmd_OK = New System.Windows.Forms.Button
        Me.cmd_CAN = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'InputPwd
        '
        Me.InputPwd.Location = New System.Drawing.Point(56, 40)
        Me.InputPwd.Name = "InputPwd"
        Me.InputPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.InputPwd.Size = New System.Drawing.Size(208, 19)
        Me.InputPwd.TabIndex = 0
        Me.InputPwd.Text = ""
        '
        'cmd_OK
        '
        Me.cmd_OK.Location = New System.Drawing.Point(112, 80)
        Me.cmd_OK.Name = "cmd_OK"
        Me.cmd_OK.TabIndex = 3
        Me.cmd_OK.Text = "OK"
        '
        'cmd_CAN
        '
        Me.cmd_CAN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmd_CAN.Location = New System.Drawing.Point(192, 80)
        Me.cmd_CAN.Name = "cmd_CAN"
        Me.cmd_CAN.TabIndex = 4
        Me.cmd_CAN.Text = "取消"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(56, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "パスワード："
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmLogin
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(318, 131)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmd_CAN)
        Me.Controls.Add(Me.cmd_OK)
        Me.Controls.Add(Me.InputPwd)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLogin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ログイン"
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class
End Namespace
