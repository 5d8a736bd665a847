Namespace Gui
Partial Class frmDialogMsg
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

    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents cmd_OK As System.Windows.Forms.Button
    Friend WithEvents lblMSG As System.Windows.Forms.RichTextBox
    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDialogMsg))
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.cmd_OK = New System.Windows.Forms.Button
        Me.lblMSG = New System.Windows.Forms.RichTextBox
        Me.pnlTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTop
        '
        Me.pnlTop.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlTop.Controls.Add(Me.cmd_OK)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(600, 32)
        Me.pnlTop.TabIndex = 0
        '
        'cmd_OK
        '
        Me.cmd_OK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmd_OK.Location = New System.Drawing.Point(16, 0)
        Me.cmd_OK.Name = "cmd_OK"
        Me.cmd_OK.Size = New System.Drawing.Size(64, 24)
        Me.cmd_OK.TabIndex = 0
        Me.cmd_OK.Text = "閉じる"
        '
        'lblMSG
        '
        Me.lblMSG.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblMSG.Location = New System.Drawing.Point(0, 32)
        Me.lblMSG.Name = "lblMSG"
        Me.lblMSG.ReadOnly = True
        Me.lblMSG.Size = New System.Drawing.Size(600, 325)
        Me.lblMSG.TabIndex = 1
        Me.lblMSG.TabStop = False
        Me.lblMSG.Text = ""
        '
        'frmDialogMsg
        '
        Me.AcceptButton = Me.cmd_OK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.CancelButton = Me.cmd_OK
        Me.ClientSize = New System.Drawing.Size(600, 357)
        Me.Controls.Add(Me.lblMSG)
        Me.Controls.Add(Me.pnlTop)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDialogMsg"
        Me.Text = "説明"
        Me.pnlTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
