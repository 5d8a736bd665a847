Namespace Gui
Partial Class frmProperty
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents TabProperty As System.Windows.Forms.TabControl
    Friend WithEvents TabDefInfo As System.Windows.Forms.TabPage
    Friend WithEvents CheckProxy As System.Windows.Forms.CheckBox
    Friend WithEvents GroupProxy As System.Windows.Forms.GroupBox
    Friend WithEvents ProxyPort As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ProxyAddress As System.Windows.Forms.TextBox
    Friend WithEvents PanelDEF As System.Windows.Forms.Panel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents UpdateURL As System.Windows.Forms.TextBox
    Friend WithEvents cboSize As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents BasePath As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Timeout As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CheckSaveDEF As System.Windows.Forms.CheckBox
    Friend WithEvents TabClient As System.Windows.Forms.TabPage
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LoginPwd2 As System.Windows.Forms.TextBox
    Friend WithEvents LoginPwd1 As System.Windows.Forms.TextBox
    Friend WithEvents CheckPasswd As System.Windows.Forms.CheckBox
    Friend WithEvents GroupPawsswd As System.Windows.Forms.GroupBox

#Region "   [ Windows フォーム デザイナで生成されたコード ] "
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmProperty))
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.TabProperty = New System.Windows.Forms.TabControl
        Me.TabDefInfo = New System.Windows.Forms.TabPage
        Me.CheckSaveDEF = New System.Windows.Forms.CheckBox
        Me.PanelDEF = New System.Windows.Forms.Panel
        Me.Label8 = New System.Windows.Forms.Label
        Me.UpdateURL = New System.Windows.Forms.TextBox
        Me.cboSize = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.BasePath = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Timeout = New System.Windows.Forms.NumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.TabClient = New System.Windows.Forms.TabPage
        Me.CheckPasswd = New System.Windows.Forms.CheckBox
        Me.GroupPawsswd = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.LoginPwd2 = New System.Windows.Forms.TextBox
        Me.LoginPwd1 = New System.Windows.Forms.TextBox
        Me.CheckProxy = New System.Windows.Forms.CheckBox
        Me.GroupProxy = New System.Windows.Forms.GroupBox
        Me.ProxyPort = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.ProxyAddress = New System.Windows.Forms.TextBox
        Me.TabProperty.SuspendLayout()
        Me.TabDefInfo.SuspendLayout()
        Me.PanelDEF.SuspendLayout()
        CType(Me.Timeout, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabClient.SuspendLayout()
        Me.GroupPawsswd.SuspendLayout()
        Me.GroupProxy.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(440, 312)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 24)
        Me.cmdCancel.TabIndex = 16
        Me.cmdCancel.Text = "キャンセル"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(352, 312)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(80, 24)
        Me.cmdOK.TabIndex = 15
        Me.cmdOK.Text = "OK"
        '
        'TabProperty
        '
        Me.TabProperty.Controls.Add(Me.TabDefInfo)
        Me.TabProperty.Controls.Add(Me.TabClient)
        Me.TabProperty.Location = New System.Drawing.Point(8, 8)
        Me.TabProperty.Name = "TabProperty"
        Me.TabProperty.SelectedIndex = 0
        Me.TabProperty.Size = New System.Drawing.Size(520, 296)
        Me.TabProperty.TabIndex = 0
        '
        'TabDefInfo
        '
        Me.TabDefInfo.Controls.Add(Me.CheckSaveDEF)
        Me.TabDefInfo.Controls.Add(Me.PanelDEF)
        Me.TabDefInfo.Location = New System.Drawing.Point(4, 21)
        Me.TabDefInfo.Name = "TabDefInfo"
        Me.TabDefInfo.Size = New System.Drawing.Size(512, 271)
        Me.TabDefInfo.TabIndex = 0
        Me.TabDefInfo.Text = "設定情報"
        '
        'CheckSaveDEF
        '
        Me.CheckSaveDEF.Location = New System.Drawing.Point(16, 24)
        Me.CheckSaveDEF.Name = "CheckSaveDEF"
        Me.CheckSaveDEF.Size = New System.Drawing.Size(240, 16)
        Me.CheckSaveDEF.TabIndex = 1
        Me.CheckSaveDEF.Text = "設定情報をクライアントで設定する。"
        '
        'PanelDEF
        '
        Me.PanelDEF.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelDEF.Controls.Add(Me.Label8)
        Me.PanelDEF.Controls.Add(Me.UpdateURL)
        Me.PanelDEF.Controls.Add(Me.cboSize)
        Me.PanelDEF.Controls.Add(Me.Label5)
        Me.PanelDEF.Controls.Add(Me.BasePath)
        Me.PanelDEF.Controls.Add(Me.Label2)
        Me.PanelDEF.Controls.Add(Me.Timeout)
        Me.PanelDEF.Controls.Add(Me.Label1)
        Me.PanelDEF.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelDEF.Location = New System.Drawing.Point(0, 47)
        Me.PanelDEF.Name = "PanelDEF"
        Me.PanelDEF.Size = New System.Drawing.Size(512, 224)
        Me.PanelDEF.TabIndex = 2
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(32, 160)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(216, 16)
        Me.Label8.TabIndex = 35
        Me.Label8.Text = "クライアントマネージャのアップデートURL："
        '
        'UpdateURL
        '
        Me.UpdateURL.Location = New System.Drawing.Point(32, 176)
        Me.UpdateURL.Name = "UpdateURL"
        Me.UpdateURL.Size = New System.Drawing.Size(456, 19)
        Me.UpdateURL.TabIndex = 5
        Me.UpdateURL.Text = ""
        '
        'cboSize
        '
        Me.cboSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSize.Items.AddRange(New Object() {"", "256", "512", "1024", "2048", "4096"})
        Me.cboSize.Location = New System.Drawing.Point(136, 120)
        Me.cboSize.Name = "cboSize"
        Me.cboSize.Size = New System.Drawing.Size(88, 20)
        Me.cboSize.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(40, 120)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(83, 15)
        Me.Label5.TabIndex = 34
        Me.Label5.Text = "リクエストサイズ："
        '
        'BasePath
        '
        Me.BasePath.Location = New System.Drawing.Point(32, 40)
        Me.BasePath.Name = "BasePath"
        Me.BasePath.Size = New System.Drawing.Size(392, 20)
        Me.BasePath.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(32, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(125, 15)
        Me.Label2.TabIndex = 33
        Me.Label2.Text = "システム保存ディレクトリ："
        '
        'Timeout
        '
        Me.Timeout.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.Timeout.Location = New System.Drawing.Point(136, 88)
        Me.Timeout.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.Timeout.Name = "Timeout"
        Me.Timeout.Size = New System.Drawing.Size(48, 19)
        Me.Timeout.TabIndex = 3
        Me.Timeout.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(40, 88)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 15)
        Me.Label1.TabIndex = 32
        Me.Label1.Text = "タイムアウト(秒)："
        '
        'TabClient
        '
        Me.TabClient.Controls.Add(Me.CheckPasswd)
        Me.TabClient.Controls.Add(Me.GroupPawsswd)
        Me.TabClient.Controls.Add(Me.CheckProxy)
        Me.TabClient.Controls.Add(Me.GroupProxy)
        Me.TabClient.Location = New System.Drawing.Point(4, 21)
        Me.TabClient.Name = "TabClient"
        Me.TabClient.Size = New System.Drawing.Size(512, 271)
        Me.TabClient.TabIndex = 2
        Me.TabClient.Text = "クライアント"
        '
        'CheckPasswd
        '
        Me.CheckPasswd.Location = New System.Drawing.Point(24, 144)
        Me.CheckPasswd.Name = "CheckPasswd"
        Me.CheckPasswd.Size = New System.Drawing.Size(144, 16)
        Me.CheckPasswd.TabIndex = 10
        Me.CheckPasswd.Text = "パスワードを設定する。"
        '
        'GroupPawsswd
        '
        Me.GroupPawsswd.Controls.Add(Me.Label4)
        Me.GroupPawsswd.Controls.Add(Me.Label3)
        Me.GroupPawsswd.Controls.Add(Me.LoginPwd2)
        Me.GroupPawsswd.Controls.Add(Me.LoginPwd1)
        Me.GroupPawsswd.Location = New System.Drawing.Point(24, 160)
        Me.GroupPawsswd.Name = "GroupPawsswd"
        Me.GroupPawsswd.Size = New System.Drawing.Size(384, 80)
        Me.GroupPawsswd.TabIndex = 11
        Me.GroupPawsswd.TabStop = False
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(32, 51)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(128, 16)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "変更確認パスワード："
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(64, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 16)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "変更パスワード："
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LoginPwd2
        '
        Me.LoginPwd2.Location = New System.Drawing.Point(168, 51)
        Me.LoginPwd2.Name = "LoginPwd2"
        Me.LoginPwd2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.LoginPwd2.Size = New System.Drawing.Size(168, 19)
        Me.LoginPwd2.TabIndex = 13
        Me.LoginPwd2.Text = ""
        '
        'LoginPwd1
        '
        Me.LoginPwd1.Location = New System.Drawing.Point(168, 19)
        Me.LoginPwd1.Name = "LoginPwd1"
        Me.LoginPwd1.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.LoginPwd1.Size = New System.Drawing.Size(168, 19)
        Me.LoginPwd1.TabIndex = 12
        Me.LoginPwd1.Text = ""
        '
        'CheckProxy
        '
        Me.CheckProxy.Location = New System.Drawing.Point(24, 24)
        Me.CheckProxy.Name = "CheckProxy"
        Me.CheckProxy.Size = New System.Drawing.Size(184, 24)
        Me.CheckProxy.TabIndex = 6
        Me.CheckProxy.Text = "プロキシサーバーを使用する。"
        '
        'GroupProxy
        '
        Me.GroupProxy.Controls.Add(Me.ProxyPort)
        Me.GroupProxy.Controls.Add(Me.Label6)
        Me.GroupProxy.Controls.Add(Me.Label7)
        Me.GroupProxy.Controls.Add(Me.ProxyAddress)
        Me.GroupProxy.Enabled = False
        Me.GroupProxy.Location = New System.Drawing.Point(24, 48)
        Me.GroupProxy.Name = "GroupProxy"
        Me.GroupProxy.Size = New System.Drawing.Size(384, 64)
        Me.GroupProxy.TabIndex = 7
        Me.GroupProxy.TabStop = False
        '
        'ProxyPort
        '
        Me.ProxyPort.Location = New System.Drawing.Point(288, 24)
        Me.ProxyPort.Name = "ProxyPort"
        Me.ProxyPort.Size = New System.Drawing.Size(56, 19)
        Me.ProxyPort.TabIndex = 9
        Me.ProxyPort.Text = ""
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(248, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(40, 15)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "ポート："
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(24, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(48, 15)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "アドレス："
        '
        'ProxyAddress
        '
        Me.ProxyAddress.Location = New System.Drawing.Point(72, 24)
        Me.ProxyAddress.Name = "ProxyAddress"
        Me.ProxyAddress.Size = New System.Drawing.Size(160, 19)
        Me.ProxyAddress.TabIndex = 8
        Me.ProxyAddress.Text = ""
        '
        'frmProperty
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(536, 342)
        Me.Controls.Add(Me.TabProperty)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProperty"
        Me.Text = "プロパティ設定"
        Me.TabProperty.ResumeLayout(False)
        Me.TabDefInfo.ResumeLayout(False)
        Me.PanelDEF.ResumeLayout(False)
        CType(Me.Timeout, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabClient.ResumeLayout(False)
        Me.GroupPawsswd.ResumeLayout(False)
        Me.GroupProxy.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
