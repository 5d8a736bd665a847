Namespace Gui
Partial Class frmDialog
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

    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents MSG As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cmd_CAN As System.Windows.Forms.Button
    Friend WithEvents cmd_OK As System.Windows.Forms.Button
    Friend WithEvents LvSystem As System.Windows.Forms.ListView
    Friend WithEvents cmd_MSG As System.Windows.Forms.Button
    Friend WithEvents chkFolderInit As System.Windows.Forms.CheckBox
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDialog))
        Me.LvSystem = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.MSG = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.chkFolderInit = New System.Windows.Forms.CheckBox
        Me.cmd_MSG = New System.Windows.Forms.Button
        Me.cmd_CAN = New System.Windows.Forms.Button
        Me.cmd_OK = New System.Windows.Forms.Button
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LvSystem
        '
        Me.LvSystem.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.LvSystem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LvSystem.Location = New System.Drawing.Point(0, 0)
        Me.LvSystem.Name = "LvSystem"
        Me.LvSystem.Size = New System.Drawing.Size(560, 125)
        Me.LvSystem.TabIndex = 3
        Me.LvSystem.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "項目"
        Me.ColumnHeader1.Width = 120
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "値"
        Me.ColumnHeader2.Width = 416
        '
        'MSG
        '
        Me.MSG.BackColor = System.Drawing.Color.Beige
        Me.MSG.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.MSG.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MSG.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MSG.Location = New System.Drawing.Point(0, 125)
        Me.MSG.Name = "MSG"
        Me.MSG.Size = New System.Drawing.Size(560, 56)
        Me.MSG.TabIndex = 4
        Me.MSG.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.chkFolderInit)
        Me.Panel1.Controls.Add(Me.cmd_MSG)
        Me.Panel1.Controls.Add(Me.cmd_CAN)
        Me.Panel1.Controls.Add(Me.cmd_OK)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 181)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(560, 40)
        Me.Panel1.TabIndex = 0
        '
        'chkFolderInit
        '
        Me.chkFolderInit.Location = New System.Drawing.Point(40, 8)
        Me.chkFolderInit.Name = "chkFolderInit"
        Me.chkFolderInit.Size = New System.Drawing.Size(152, 16)
        Me.chkFolderInit.TabIndex = 4
        Me.chkFolderInit.Text = "フォルダーを初期化する"
        Me.chkFolderInit.Visible = False
        '
        'cmd_MSG
        '
        Me.cmd_MSG.Location = New System.Drawing.Point(320, 8)
        Me.cmd_MSG.Name = "cmd_MSG"
        Me.cmd_MSG.Size = New System.Drawing.Size(72, 24)
        Me.cmd_MSG.TabIndex = 3
        Me.cmd_MSG.Text = "説明"
        Me.cmd_MSG.Visible = False
        '
        'cmd_CAN
        '
        Me.cmd_CAN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmd_CAN.Location = New System.Drawing.Point(496, 8)
        Me.cmd_CAN.Name = "cmd_CAN"
        Me.cmd_CAN.Size = New System.Drawing.Size(48, 24)
        Me.cmd_CAN.TabIndex = 2
        Me.cmd_CAN.Text = "取消"
        '
        'cmd_OK
        '
        Me.cmd_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmd_OK.Location = New System.Drawing.Point(416, 8)
        Me.cmd_OK.Name = "cmd_OK"
        Me.cmd_OK.Size = New System.Drawing.Size(72, 24)
        Me.cmd_OK.TabIndex = 1
        Me.cmd_OK.Text = "OK"
        '
        'frmDialog
        '
        Me.AcceptButton = Me.cmd_OK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.CancelButton = Me.cmd_CAN
        Me.ClientSize = New System.Drawing.Size(560, 221)
        Me.Controls.Add(Me.LvSystem)
        Me.Controls.Add(Me.MSG)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "確認"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
