Namespace Gui
Partial Class frmDownLoader
	Inherits System.Windows.Forms.Form

	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

#Region " Windows フォーム デザイナで生成されたコード "

	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer

	Friend WithEvents sbrChecker As System.Windows.Forms.StatusBar
	Friend WithEvents pbrChecker As System.Windows.Forms.ProgressBar
	Friend WithEvents lblProg As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタは使用しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDownLoader))
		Me.sbrChecker = New System.Windows.Forms.StatusBar
		Me.pbrChecker = New System.Windows.Forms.ProgressBar
		Me.lblProg = New System.Windows.Forms.Label
		Me.SuspendLayout()
		'
		'sbrChecker
		'
		Me.sbrChecker.Location = New System.Drawing.Point(0, 85)
		Me.sbrChecker.Name = "sbrChecker"
		Me.sbrChecker.Size = New System.Drawing.Size(438, 22)
		Me.sbrChecker.TabIndex = 1
		'
		'pbrChecker
		'
		Me.pbrChecker.Location = New System.Drawing.Point(88, 48)
		Me.pbrChecker.Name = "pbrChecker"
		Me.pbrChecker.Size = New System.Drawing.Size(232, 16)
		Me.pbrChecker.TabIndex = 2
		'
		'lblProg
		'
		Me.lblProg.Location = New System.Drawing.Point(96, 32)
		Me.lblProg.Name = "lblProg"
		Me.lblProg.Size = New System.Drawing.Size(224, 16)
		Me.lblProg.TabIndex = 3
		Me.lblProg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'frmDownLoader
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
		Me.ClientSize = New System.Drawing.Size(438, 107)
		Me.Controls.Add(Me.lblProg)
		Me.Controls.Add(Me.pbrChecker)
		Me.Controls.Add(Me.sbrChecker)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmDownLoader"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
		Me.Text = "プログラム配布チェック"
		Me.TopMost = True
		Me.ResumeLayout(False)

	End Sub

#End Region

End Class
End Namespace
