Namespace Gui
	Partial Class frmVersion
		Inherits System.Windows.Forms.Form

		'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
		Protected Overloads Overrides Sub Dispose( ByVal disposing As Boolean )
			If disposing Then
				If Not (components Is Nothing) Then
					components.Dispose()
				End If
			End If
			MyBase.Dispose(disposing)
		End Sub

		'Windows フォーム デザイナで必要です。
		Private components As System.ComponentModel.IContainer

		Friend WithEvents Label2 As System.Windows.Forms.Label
		Friend WithEvents cmd_OK As System.Windows.Forms.Button
		Friend WithEvents lblCopyRight As System.Windows.Forms.Label
		Friend WithEvents lblComment As System.Windows.Forms.Label
		Friend WithEvents LblVersion As System.Windows.Forms.Label
		Friend WithEvents PicLogo As System.Windows.Forms.PictureBox
		Friend WithEvents cmd_Update As System.Windows.Forms.Button
		'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
		'Windows フォーム デザイナを使用して変更できます.  
		'コード エディタを使って編集しないでください。
		<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
			Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmVersion))
			Me.Label2 = New System.Windows.Forms.Label()
			Me.cmd_OK = New System.Windows.Forms.Button()
			Me.lblCopyRight = New System.Windows.Forms.Label()
			Me.lblComment = New System.Windows.Forms.Label()
			Me.LblVersion = New System.Windows.Forms.Label()
			Me.PicLogo = New System.Windows.Forms.PictureBox()
			Me.cmd_Update = New System.Windows.Forms.Button()
			Me.SuspendLayout()
			'
			'Label2
			'
			Me.Label2.BackColor = System.Drawing.Color.Black
			Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
			Me.Label2.Location = New System.Drawing.Point(8, 208)
			Me.Label2.Name = "Label2"
			Me.Label2.Size = New System.Drawing.Size(424, 1)
			Me.Label2.TabIndex = 1
			Me.Label2.Text = "Label2"
			'
			'cmd_OK
			'
			Me.cmd_OK.DialogResult = System.Windows.Forms.DialogResult.OK
			Me.cmd_OK.Location = New System.Drawing.Point(352, 232)
			Me.cmd_OK.Name = "cmd_OK"
			Me.cmd_OK.TabIndex = 2
			Me.cmd_OK.Text = "OK"
			'
			'lblCopyRight
			'
			Me.lblCopyRight.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
			Me.lblCopyRight.Location = New System.Drawing.Point(16, 224)
			Me.lblCopyRight.Name = "lblCopyRight"
			Me.lblCopyRight.Size = New System.Drawing.Size(320, 40)
			Me.lblCopyRight.TabIndex = 3
			Me.lblCopyRight.Text = "Copyright(c) Example Works and Sample Labs [1995-2007]"
			'
			'lblComment
			'
			Me.lblComment.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
			Me.lblComment.Font = New System.Drawing.Font("ＭＳ ゴシック", 9, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
			Me.lblComment.Location = New System.Drawing.Point(96, 72)
			Me.lblComment.Name = "lblComment"
			Me.lblComment.Size = New System.Drawing.Size(328, 80)
			Me.lblComment.TabIndex = 4
			'
			'LblVersion
			'
			Me.LblVersion.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
			Me.LblVersion.Font = New System.Drawing.Font("ＭＳ ゴシック", 12, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
			Me.LblVersion.Location = New System.Drawing.Point(16, 24)
			Me.LblVersion.Name = "LblVersion"
			Me.LblVersion.Size = New System.Drawing.Size(408, 32)
			Me.LblVersion.TabIndex = 6
			Me.LblVersion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
			'
			'PicLogo
			'
			Me.PicLogo.Image = CType(resources.GetObject("PicLogo.Image"), System.Drawing.Image)
			Me.PicLogo.Location = New System.Drawing.Point(16, 80)
			Me.PicLogo.Name = "PicLogo"
			Me.PicLogo.Size = New System.Drawing.Size(64, 64)
			Me.PicLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
			Me.PicLogo.TabIndex = 7
			Me.PicLogo.TabStop = False
			'
			'cmd_Update
			'
			Me.cmd_Update.Enabled = False
			Me.cmd_Update.Location = New System.Drawing.Point(312, 168)
			Me.cmd_Update.Name = "cmd_Update"
			Me.cmd_Update.Size = New System.Drawing.Size(112, 24)
			Me.cmd_Update.TabIndex = 8
			Me.cmd_Update.Text = "アップデート確認"
			'
			'frmVersion
			'
			Me.AcceptButton = Me.cmd_OK
			Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
			Me.ClientSize = New System.Drawing.Size(450, 288)
			Me.Controls.Add(Me.cmd_Update)
			Me.Controls.Add(Me.PicLogo)
			Me.Controls.Add(Me.LblVersion)
			Me.Controls.Add(Me.lblComment)
			Me.Controls.Add(Me.lblCopyRight)
			Me.Controls.Add(Me.cmd_OK)
			Me.Controls.Add(Me.Label2)
			Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
			Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
			Me.MaximizeBox = False
			Me.MinimizeBox = False
			Me.Name = "frmVersion"
			Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
			Me.Text = "バージョン情報"
			Me.ResumeLayout(False)

		End Sub

	End Class
End Namespace
