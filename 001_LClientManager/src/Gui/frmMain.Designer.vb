Namespace Gui
Partial Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

    'フォームが dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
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

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    Friend WithEvents Sbrmain As System.Windows.Forms.StatusBar
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents TbrMain As System.Windows.Forms.ToolBar
    Friend WithEvents ImageMain As System.Windows.Forms.ImageList
    Friend WithEvents TbrExit As System.Windows.Forms.ToolBarButton
    Friend WithEvents PanelMain As System.Windows.Forms.Panel
    Friend WithEvents ClmDescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuFile As System.Windows.Forms.MenuItem
    Friend WithEvents MenuClose As System.Windows.Forms.MenuItem
    Friend WithEvents ClmFileName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ClmStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents MenuSystemNew As System.Windows.Forms.MenuItem
    Friend WithEvents MenuOperation As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSystemDelete As System.Windows.Forms.MenuItem
    Friend WithEvents LvFiles As System.Windows.Forms.ListView
    Friend WithEvents LvSystem As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents PanelURL As System.Windows.Forms.Panel
    Friend WithEvents cboURL As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ClmDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents ClmSize As System.Windows.Forms.ColumnHeader
    Friend WithEvents MenuVersion As System.Windows.Forms.MenuItem
    Friend WithEvents TbrSep1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents TbrSystemNew As System.Windows.Forms.ToolBarButton
    Friend WithEvents TbrSystemDelete As System.Windows.Forms.ToolBarButton
    Friend WithEvents TbrSep2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuAddIcon As System.Windows.Forms.MenuItem
    Friend WithEvents TbrAddIcon As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuDownload As System.Windows.Forms.MenuItem
    Friend WithEvents MenuProgStart As System.Windows.Forms.MenuItem
    Friend WithEvents MenuDocument As System.Windows.Forms.MenuItem
    Friend WithEvents TbrDownload As System.Windows.Forms.ToolBarButton
    Friend WithEvents TbrProgStart As System.Windows.Forms.ToolBarButton
    '注意 : 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.Sbrmain = New System.Windows.Forms.StatusBar
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuFile = New System.Windows.Forms.MenuItem
        Me.MenuSystemNew = New System.Windows.Forms.MenuItem
        Me.MenuSystemDelete = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.MenuClose = New System.Windows.Forms.MenuItem
        Me.MenuOperation = New System.Windows.Forms.MenuItem
        Me.MenuDownload = New System.Windows.Forms.MenuItem
        Me.MenuAddIcon = New System.Windows.Forms.MenuItem
        Me.MenuProgStart = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MenuDocument = New System.Windows.Forms.MenuItem
        Me.MenuVersion = New System.Windows.Forms.MenuItem
        Me.TbrMain = New System.Windows.Forms.ToolBar
        Me.TbrExit = New System.Windows.Forms.ToolBarButton
        Me.TbrSep1 = New System.Windows.Forms.ToolBarButton
        Me.TbrSystemNew = New System.Windows.Forms.ToolBarButton
        Me.TbrSystemDelete = New System.Windows.Forms.ToolBarButton
        Me.TbrSep2 = New System.Windows.Forms.ToolBarButton
        Me.TbrDownload = New System.Windows.Forms.ToolBarButton
        Me.TbrAddIcon = New System.Windows.Forms.ToolBarButton
        Me.TbrProgStart = New System.Windows.Forms.ToolBarButton
        Me.ImageMain = New System.Windows.Forms.ImageList(Me.components)
        Me.PanelMain = New System.Windows.Forms.Panel
        Me.LvFiles = New System.Windows.Forms.ListView
        Me.ClmFileName = New System.Windows.Forms.ColumnHeader
        Me.ClmSize = New System.Windows.Forms.ColumnHeader
        Me.ClmDate = New System.Windows.Forms.ColumnHeader
        Me.ClmStatus = New System.Windows.Forms.ColumnHeader
        Me.ClmDescription = New System.Windows.Forms.ColumnHeader
        Me.LvSystem = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.PanelURL = New System.Windows.Forms.Panel
        Me.cboURL = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.PanelMain.SuspendLayout()
        Me.PanelURL.SuspendLayout()
        Me.SuspendLayout()
        '
        'Sbrmain
        '
        Me.Sbrmain.Location = New System.Drawing.Point(0, 371)
        Me.Sbrmain.Name = "Sbrmain"
        Me.Sbrmain.Size = New System.Drawing.Size(648, 22)
        Me.Sbrmain.TabIndex = 1
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuFile, Me.MenuOperation, Me.MenuItem3})
        '
        'MenuFile
        '
        Me.MenuFile.Index = 0
        Me.MenuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuSystemNew, Me.MenuSystemDelete, Me.MenuItem8, Me.MenuClose})
        Me.MenuFile.Text = "ファイル(&F)"
        '
        'MenuSystemNew
        '
        Me.MenuSystemNew.Index = 0
        Me.MenuSystemNew.Text = "システム登録(&N)"
        '
        'MenuSystemDelete
        '
        Me.MenuSystemDelete.Index = 1
        Me.MenuSystemDelete.Text = "システム削除(&D)"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 2
        Me.MenuItem8.Text = "-"
        '
        'MenuClose
        '
        Me.MenuClose.Index = 3
        Me.MenuClose.Text = "閉じる(&X)"
        '
        'MenuOperation
        '
        Me.MenuOperation.Index = 1
        Me.MenuOperation.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuDownload, Me.MenuAddIcon, Me.MenuProgStart})
        Me.MenuOperation.Text = "操作(&O)"
        '
        'MenuDownload
        '
        Me.MenuDownload.Index = 0
        Me.MenuDownload.Text = "最新状態をダウンロード(&D)"
        '
        'MenuAddIcon
        '
        Me.MenuAddIcon.Index = 1
        Me.MenuAddIcon.Text = "デスクトップアイコンを追加(&I)"
        '
        'MenuProgStart
        '
        Me.MenuProgStart.Index = 2
        Me.MenuProgStart.Text = "開始プログラムを実行(&R)"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 2
        Me.MenuItem3.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuDocument, Me.MenuVersion})
        Me.MenuItem3.Text = "ヘルプ(&H)"
        '
        'MenuDocument
        '
        Me.MenuDocument.Index = 0
        Me.MenuDocument.Text = "ドキュメント(&D)"
        '
        'MenuVersion
        '
        Me.MenuVersion.Index = 1
        Me.MenuVersion.Text = "バージョン(&V)"
        '
        'TbrMain
        '
        Me.TbrMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.TbrExit, Me.TbrSep1, Me.TbrSystemNew, Me.TbrSystemDelete, Me.TbrSep2, Me.TbrDownload, Me.TbrAddIcon, Me.TbrProgStart})
        Me.TbrMain.DropDownArrows = True
        Me.TbrMain.ImageList = Me.ImageMain
        Me.TbrMain.Location = New System.Drawing.Point(0, 0)
        Me.TbrMain.Name = "TbrMain"
        Me.TbrMain.ShowToolTips = True
        Me.TbrMain.Size = New System.Drawing.Size(648, 28)
        Me.TbrMain.TabIndex = 2
        '
        'TbrExit
        '
        Me.TbrExit.ImageIndex = 0
        Me.TbrExit.Tag = "Sys_X"
        Me.TbrExit.ToolTipText = "プログラム終了"
        '
        'TbrSep1
        '
        Me.TbrSep1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'TbrSystemNew
        '
        Me.TbrSystemNew.ImageIndex = 1
        Me.TbrSystemNew.Tag = "Sys_N"
        Me.TbrSystemNew.ToolTipText = "新規URLでシステム登録"
        '
        'TbrSystemDelete
        '
        Me.TbrSystemDelete.ImageIndex = 2
        Me.TbrSystemDelete.Tag = "Sys_D"
        Me.TbrSystemDelete.ToolTipText = "表示中のシステムを削除"
        '
        'TbrSep2
        '
        Me.TbrSep2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'TbrDownload
        '
        Me.TbrDownload.ImageIndex = 4
        Me.TbrDownload.Tag = "Ope_D"
        Me.TbrDownload.ToolTipText = "最新状態のファイルをダウンロード"
        '
        'TbrAddIcon
        '
        Me.TbrAddIcon.ImageIndex = 5
        Me.TbrAddIcon.Tag = "Ope_I"
        Me.TbrAddIcon.ToolTipText = "デスクトップにアイコンを追加"
        '
        'TbrProgStart
        '
        Me.TbrProgStart.ImageIndex = 6
        Me.TbrProgStart.Tag = "Ope_R"
        Me.TbrProgStart.ToolTipText = "開始プログラムの実行"
        '
        'ImageMain
        '
        Me.ImageMain.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageMain.ImageStream = CType(resources.GetObject("ImageMain.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageMain.TransparentColor = System.Drawing.Color.Transparent
        '
        'PanelMain
        '
        Me.PanelMain.Controls.Add(Me.LvFiles)
        Me.PanelMain.Controls.Add(Me.LvSystem)
        Me.PanelMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelMain.Location = New System.Drawing.Point(0, 56)
        Me.PanelMain.Name = "PanelMain"
        Me.PanelMain.Size = New System.Drawing.Size(648, 315)
        Me.PanelMain.TabIndex = 5
        '
        'LvFiles
        '
        Me.LvFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ClmFileName, Me.ClmSize, Me.ClmDate, Me.ClmStatus, Me.ClmDescription})
        Me.LvFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LvFiles.FullRowSelect = True
        Me.LvFiles.GridLines = True
        Me.LvFiles.Location = New System.Drawing.Point(0, 96)
        Me.LvFiles.Name = "LvFiles"
        Me.LvFiles.Size = New System.Drawing.Size(648, 219)
        Me.LvFiles.TabIndex = 0
        Me.LvFiles.View = System.Windows.Forms.View.Details
        '
        'ClmFileName
        '
        Me.ClmFileName.Text = "ファイル名"
        Me.ClmFileName.Width = 150
        '
        'ClmSize
        '
        Me.ClmSize.Text = "サイズ"
        Me.ClmSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ClmDate
        '
        Me.ClmDate.Text = "ファイル日付"
        Me.ClmDate.Width = 130
        '
        'ClmStatus
        '
        Me.ClmStatus.Text = "状況"
        Me.ClmStatus.Width = 80
        '
        'ClmDescription
        '
        Me.ClmDescription.Text = "ファイル説明"
        Me.ClmDescription.Width = 200
        '
        'LvSystem
        '
        Me.LvSystem.BackColor = System.Drawing.SystemColors.Window
        Me.LvSystem.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.LvSystem.Dock = System.Windows.Forms.DockStyle.Top
        Me.LvSystem.GridLines = True
        Me.LvSystem.Location = New System.Drawing.Point(0, 0)
        Me.LvSystem.Name = "LvSystem"
        Me.LvSystem.Size = New System.Drawing.Size(648, 96)
        Me.LvSystem.TabIndex = 1
        Me.LvSystem.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "システム情報"
        Me.ColumnHeader1.Width = 150
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "システムデータ"
        Me.ColumnHeader2.Width = 470
        '
        'PanelURL
        '
        Me.PanelURL.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelURL.Controls.Add(Me.cboURL)
        Me.PanelURL.Controls.Add(Me.Label1)
        Me.PanelURL.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelURL.Location = New System.Drawing.Point(0, 28)
        Me.PanelURL.Name = "PanelURL"
        Me.PanelURL.Size = New System.Drawing.Size(648, 28)
        Me.PanelURL.TabIndex = 6
        '
        'cboURL
        '
        Me.cboURL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboURL.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboURL.Location = New System.Drawing.Point(96, 0)
        Me.cboURL.Name = "cboURL"
        Me.cboURL.Size = New System.Drawing.Size(548, 20)
        Me.cboURL.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 24)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "URLアドレス："
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(648, 393)
        Me.Controls.Add(Me.PanelMain)
        Me.Controls.Add(Me.Sbrmain)
        Me.Controls.Add(Me.PanelURL)
        Me.Controls.Add(Me.TbrMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "frmMain"
        Me.Text = "LLL/.net クライアントマネージャ"
        Me.PanelMain.ResumeLayout(False)
        Me.PanelURL.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
