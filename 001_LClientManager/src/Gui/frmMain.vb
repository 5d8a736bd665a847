Option Explicit On 

Namespace Gui
''' <summary>クライアントマネージャメインフォーム</summary>
''' <remarks>
''' </remarks>
Public Class frmMain

    ''' <summary>
    ''' Settings handed in by the public constructor. They are passed on to every frmDownLoader and
    ''' frmVersion this form opens, and their BasePath is where z_SetComboUrls looks for system
    ''' folders.
    ''' </summary>
    Private __ManagerSettings As ClientManagerSettings
    ''' <summary>
    ''' Connection URL of the system currently shown. z_SetComboUrls uses it to pick the same system
    ''' again after rebuilding the combo box, and cboURL_SelectedIndexChanged uses it to skip
    ''' redisplay when that URL is re-selected. In VB string comparison Nothing equals String.Empty,
    ''' so before any choice it counts as empty.
    ''' </summary>
    Private SelectedUrl As String

    ''' <summary>
    ''' Private, so callers must use the overload that supplies ClientManagerSettings; this one only
    ''' builds the designer controls.
    ''' </summary>
    Private Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub

    ''' <summary>フォームのコンストラクタ</summary>
    ''' <param name="_ManagerSettings">クライアントマネージャ設定情報</param>
    Public Sub New(ByVal _ManagerSettings As ClientManagerSettings)
        ' Chaining to the private constructor first means the controls exist before the settings
        ' are stored and before Load can run.
        Me.New
        __ManagerSettings = _ManagerSettings
    End Sub

    ''' <summary>フォームロード時イベント</summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントの情報</param>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim SizeLocation As String
        Dim SizeLocationValues() As String
        Dim rect As Rectangle
        Dim screenSize As Size

        ' Reads back the "width,height,x,y" text that frmMain_Closing saves under the same key.
        ' For example, "800,600,50,0" gives an 800x600 window at (50,0). Integer.Parse throws if a
        ' part is not numeric, and indexing throws if there are fewer than four parts.
        SizeLocation = M_GetSetting("FormMain", String.Empty)
        If SizeLocation <> String.Empty Then
            'フォームサイズと表示位置の復帰
            SizeLocationValues = SizeLocation.Split(","c)
            Me.Size = New Size(Integer.Parse(SizeLocationValues(0)), _
                Integer.Parse(SizeLocationValues(1)))
            Me.Location = New Point(Integer.Parse(SizeLocationValues(2)), Integer.Parse(SizeLocationValues(3)))
        Else
            'デフォルトのサイズ設定
            rect = System.Windows.Forms.Screen.PrimaryScreen.Bounds
            screenSize = rect.Size
            ' With no saved value, the designer width is kept and the height becomes the primary
            ' screen height minus 30. On a 1080-pixel-high screen the form is 1050 high and placed
            ' at (50,0).
            Me.Size = New Size(Me.Width, screenSize.Height - 30)
            Me.Location = New Point(50, 0)
        End If
        Me.Text = M_ProgramName

        '画面項目のセット
        z_SetComboUrls()    'コンボボックスの初期化
        z_MenuCommand(String.Empty) '画面リセット
    End Sub

    ''' <summary>フォームクロージングイベント</summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントの情報</param>
    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim SizeLocation As String

        ' Bounds are stored only in the Normal state, so closing while minimized or maximized
        ' keeps the last normal size and position instead of saving those bounds.
        If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
            'フォームサイズと表示位置の保存
            SizeLocation = _
                Me.Size.Width & "," & _
                Me.Size.Height & "," & _
                Me.Location.X & "," & _
                Me.Location.Y
            M_SaveSetting("FormMain", SizeLocation)
        End If
    End Sub

    ''' <summary>フォームリサイズ時イベント</summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントの情報</param>
    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        '列幅を自動調整
        Me.LvSystem.Columns(1).Width = Me.LvSystem.Width - Me.LvSystem.Columns(0).Width - 20
        ' The last column takes whatever width the other columns leave, less a 20-pixel margin.
        ' For LvSystem 400 wide with column 0 at 120, column 1 becomes 260.
        Me.LvFiles.Columns(4).Width = Me.LvFiles.Width - Me.LvFiles.Columns(0).Width _
            - Me.LvFiles.Columns(1).Width - Me.LvFiles.Columns(2).Width - Me.LvFiles.Columns(3).Width - 20
    End Sub

    ''' <summary>【ファイル】→【システム登録】メニュークリックイベント</summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントの情報</param>
    Private Sub MenuSystemNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSystemNew.Click
        z_MenuCommand("Sys_N")
    End Sub

    ''' <summary>【ファイル】→【システム削除】メニュークリックイベント</summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントの情報</param>
    Private Sub MenuSystemDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSystemDelete.Click
        z_MenuCommand("Sys_D")
    End Sub

    ''' <summary>【ファイル】→【プロパティ】メニュークリックイベント</summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントの情報</param>
    Private Sub MenuProperty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        z_MenuCommand("Sys_P")
    End Sub

    ''' <summary>【ファイル】→【閉じる】メニュークリックイベント</summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントの情報</param>
    Private Sub MenuClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuClose.Click
        z_MenuCommand("Sys_X")
    End Sub

    ''' <summary>【操作】→【最新状態をダウンロード】メニュークリックイベント</summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントの情報</param>
    Private Sub MenuDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDownload.Click
        z_MenuCommand("Ope_D")
    End Sub

    ''' <summary>【操作】→【デスクトップアイコンを追加】メニュークリックイベント</summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントの情報</param>
    Private Sub MenuAddIcon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAddIcon.Click
        z_MenuCommand("Ope_I")
    End Sub

    ''' <summary>【操作】→【開始プログラムを実行】メニュークリックイベント</summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントの情報</param>
    Private Sub MenuProgStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuProgStart.Click
        z_MenuCommand("Ope_R")
    End Sub

    ''' <summary>【ヘルプ】→【ドキュメント】メニュークリックイベント</summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントの情報</param>
    Private Sub MenuDocument_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDocument.Click
        'ドキュメント表示
        Help.ShowHelp(Me, System.Windows.Forms.Application.StartupPath + "\ClientManager.chm", HelpNavigator.Topic, "General\Gaiyo.htm")
    End Sub

    ''' <summary>【ヘルプ】→【バージョン】メニュークリックイベント</summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントの情報</param>
    Private Sub MenuVersion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuVersion.Click
        Dim frmVer As frmVersion

        frmVer = New frmVersion(__ManagerSettings)
        frmVer.ShowDialog()
    End Sub

    ''' <summary>ツールバークリックイベント</summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントの情報</param>
    Private Sub TbrMain_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles TbrMain.ButtonClick
        ' Toolbar buttons carry the same command codes as the menus in their Tag. A tag that
        ' matches no code does nothing in z_MenuCommand.
        z_MenuCommand(CType(e.Button.Tag, String))
    End Sub

    ''' <summary>URL選択時イベント</summary>
    ''' <param name="sender">イベントの発生元</param>
    ''' <param name="e">イベントの情報</param>
    Private Sub cboURL_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboURL.SelectedIndexChanged
        Dim NewUrl As WebSystem

        NewUrl = CType(cboURL.SelectedItem, WebSystem)
        ' Setting the same URL again, as z_SetComboUrls does when it restores the selection, does
        ' not trigger another download. Only a change to a different system goes on to
        ' z_DisplaySystem, which opens the downloader.
        If Me.SelectedUrl <> NewUrl.ConnUrl Then
            Me.SelectedUrl = NewUrl.ConnUrl
            z_DisplaySystem()
        End If
    End Sub

    ''' <summary>操作コンボボックスの初期化</summary>
    Private Sub z_SetComboUrls()
        Dim BasePath As String
        Dim ClientManagerFile As Item.ParamFile
        Dim SysCfg As Item.ParamItem
        Dim SystemUrl As String
        Dim ListSystem As WebSystem
        Dim WkSystem As WebSystem

        'システムリストのクリア
        LvSystem.Items.Clear()
        LvFiles.Items.Clear()
        'ComboBoxを空にする
        Me.cboURL.Items.Clear()

        'システムフォルダからURL一覧を作成する
        BasePath = GetFolderPath(__ManagerSettings.BasePath)
        ' Each subfolder of the base path is a candidate system. It gets into the combo box only
        ' if its client management file exists and the "url" parameter of its System/Connect item
        ' is non-empty.
        For Each SystemFolder As String In System.IO.Directory.GetDirectories(BasePath)
            ' The path is rebuilt as BasePath plus the folder name, so this concatenation relies
            ' on BasePath ending with a path separator.
            SystemFolder = BasePath & System.IO.Path.GetFileName(SystemFolder)
            'クライアント管理ファイル読込
            ClientManagerFile = New Item.ParamFile(SystemFolder & "\" & M_ClientLcm)
            If ClientManagerFile.FileExist = True Then
                'URLの取得
                SystemUrl = String.Empty
                SysCfg = ClientManagerFile.GetItem("System", "Connect")
                If SysCfg IsNot Nothing Then SystemUrl = SysCfg.GetParam("url")
                If SystemUrl <> String.Empty Then
                    'コンボボックス用オブジェクトの生成と追加
                    ListSystem = New WebSystem(SystemFolder & "\", SystemUrl, _
                            M_GetSysNC(ClientManagerFile), ClientManagerFile)
                    Me.cboURL.Items.Add(ListSystem)
                End If
            End If
        Next

        '選択URL復元
        If cboURL.Items.Count > 0 And SelectedUrl <> String.Empty Then
            For Each WkSystem In cboURL.Items
                If WkSystem.ConnUrl = SelectedUrl Then
                    '選択されているURLがあればセットする
                    cboURL.SelectedItem = WkSystem
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>メニューコマンドの実行</summary>
    ''' <remarks>メニューの選択によって呼ばれる共通ルーチンを、関数化</remarks>
    Private Sub z_MenuCommand(ByVal cmd As String)

        'コマンドによる分岐
        Select Case cmd
            ' Menus and toolbar share these codes. A code with no Case, including the empty
            ' string, falls through with no action.
            Case "Sys_N" 'ファイル・システム登録
                z_SystemNew()
            Case "Sys_D" 'ファイル・システム削除
                z_SystemDelete()
            Case "Sys_X" 'ファイル・閉じる
                Me.Close()
            Case "Ope_D" '操作・最新状態をダウンロード
                z_DisplaySystem()
            Case "Ope_I" '操作・デスクトップアイコン
                z_CreateDesktopIcon()
            Case "Ope_R" '操作・開始プログラム実行
                z_StartProgram()
        End Select
    End Sub

    ''' <summary>【ファイル】→【システム登録】処理</summary>
    ''' <remarks>URL入力画面の表示</remarks>
    Private Sub z_SystemNew()
        Dim FormNewURL As frmNewURL
        Dim ListSystem As WebSystem
        Dim formDownLoader As frmDownLoader

        Dim InputUrl As String

        'URL入力画面インスタンス作成（入力補助URL一覧設定付き）
        FormNewURL = New frmNewURL()
        ' Every registered URL is given to the input dialog, both as a dropdown choice and in its
        ' UrlList.
        For Each ListSystem In cboURL.Items
            FormNewURL.cboURL.Items.Add(ListSystem.ConnUrl)
            FormNewURL.UrlList.Add(ListSystem.ConnUrl)
        Next

        'デフォルトURL設定
        InputUrl = "http://"
        ' The dialog opens again, pre-filled with the last input, for as long as the downloader
        ' reports a non-empty AbortMsg. The loop ends when a download finishes without one or when
        ' the user cancels.
        Do
            FormNewURL.cboURL.Text = InputUrl

            'URL画面表示
            If FormNewURL.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                InputUrl = FormNewURL.cboURL.Text.Trim

                'ダウンロード画面へ制御移行
                formDownLoader = New frmDownLoader(__ManagerSettings)
                formDownLoader.ConnUrl = InputUrl
                formDownLoader.ShowDialog()

                '中断エラーの場合、再入力
                If formDownLoader.AbortMsg = String.Empty Then Exit Do
            Else
                ' On cancel, the previously selected URL is restored, so the rebuild and display
                ' that follow show the system that was showing before.
                InputUrl = SelectedUrl
                Exit Do
            End If
        Loop

        '選択中URLをセット
        SelectedUrl = InputUrl
        'コンボボックス更新
        z_SetComboUrls()

        'システム情報の表示
        z_DisplaySystemInfo(InputUrl)

    End Sub

    ''' <summary>【ファイル】→【システム削除】処理</summary>
    ''' <remarks>表示中のシステムの削除</remarks>
    Private Sub z_SystemDelete()

        Dim SelectedSystem As WebSystem
        Dim DeleteAnswer As DialogResult

        '表示中システム取得
        SelectedSystem = CType(cboURL.SelectedItem, WebSystem)
        If SelectedSystem Is Nothing Then
            MessageBox.Show("システムを選択してください。", M_ProgramName)
            Exit Sub
        End If

        '削除可否の確認
        DeleteAnswer = MessageBox.Show("システムを削除します。よろしいですか？", _
            M_ProgramName, System.Windows.Forms.MessageBoxButtons.OKCancel)
        ' Any answer other than OK leaves the system in place.
        If DeleteAnswer <> System.Windows.Forms.DialogResult.OK Then Exit Sub

        'システムの削除
        M_DeleteSystem(SelectedSystem.SysFolder, SelectedSystem.LcmFile.GetParam("caption"))
        ' The deleted system's URL is cleared so the rebuild selects nothing. z_SetComboUrls also
        ' empties both list views.
        SelectedUrl = String.Empty
        z_SetComboUrls()

    End Sub

    ''' <summary>システムホームの更新</summary>
    Private Sub z_DisplaySystem()
        ' Runs the downloader for the selected system's folder, URL and credentials, then reloads
        ' everything from disk so the lists show what the download wrote.
        Dim SelectedSystem As WebSystem
        Dim formDownLoader As frmDownLoader

        '表示中システム取得
        SelectedSystem = CType(cboURL.SelectedItem, WebSystem)
        If SelectedSystem Is Nothing Then
            MessageBox.Show("システムを選択してください。", M_ProgramName)
            Exit Sub
        End If

        'ダウンロード画面へ制御移行
        formDownLoader = New frmDownLoader(__ManagerSettings)
        formDownLoader.SysFolder = SelectedSystem.SysFolder  'VSVN-5
        formDownLoader.ConnUrl = SelectedSystem.ConnUrl      'VSVN-5
        formDownLoader.SysNC = SelectedSystem.SysNC          'VSVN-5
        formDownLoader.ShowDialog()
        '操作コンボボックスの再設定
        SelectedUrl = SelectedSystem.ConnUrl
        z_SetComboUrls()
        'システム情報の表示
        z_DisplaySystemInfo(SelectedSystem.ConnUrl)
    End Sub

    ''' <summary>
    ''' Finds the system by URL among the combo items and fills both lists from its client
    ''' management file. With no match, no file object, or a missing file, both lists stay empty
    ''' because they are cleared first.
    ''' </summary>
    Private Sub z_DisplaySystemInfo(ByVal webUrl As String)
        Dim SelectedSystem As WebSystem = Nothing
        Dim sysUrl As WebSystem
        Dim lcmSect As Item.ParamSection
        Dim lcmItem As Item.ParamItem       'VSSP-4
        Dim lcmCaption As String            'VSSP-4
        Dim fiLcmFile As System.IO.FileInfo
        ' Six slots, indices 0 to 5; only 0 to 4 are filled for each file row, so index 5 stays
        ' Nothing.
        Dim Cells(5) As String
        Dim status As String
        Dim lvItem As ListViewItem

        'システムリストのクリア
        LvSystem.Items.Clear()
        LvFiles.Items.Clear()

        '選択中URLのクライアント管理ファイルを取得
        For Each sysUrl In cboURL.Items
            If sysUrl.ConnUrl = webUrl Then
                SelectedSystem = sysUrl
                Exit For
            End If
        Next

        If SelectedSystem IsNot Nothing Then
            If SelectedSystem.LcmFile Is Nothing Then Exit Sub
            If SelectedSystem.LcmFile.FileExist = False Then Exit Sub

            'システム情報一覧へ表示
            lcmItem = SelectedSystem.LcmFile.GetItem("System", "System")
            LvSystem.BeginUpdate()
            lcmCaption = SelectedSystem.LcmFile.ParamsFile
            If lcmCaption.LastIndexOf("/") >= 0 Then
                lcmCaption = lcmCaption.Substring(0, lcmCaption.LastIndexOf("/") + 1)
            End If

            LvSystem.Items.Add(New ListViewItem(New String() {"フォルダー", SelectedSystem.SysFolder}))
            LvSystem.Items.Add(New ListViewItem(New String() {"ユーザー名", lcmItem.GetParam("company")}))
            LvSystem.Items.Add(New ListViewItem(New String() {"システム名", lcmItem.GetParam("caption")}))
            LvSystem.Items.Add(New ListViewItem(New String() {"開始プログラム", lcmItem.GetParam("start")}))
            LvSystem.Items.Add(New ListViewItem(New String() {"デスクトップアイコン", lcmItem.GetParam("desktop")}))
            LvSystem.EndUpdate()

            'ファイル情報一覧へ表示
            LvFiles.BeginUpdate()
            lcmSect = SelectedSystem.LcmFile.GetSection("Files")
            Dim lcmItemCaption As String    'VSSP-4
            ' Each item in the Files section is one managed file; its Name is a path relative to
            ' the system folder.
            For Each lcmItem In lcmSect.Items
                'ファイル説明の取得      'VSSP-4
                lcmItemCaption = lcmItem.GetParam("caption")
                ' The markers are appended in this order. A file captioned "main" with both delete
                ' and not-ow set shows "main【削除要求】【上書禁止】".
                If lcmItem.IsTrue("delete") = True Then
                    lcmItemCaption &= "【削除要求】"
                End If
                If lcmItem.IsTrue("not-ow") = True Then
                    lcmItemCaption &= "【上書禁止】"
                End If
                'セルへデータセット
                Cells(0) = lcmItem.Name
                ' SysFolder already ends with "\", so the relative name is appended directly.
                fiLcmFile = New System.IO.FileInfo(SelectedSystem.SysFolder & lcmItem.Name)
                If fiLcmFile.Exists Then
                    Cells(1) = CStr(fiLcmFile.Length)
                    ' "G" is the general date and time format of the current culture.
                    Cells(2) = fiLcmFile.LastWriteTime.ToString("G")
                    status = lcmItem.GetParam("status")
                    ' An empty status is shown as ○ and any other status text is shown as it is. A
                    ' file missing on disk shows × with blank size and time.
                    Select Case status
                        Case String.Empty
                            Cells(3) = "○"
                        Case Else
                            Cells(3) = status
                    End Select
                Else
                    Cells(1) = String.Empty
                    Cells(2) = String.Empty
                    Cells(3) = "×"
                End If
                Cells(4) = lcmItemCaption

                'リストに行追加
                lvItem = New ListViewItem(Cells)
                ' The row keeps the ParamItem it was built from in Tag.
                lvItem.Tag = lcmItem        'VSVN-5
                LvFiles.Items.Add(lvItem)

            Next
            LvFiles.EndUpdate()
        End If
    End Sub

    ''' <summary>デスクトップアイコンの作成</summary>
    ''' <remarks>選択されているシステムのデスクトップアイコンを作成</remarks>
    Private Sub z_CreateDesktopIcon()

        Dim SelectedSystem As WebSystem

        'システムの選択
        SelectedSystem = CType(cboURL.SelectedItem, WebSystem)
        If SelectedSystem Is Nothing Then
            MessageBox.Show("システムを選択してください。", M_ProgramName)
            Exit Sub
        End If

        ' The icon is built from the system folder and its client management file.
        M_CreateDesktopIcon(SelectedSystem.SysFolder, SelectedSystem.LcmFile, -1)

    End Sub

    ''' <summary>開始プログラムの実行</summary>
    ''' <remarks>選択されているシステムの開始プログラムを実行</remarks>
    Private Sub z_StartProgram()

        Dim SelectedSystem As WebSystem
        Dim BasePath As String
        Dim StartProgram As String

        'システムの選択
        SelectedSystem = CType(cboURL.SelectedItem, WebSystem)
        If SelectedSystem Is Nothing Then
            MessageBox.Show("システムを選択してください。", M_ProgramName)
            Exit Sub
        Else
            BasePath = SelectedSystem.SysFolder
            ' Forward slashes in the start setting become backslashes before the setting is
            ' appended to the folder. For example, "bin/app.exe" under a folder ending in "\"
            ' becomes that folder plus "bin\app.exe".
            StartProgram = SelectedSystem.LcmFile.GetParam("start").Replace("/", "\")
        End If

        If StartProgram <> String.Empty Then
            '開始プログラム実行
            Try
                ' If Shell throws, for instance when the file does not exist, the message shows
                ' the error text followed by the full path it tried.
                Shell(BasePath & StartProgram, AppWinStyle.NormalFocus)
            Catch ex As Exception
                MessageBox.Show(ex.Message & vbLf & vbLf & BasePath & StartProgram, M_ProgramName)
            End Try
        Else
            '設定がない場合、メッセージ表示
            MessageBox.Show("開始プログラムの設定がありません。", M_ProgramName)
        End If

    End Sub

    ''' <summary>
    ''' Holds one registered system: its folder, connection URL, network credential and client
    ''' management file. The form keeps these objects as the combo box items. Outside code can read
    ''' the fields only through the read-only properties, so they change only through the
    ''' constructors and the two Update methods.
    ''' </summary>
    Private Class WebSystem
        '----------------- member variables --------------------
        ''' <summary>システムのフォルダーを取得します</summary>
        Public ReadOnly Property SysFolder() As String
            Get
                Return Me._SysFolder
            End Get
        End Property
        ''' <summary>システムへ接続するためのURLを取得します</summary>
        Public ReadOnly Property ConnUrl() As String
            Get
                Return Me._ConnUrl
            End Get
        End Property
        ''' <summary>システムへ接続するための資格情報を取得します</summary>
        Public ReadOnly Property SysNC() As System.Net.NetworkCredential
            Get
                Return Me._SysNC
            End Get
        End Property
        ''' <summary>システムのクライアント管理ファイルを取得します</summary>
        Public ReadOnly Property LcmFile() As Item.ParamFile
            Get
                Return Me._LcmFile
            End Get
        End Property

        Private _SysFolder As String
        Private _ConnUrl As String
        Private _SysNC As System.Net.NetworkCredential
        Private _LcmFile As Item.ParamFile

        '----------------- public methods --------------------
        ''' <summary>インスタンス作成</summary>
        Public Sub New(ByVal folder As String, ByVal url As String)
            ' This overload leaves the credential and file as Nothing, which is why
            ' z_DisplaySystemInfo checks LcmFile for Nothing before reading it.
            Me._SysFolder = folder
            Me._ConnUrl = url
            Me._SysNC = Nothing
            Me._LcmFile = Nothing
        End Sub

        ''' <summary>インスタンス作成</summary>
        Public Sub New(ByVal folder As String, ByVal url As String, _
                ByVal credential As System.Net.NetworkCredential, ByVal lcmParamFile As Item.ParamFile)
            Me._SysFolder = folder
            Me._ConnUrl = url
            Me._SysNC = credential
            Me._LcmFile = lcmParamFile
        End Sub

        ''' <summary>ToStringのオーバーライド</summary>
        Public Overrides Function ToString() As String
            ' The combo box shows each item through ToString, so the list displays connection
            ' URLs.
            Return Me._ConnUrl
        End Function

        ''' <summary>ネットワーク資格情報の更新</summary>
        Public Sub UpdateCredential(ByVal newcredential As System.Net.NetworkCredential)
            ' Replaces the credential that SysNC returns from now on.
            Me._SysNC = newcredential
        End Sub

        ''' <summary>クライアント管理ファイルの更新</summary>
        Public Sub UpdateLcmFile(ByVal newlcmfile As Item.ParamFile)
            ' Replaces the file object that LcmFile returns, which z_DisplaySystemInfo reads.
            Me._LcmFile = newlcmfile
        End Sub

    End Class

End Class
End Namespace
