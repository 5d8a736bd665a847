Option Explicit On 

Imports System
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Net
Imports Microsoft.Win32
Imports LClientManager.Item
Imports LClientManager.Util

Namespace Gui
''' <summary>
''' Drives one download-and-install pass for a system described by a remote .lcm list. Load fetches
''' the list, checks the client manager, settles the local folder, marks changed files, stages them
''' in _ldownload, moves them into place, saves the list locally and optionally posts a log.
''' Outcomes are reported to callers through AbortMsg, RequestCount and NormalClose after ShowDialog
''' returns.
''' </summary>
Public Class frmDownLoader

#Region "フィールド"

	Public ConnUrl As String = ""				'URL http://host/path/config.lcm

	Private UrlBase As String = ""				'URL http://host/path/
	''' <summary>
	''' The list file name without its ".lcm" suffix, for example "config". It is only sent in the
	''' login item of the log.
	''' </summary>
	Private LcmName As String = ""
	''' <summary>
	''' Stays Nothing unless z_RequestLcmFile downloaded a list that has System/System and a Files
	''' section. Load uses Nothing here, together with an empty result, as the sign that the
	''' connection failed.
	''' </summary>
	Public UrlLcmFile As ParamFile = Nothing	'ダウンロードリスト
	Public IsClientManager As Boolean = False	'クライアントマネージャのアップデートか
	Public SaveCredMode As Boolean				'資格情報保存モードか
	Public SysNC As NetworkCredential = Nothing	'登録システムのユーザー認証情報
	Public NormalClose As Boolean = False		'ダウンロード終了 trueならフォームクローズ時の例外処理をスルーする
	Public AbortMsg As String = ""				'ダウンロード中止メッセージ
	Public OfflineMode As Boolean = False		'オフラインモードか

	Public SysFolder As String = ""				'登録システムのフォルダー
	Private SystemUser As String = ""			'システムのユーザー
	Private SystemName As String = ""			'システム名
	''' <summary>
	''' Set by z_CheckFolder when a folder is created or overwritten. It suppresses the update
	''' confirmation in z_CheckFiles and makes the log report "all" as the download count.
	''' </summary>
	Private IsNewSystem As Boolean = False

	'ダウンロードリストチェック変数
	Public DeleteCount As Integer = 0
	''' <summary>
	''' RequestCount counts items marked "download" and DeleteCount counts items marked "delete" by
	''' z_CheckFiles. DownloadCount counts files actually fetched by z_DownloadFiles. Callers read
	''' RequestCount after ShowDialog.
	''' </summary>
	Public RequestCount As Integer = 0
	Public DownloadCount As Integer = 0

	''' <summary>
	''' Suffix from System/Extent "sub". When it is non-empty, matching files are fetched from a
	''' renamed server path, and "_" &amp; ExtentSub is stripped from local paths.
	''' </summary>
	Private ExtentSub As String = ""			'拡張子に該当する_サブ
	''' <summary>
	''' Holds the settings passed to the public constructor. Its BasePath, Timeout and RequestSize
	''' are read on every folder and request step, so the form can only be built through that
	''' constructor.
	''' </summary>
	Private __ManagerSettings As ClientManagerSettings
	Private __Proxy As WebProxy

#End Region

	''' <summary>
	''' Reached only by chaining from the public constructor, which keeps the designer
	''' initialisation in one place.
	''' </summary>
	Private Sub New()
		
		'この呼び出しはデザイナで必要です。
		InitializeComponent()

		'InitializeComponent() 呼び出しの後で初期化を追加します。
	End Sub

	Public Sub New(ByVal _ManagerSettings As ClientManagerSettings)
		Me.New()
		__ManagerSettings = _ManagerSettings

		' A proxy is created only when an address is configured, and then carries a port only when
		' one is given. Integer.Parse throws here if ProxyPort is not numeric. A non-Nothing
		' __Proxy also switches z_RequestFile from WebClient to WebRequest.
		If __ManagerSettings.ProxyAddress <> "" Then
			If __ManagerSettings.ProxyPort <> "" Then
				__Proxy = New WebProxy(__ManagerSettings.ProxyAddress, Integer.Parse(__ManagerSettings.ProxyPort))
			Else
				__Proxy = New WebProxy(__ManagerSettings.ProxyAddress)
			End If
		End If
	End Sub

	'フォームロード時のイベント ダウンロードチェックシーケンス
	Private Sub frmDownLoader_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim result As String
		Dim LcmMgrItem As ParamItem
		' The local client file from any earlier install. Its company and caption give the title
		' until the downloaded list replaces them.
		Dim LcmFile As New ParamFile(SysFolder & M_ClientLcm)

		If LcmFile.FileExist Then
			SystemUser = LcmFile.GetParam("company")
			SystemName = LcmFile.GetParam("caption")
			Text = SystemUser & " - " & SystemName
		End If
		If SysNC IsNot Nothing Then
			' Credentials handed in before loading are treated as ones to store, so z_SaveLcmFile
			' writes them back encrypted.
			SaveCredMode = True
		End If
		' The form is shown and DoEvents is pumped before each slow step, because the whole
		' sequence runs synchronously inside Load.
		Me.Show()

		lblProg.Text = "インターネット接続中..."
		Application.DoEvents()

		'[ Lcmファイルをダウンロードする ]
		result = z_RequestLcmFile(Me.ConnUrl)

		'[ ステップダウンロード ]
		If Not result = "" Or UrlLcmFile Is Nothing Then
			' -Lcmダウンロードエラー もしくは ダウンロードリスト形式確認エラー
			If result = "" And UrlLcmFile Is Nothing Then
				' The connection-failure branch is reached only when z_RequestLcmFile returned ""
				' without setting UrlLcmFile, which is how it reports a failed download. Offline
				' start needs both a non-empty "start" and an "offline" equal to "True" in
				' M_StartLcmFile.
				If M_StartLcmFile IsNot Nothing Then
					If M_StartLcmFile.FileExist Then
						If Not M_StartLcmFile.GetParam("start") = "" And M_StartLcmFile.GetParam("offline") = Boolean.TrueString Then
							OfflineMode = True
							NormalClose = True
						End If
					End If
				End If
				Dim datfrm As New frmDialog
				datfrm.ConnUrl = Me.ConnUrl
				datfrm.LcmFile = LcmFile
				datfrm.MSG.Text = "インターネットに接続できません。"
				If OfflineMode Then
					datfrm.MSG.Text &= "オフラインで起動します。"
				Else
					datfrm.MSG.Text &= "操作終了します。"
				End If
				' Cancelling the dialog withdraws the offline start, so the Closing handler
				' records a form-close abort.
				If datfrm.ShowDialog(Me) = DialogResult.Cancel Then
					OfflineMode = False
					NormalClose = False
				End If
			Else
				' Format and licence errors return a message, so they land here instead of in the
				' offline path.
				AbortMsg = "ダウンロードリスト取得エラー"
			End If
			Me.Close()
			Exit Sub
		End If

		'[ クライアントマネージャのアップデートをチェックする... "System/MgrLcm" ]
		LcmMgrItem = UrlLcmFile.GetItem("System", "MgrLcm")
		' A list naming System/MgrLcm first runs a nested client-manager update.
		' z_CheckClientManager may end the whole process.
		If LcmMgrItem IsNot Nothing Then
			lblProg.Text = "クライアントマネージャの更新チェック中..."
			Application.DoEvents()
			z_CheckClientManager(LcmMgrItem)
		End If

		'[ フォルダのチェック システムフォルダーを決定する ]
		Dim FolderMessage As String
		lblProg.Text = "フォルダーをチェック中..."
		Application.DoEvents()
		' This call may create, replace or delete the system folder, and it fixes SysFolder for
		' all later paths. Any non-empty result, including a completed deletion, stops the run.
		FolderMessage = z_CheckFolder(Me.ConnUrl, UrlLcmFile)
		If (FolderMessage <> "") Then
			AbortMsg = FolderMessage
		Else

			'[ ダウンロードリストをチェックし、仮カウントする (アップデートの中止はここでキャンセルする) ]
			'System OK, UrlLcm OK, UrlSysFolder OK
			lblProg.Text = "ファイル更新の有無をチェック中..."
			Application.DoEvents()
			' Marks each Files item with a status and fills the counts. The list is saved so that
			' the statuses, dates and sizes are kept before downloading starts.
			AbortMsg = z_CheckFiles()
			UrlLcmFile.Save()
		End If

		' Aborted runs still send the log, which carries AbortMsg as its status, but they skip the
		' download, save and icon steps.
		If AbortMsg <> "" Then
			'[ ロギング ]  (中止)
			z_SendLogData()
			Me.Close()
			Exit Sub
		End If

		'[ ダウンロード "system files" download to "_ldownload\" ]

		If RequestCount > 0 Or DeleteCount > 0 Then
			' A run with only deletions skips the download step and goes straight to
			' z_InstallFiles, which performs the deletions.
			If RequestCount > 0 Then
				lblProg.Text = "ファイルをダウンロード中..."    'テキストチェンジ
				Application.DoEvents()

				' Staging goes into _ldownload under the system folder, and nothing is moved into
				' place until z_InstallFiles. After the downloads the list is saved again, because
				' successful items have their status cleared.
				If (z_DownloadFiles(SysFolder & "_ldownload\") <> "") Then
					AbortMsg = "ダウンロードエラー"
				End If
				UrlLcmFile.Save()
			End If

			'[ インストール "system files" install ]
			If (AbortMsg = "") Then
				lblProg.Text = "ファイルをインストール中..."
				Application.DoEvents()
				result = z_InstallFiles()
				If (result <> "") Then
					AbortMsg = "インストールエラー"
				End If
			End If
		End If

		' Points the list at the client file inside SysFolder, so the connect URL, credentials and
		' per-file data go there in z_SaveLcmFile.
		UrlLcmFile.ParamsFile = SysFolder & M_ClientLcm

		'[ Lcmファイルをセーブしてデスクトップアイコンを作成する ]
		z_SaveLcmFile(UrlLcmFile)
		' The icon is made only after a clean run and only when the list names "desktop".
		' CInt(IsNewSystem) passes -1 for True and 0 for False.
		If AbortMsg = "" AndAlso UrlLcmFile.GetParam("desktop") <> "" Then
			lblProg.Text = "デスクトップアイコン登録中..."    'テキストチェンジ
			Application.DoEvents()
			M_CreateDesktopIcon(SysFolder, UrlLcmFile, CInt(IsNewSystem))
		End If

		'[ ロギング ]
		z_SendLogData()

		' Marks the close as expected, so the Closing handler leaves AbortMsg unchanged.
		NormalClose = True
		Me.Close()

	End Sub

	Private Sub frmDownLoader_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		' Any close that was not marked as expected and has no reason yet is recorded as a
		' form-close abort. This is how a user closing the window reaches callers of ShowDialog.
		If Not NormalClose AndAlso (AbortMsg = "") Then
			AbortMsg = "フォームクローズ"
		End If
	End Sub

	'Lcmファイルをダウンロードしてダウンロードリストを確認する
	'Returns: message
	Private Function z_RequestLcmFile(ByVal url As String) As String
		' Returns "" either on success with UrlLcmFile set, or after a download failure with
		' UrlLcmFile left as Nothing. Any other non-empty message is a format or licence error.
		Dim extItem As ParamItem
		Dim secFiles As ParamSection
		Dim updateKey As String
		Dim lcmFile As ParamFile
		Dim tempFile As String
		Dim pos As Integer = url.LastIndexOf("/")
		Dim extPos As Integer = url.LastIndexOf(".")
		Dim retry As Boolean
		Dim sysItem As ParamItem

		If pos >= 0 AndAlso extPos > pos AndAlso url.Substring(extPos).ToLower = ".lcm" Then
			UrlBase = url.Substring(0, pos + 1)
			LcmName = url.Substring(pos + 1, url.Length - pos - 5)
		Else
			Dim formatMsg As String = "URLアドレスの形式が不正です。"
			MessageBox.Show(url & vbLf & vbLf & formatMsg, M_ProgramName)
			Return formatMsg
		End If

		tempFile = Path.GetTempFileName
		Do
			retry = False
			Dim message As String = z_DownloadFile(url, tempFile, Nothing)
			' A message containing "401" opens the credential form with this form as frmDL. OK
			' retries the same download, while Cancel falls through to the error message below.
			If message.IndexOf("401") > 0 Then
				Dim credForm As New frmCredential
				credForm.frmDL = Me
				credForm.lblMSG.Text = message
				If credForm.ShowDialog(Me) = DialogResult.OK Then
					message = ""
					retry = True
				End If
			End If
			If message <> "" Then
				MessageBox.Show(url & vbLf & vbLf & message, M_ProgramName)
				' Returns "" rather than the message on purpose: Load reads "" with no UrlLcmFile
				' as a connection failure.
				Return ""
			End If
		Loop While retry

		lblProg.Text = "ダウンロードリストチェック..."
		Application.DoEvents()

		lcmFile = New ParamFile(tempFile)
		sysItem = lcmFile.GetItem("System", "System")
		secFiles = lcmFile.GetSection("Files")
		' Both the System/System item and the Files section must be present, or the list is
		' rejected before anything else is read.
		If sysItem Is Nothing Or secFiles Is Nothing Then
			Dim dataMsg As String = "ダウンロードリストのデータ形式が不正です。"
			MessageBox.Show(dataMsg, M_ProgramName)
			Return dataMsg
		End If

		'ライセンスのチェック
		updateKey = sysItem.GetParam("update")
		' The licence is only checked when System carries an "update" key. The License item is
		' decrypted with that key and must give "OK" or a date not earlier than today.
		If updateKey <> "" Then
			Dim licenseItem As ParamItem = lcmFile.GetItem("System", "License")
			Try
				Dim crypto As New CryptoRij(updateKey)
				Dim limit As String = crypto.Decrypt(licenseItem.Params)
				If limit <> "OK" AndAlso Date.Parse(limit) < Date.Today Then
					Dim expiredMsg As String = "ライセンス評価期限が過ぎています。"
					MessageBox.Show(expiredMsg, M_ProgramName)
					Return expiredMsg
				End If
			Catch ex As Exception
				Dim invalidMsg As String = "ライセンスデータが不正です。"
				MessageBox.Show(invalidMsg, M_ProgramName)
				Return invalidMsg
			End Try
		End If

		SystemUser = sysItem.GetParam("company")
		SystemName = sysItem.GetParam("caption")
		Me.Text = SystemUser & " - " & SystemName

		'拡張子のサブ指定
		ExtentSub = ""
		extItem = lcmFile.GetItem("System", "Extent")
		If extItem IsNot Nothing Then
			ExtentSub = extItem.GetParam("sub")
			If ExtentSub <> "" Then
				' For exts "dll,exe" and sub "x", a Files item "Foo.dll" gets ext "Foo_dll.x",
				' which z_CheckFile and z_DownloadFiles then fetch instead. The split uses the
				' first dot, so "a.b.dll" yields "b.dll" and matches nothing. Entries are compared
				' as written, without trimming.
				Dim exts() As String = extItem.GetParam("exts").Split(","c)
				For Each fileItem As ParamItem In secFiles.Items
					pos = fileItem.Name.IndexOf(".")
					If pos > 0 Then
						Dim baseName As String = fileItem.Name.Substring(0, pos)
						Dim fileExt As String = fileItem.Name.Substring(pos + 1).ToLower
						For Each ext As String In exts
							If ext = fileExt Then
								fileItem.SetParam("ext", baseName & "_" & fileExt & "." & ExtentSub)
								Exit For
							End If
						Next
					End If
				Next
			End If
		End If

		' UrlLcmFile is only set after every check has passed, so a rejected list leaves it as
		' Nothing.
		UrlLcmFile = lcmFile
		Return ""
	End Function

	'Lcmファイルを保存する
	Private Sub z_SaveLcmFile(ByVal lcmFile As ParamFile)
		Dim paramItem As ParamItem
		Try
			' Each save records the URL this run connected with in System/Connect, creating the
			' item if the list has none.
			paramItem = lcmFile.GetItem("System", "Connect")
			If paramItem Is Nothing Then
				paramItem = New ParamItem("Connect", "")
			End If
			paramItem.SetParam("url", ConnUrl)
			lcmFile.UpdateItem("System", paramItem)

			'*** Credential ストア
			If SysNC IsNot Nothing AndAlso SaveCredMode AndAlso SysNC.UserName <> "" Then
				Dim credWord As String = SysNC.UserName & "/" & SysNC.Password
				If SysNC.Domain <> "" Then
					credWord &= "/" & SysNC.Domain
				End If
				Dim ri As New CryptoRij(M_CredentialKey)
				Dim strEnc As String = ri.Encrypt(credWord)
				paramItem = lcmFile.GetItem("System", "Credential")
				If paramItem Is Nothing Then
					paramItem = New ParamItem("Credential", "")
				End If
				paramItem.Params = strEnc
				lcmFile.UpdateItem("System", paramItem)
			End If
			lcmFile.Save()
		Catch ex As Exception
			MessageBox.Show("クライアント管理ファイルを保存できません。" & vbLf & vbLf & ex.Message, M_ProgramName)
		End Try

	End Sub

	'クライアントマネージャのチェック
	Private Sub z_CheckClientManager(ByVal mgrItem As ParamItem)
		' Runs a second downloader against the manager's own list in the startup folder, sharing
		' this form's credentials and settings. Its Load runs the full sequence in client-manager
		' mode.
		Dim dl As New frmDownLoader(__ManagerSettings)
		dl.IsClientManager = True
		dl.SysFolder = Application.StartupPath & "\"
		dl.ConnUrl = mgrItem.GetParam("url")
		dl.SysNC = SysNC
		dl.ShowDialog(Me)
		' A clean manager update launches LClientUpdater.exe with this system's URL and then ends
		' the process with End. If that update was aborted, the user chooses whether to carry on
		' with the current system. No pending manager files means nothing happens here.
		If dl.RequestCount > 0 Then
			If dl.AbortMsg = "" Then
				Dim path As String = """" & Application.StartupPath & "\" & "LClientUpdater.exe" & """ " & ConnUrl
				Try
					Shell(path, AppWinStyle.MinimizedFocus, False, -1)
					Me.TopMost = False
				Catch ex As Exception
					MessageBox.Show("クライアントアップデータの起動に失敗しました。" & vbLf & vbLf & path, _
					 M_ProgramName)
				End Try
				Me.Close()
				End
			Else
				If MessageBox.Show("｢" & SystemName & "｣ を実行しますか？", _
				 M_ProgramName, _
				 MessageBoxButtons.YesNo) = DialogResult.No Then

					End
				End If
			End If
		End If
	End Sub

	'Lcmファイルからシステムフォルダー指示を確認する - folderに＊なら、ローカルに該当フォルダーがあるかの確認
	Private Function z_CheckFolder(ByVal url As String, ByVal lcmFile As ParamFile) As String
		' "folder" decides the install directory. "*" keeps a SysFolder supplied by the caller,
		' and empty or "*" without one falls back to the system caption.
		Dim folder As String = lcmFile.GetParam("folder")

		If folder = "*" And SysFolder <> "" Then
			Return ""
		End If

		If folder = "" Or folder = "*" Then
			folder = SystemName
		End If
		' Slashes are removed rather than kept as subfolders, so "sales/app" becomes "salesapp\"
		' under the base path.
		SysFolder = GetFolderPath(__ManagerSettings.BasePath) & folder.Replace("/", "") & "\"

		Dim message As String = ""
		' A "delete" flag of "True" always produces a message, even after a successful deletion,
		' so Load stops the run in every case.
		If lcmFile.GetParam("delete") = Boolean.TrueString Then
			If Directory.Exists(SysFolder) Then
				Dim formDlg As New frmDialog

				formDlg.ConnUrl = url
				formDlg.LcmFile = lcmFile
				formDlg.ReadmeText = z_GetMessageText(lcmFile, "msg-update")
				formDlg.MSG.Text = "このシステムには削除指示があります。システムを削除します。"
				If formDlg.ShowDialog(Me) = DialogResult.OK Then
					If M_DeleteSystem(SysFolder, SystemName) = "" Then
						message = "システム削除"
					Else
						message = "システム削除エラー"
					End If
				Else
					message = "システム削除取消"
				End If
			Else
				MessageBox.Show("このシステムは削除されています。登録や実行はできません。", _
				 M_ProgramName)
				message = "システム削除済み"

			End If
		End If

		' A System/NewLcm entry is offered before any delete message is returned, so a retired
		' system can still point the user to its successor.
		If lcmFile.GetItem("System", "NewLcm") IsNot Nothing Then
			z_InstallNewLcm(lcmFile)
		End If

		If message <> "" Then
			Return message
		End If

		' A missing folder needs confirmation before it is created. Cancel returns a message,
		' which stops the run.
		If Not Directory.Exists(SysFolder) Then
			Dim formDlg As New frmDialog

			formDlg.ConnUrl = url
			formDlg.LcmFile = lcmFile
			formDlg.ReadmeText = z_GetMessageText(lcmFile, "msg-install")
			formDlg.MSG.Text = "フォルダーを作成し新規システムを登録します。よろしいですか？"
			If formDlg.ShowDialog(Me) = DialogResult.Cancel Then
				Return "システム登録の取消"
			End If
			Directory.CreateDirectory(SysFolder)
			IsNewSystem = True
		Else
			Dim sysLcmFile As New ParamFile(SysFolder & M_ClientLcm)
			Dim sysCaption As String = sysLcmFile.GetParam("caption")
			' An existing folder is taken as this system's folder only when it holds a client file
			' whose caption equals SystemName. Otherwise the overwrite dialog is shown, with
			' folder initialisation ticked by default.
			If Not sysLcmFile.FileExist OrElse sysCaption <> SystemName Then
				Dim formDlg As New frmDialog
				formDlg.chkFolderInit.Visible = True
				formDlg.chkFolderInit.Checked = True
				formDlg.ConnUrl = url
				formDlg.LcmFile = lcmFile
				formDlg.ReadmeText = z_GetMessageText(lcmFile, "msg-install")
				If Not sysLcmFile.FileExist Then
					formDlg.MSG.Text = "フォルダーはすでに存在します。" & vbLf & "新規システムを上書き登録してもよろしいですか？"
				Else
					formDlg.MSG.Text = "フォルダーには、システム名" & _
					 "「" & sysCaption & "｣ が登録されています。" & vbLf & "システムを上書き登録してもよろしいですか？"
				End If
				If formDlg.ShowDialog(Me) = DialogResult.Cancel Then
					Return "システム登録の取消"
				End If
				' Initialising clears the old system through M_DeleteSystem and recreates the
				' folder if that removed it. Without initialising, files are kept, and
				' M_DeleteSystem is called with an empty folder only when the old caption's
				' desktop entry has "work" equal to this folder.
				If formDlg.chkFolderInit.Checked Then
					M_DeleteSystem(SysFolder, sysCaption)
					If Not Directory.Exists(SysFolder) Then
						Directory.CreateDirectory(SysFolder)
					End If
				Else
					If sysLcmFile.FileExist Then
						Dim desktopItem As ParamItem = M_GetDesktopInfo(sysCaption)
						If desktopItem IsNot Nothing AndAlso desktopItem.GetParam("work") = SysFolder Then
							M_DeleteSystem("", sysCaption)
						End If
					End If
				End If
				IsNewSystem = True
			End If
		End If

		Return ""
	End Function

	'新しい Lcmファイル(system.NewLcm/url)でシステムを登録する
	Private Function z_InstallNewLcm(ByVal lcmfile As ParamFile) As String
		' Every path returns "", so the caller gets no outcome. Failures are either silent or
		' shown in a message box.
		Dim newLcmItem As ParamItem = lcmfile.GetItem("System", "NewLcm")
		If newLcmItem Is Nothing Then
			Return ""
		End If
		Dim newLcmUrl As String = newLcmItem.GetParam("url")
		Dim message As String
		Dim tempFile As String = Path.GetTempFileName
		message = z_RequestFile(newLcmUrl, tempFile)
		If message <> "" Then
			Return ""
		End If
		Dim newLcmFile As New ParamFile(tempFile)

		Dim newCaption As String = newLcmFile.GetParam("caption")
		Dim newFolder As String = newLcmFile.GetParam("folder")
		If newFolder = "" Or newFolder = "*" Then
			newFolder = newCaption
		End If
		newFolder = GetFolderPath(__ManagerSettings.BasePath) & newFolder.Replace("/", "") & "\"
		' The new system is offered only when its target folder does not already hold a client
		' file.
		If Directory.Exists(newFolder) Then
			If File.Exists(newFolder & M_ClientLcm) Then
				Return ""
			End If
		End If

		If MessageBox.Show("新システムが準備されています。登録しますか？", _
		 M_ProgramName, MessageBoxButtons.YesNo) = DialogResult.No Then

			Return ""
		End If

		' The nested downloader installs the new system into newFolder. Its AbortMsg, set by its
		' own run or by its Closing handler, decides which result message is shown.
		Dim dl As New frmDownLoader(__ManagerSettings)
		dl.SysFolder = newFolder
		dl.ConnUrl = newLcmUrl
		dl.SysNC = SysNC
		dl.ShowDialog(Me)
		If dl.AbortMsg = "" Then
			MessageBox.Show("新システムの登録を完了しました。", M_ProgramName)
		Else
			MessageBox.Show("新システムの登録に失敗しました。", M_ProgramName)
		End If

		Return ""
	End Function

	Private Function z_GetMessageText(ByVal lcmFile As ParamFile, ByVal msgid As String) As String
		Dim ret As String = ""
		' msgid names a list parameter, such as msg-install or msg-update, that holds a text file
		' name under UrlBase. An empty parameter returns "" and skips the download.
		Dim msgFile As String = lcmFile.GetParam(msgid)
		If msgFile <> "" Then
			Dim newLine As String = vbCrLf
			Dim tempFile As String = Path.GetTempFileName
			Dim result As String = z_RequestFile(UrlBase & msgFile, tempFile)
			If result = "" Then
				' The text is read as code page 932, the Japanese Shift_JIS encoding, and lines
				' are joined with CrLf.
				Dim streamFile As Io.StreamReader = New Io.StreamReader(tempFile, Encoding.GetEncoding(932))
				Dim value As String = streamFile.ReadLine
				Do Until value Is Nothing
					If ret Is Nothing Then
						ret = value
					Else
						ret &= newLine & value
					End If
					value = streamFile.ReadLine
				Loop
				streamFile.Close()
				File.Delete(tempFile)
			Else
				' A failed fetch still returns non-empty text. In z_CheckFiles that is enough to
				' show the update confirmation.
				ret = "メッセージを表示できません。" & newLine & newLine & result
			End If
		End If
		Return ret

	End Function

	'ダウンロードリストファイルをチェックして、ダウンロードの必要なものにしるしをつけて、トータルカウントする
	'アップデートをキャンセルする場合にAbortMsgより条件を返す
	Private Function z_CheckFiles() As String
		Dim retMessage As String = ""

		'Filesセクションの処理
		Dim secUrlFiles As ParamSection
		Dim urlFileItem As ParamItem
		Dim fileStatus, confirmMsg As String
		' Only RequestCount and DownloadCount restart at zero here, and DeleteCount keeps any
		' earlier value.
		RequestCount = 0
		DownloadCount = 0
		secUrlFiles = UrlLcmFile.GetSection("Files")
		If secUrlFiles IsNot Nothing Then
			pbrChecker.Maximum = secUrlFiles.Items.Count
			For Each urlFileItem In secUrlFiles.Items
				If pbrChecker.Value < pbrChecker.Maximum Then
					pbrChecker.Value += 1
				End If

				' In client-manager mode, when the CheckSaveDEF setting is on, LClientManager.DEF
				' is not checked at all. Its status is then read as it came from the list.
				If IsClientManager = True Then
					If Not (M_GetSetting("CheckSaveDEF", False) And _
					urlFileItem.Name = "LClientManager.DEF") Then
						retMessage = z_CheckFile(urlFileItem)

					End If
				Else
					retMessage = z_CheckFile(urlFileItem)
				End If
				' The first file error stops the scan, and any counts gathered so far are not
				' used, because the message is returned.
				If retMessage <> "" Then
					Exit For
				End If
				fileStatus = urlFileItem.GetParam("status")
				Select Case fileStatus
					Case "download" : RequestCount += 1
					Case "delete" : DeleteCount += 1
				End Select
			Next
		End If

		If retMessage <> "" Then
			Return retMessage
		End If

		' Existing systems with pending changes are asked for confirmation, but only when an
		' update message exists or in client-manager mode. New systems are never asked.
		If Not IsNewSystem And (RequestCount > 0 Or DeleteCount > 0) Then
			confirmMsg = z_GetMessageText(UrlLcmFile, "msg-update")
			If confirmMsg <> "" Or IsClientManager Then
				Dim fdialog As New frmDialog
				fdialog.ConnUrl = ConnUrl
				fdialog.LcmFile = UrlLcmFile
				fdialog.ReadmeText = confirmMsg
				If IsClientManager Then
					fdialog.MSG.Text = "クライアントマネージャのアップデートがあります。実行しますか？"
				Else
					fdialog.MSG.Text = "システムのアップデートがあります。実行しますか？"
				End If

				If fdialog.ShowDialog(Me) = DialogResult.Cancel Then
					retMessage = "アップデート取消"
				End If
			End If
		End If

		Return retMessage
	End Function

	'UrlLcmのfileIdをリクエストして、データのチェックをおこなう
	'Returns: AbortMsg
	Private Function z_CheckFile(ByVal fileItem As ParamItem) As String
		Dim AbortMsg As String = ""
		Dim destFile, fileid As String
		Dim status As String = ""
		Dim request As Boolean = False

		fileid = fileItem.Name
		' The server path comes from the item name, or from its "ext" name when z_RequestLcmFile
		' assigned one. The local path always comes from the item name.
		Dim Url As String = UrlBase & fileid.Replace("\", "/")
		If fileItem.GetParam("ext") <> "" Then
			Url = UrlBase & fileItem.GetParam("ext").Replace("\", "/")
		End If
		destFile = SysFolder & fileid.Replace("/", "\")
		If ExtentSub <> "" Then
			' Removes every occurrence of "_" & ExtentSub from the local path, then collapses any
			' doubled backslash left behind.
			destFile = destFile.Replace("_" & ExtentSub, "")
			destFile = destFile.Replace("\\", "\")
		End If
		' A name that resolves outside SysFolder, for example through "..", marks the item invalid
		' and stops the scan.
		If Not z_IsInFolder(SysFolder, destFile) Then
			fileItem.SetParam("status", "*invalid*")
			MessageBox.Show(fileid & vbLf & vbLf & "ファイル名が不正です。", M_ProgramName)
			Return "リモートファイルエラー"
		End If

		' Items flagged "delete" skip the server request. They are marked "delete" only if the
		' local file exists, and otherwise keep their old status.
		If fileItem.IsTrue("delete") Then
			If File.Exists(destFile) Then
				fileItem.SetParam("status", "delete")
			End If
			Return ""
		End If

		Dim retMessage As String = z_RequestFileInfo(Url, fileItem)
		If retMessage <> "" Then
			' The "404" search relies on the status code appearing in the exception text returned
			' by z_RequestFileInfo.
			If retMessage.IndexOf("404") > 0 Then
				status = "*no-file*"
				retMessage = "リモートサーバーにファイルが存在しません。" & vbLf & _
					"または、リモートサーバーのMIMEタイプの設定を確認してください。" & vbLf & _
					"(マニュアル「ウェブサーバーの設定」を参照)"
			Else
				status = "*invalid*"
			End If
			MessageBox.Show(Url & vbLf & vbLf & retMessage, M_ProgramName)
			AbortMsg = "リモートファイルエラー"
		ElseIf Not File.Exists(destFile) Then
			request = True
		Else
			Dim finfo As New FileInfo(destFile)
			Dim fileDate, destDate, destBaseDate As Date
			Dim destSize As Integer
			' "not-ow" items are never downloaded once a local copy exists. The local date and
			' size are written into the item instead, and its status becomes "".
			If fileItem.IsTrue("not-ow") Then
				fileItem.SetParam("date", finfo.LastWriteTime.ToString)
				fileItem.SetParam("size", finfo.Length)
			Else
				Dim szFileDate As String = fileItem.GetParam("date")
				If szFileDate <> "" Then
					fileDate = Date.Parse(szFileDate)
					destSize = CInt(finfo.Length)
					destDate = finfo.LastWriteTime
					' A local time exactly one second later than the server time also counts as a
					' match. For example, a local 10:00:01 matches a server 10:00:00. Equal dates
					' then still need an equal, non-empty size.
					destBaseDate = destDate - New TimeSpan(0, 0, 0, 1)
					If destDate = fileDate Or destBaseDate = fileDate Then
						Dim szFileSize As String = fileItem.GetParam("size")
						If szFileSize = "" OrElse destSize <> Integer.Parse(szFileSize) Then
							request = True
						End If
					Else
						request = True
					End If

				Else
					request = True
				End If
			End If
		End If

		If request Then
			status = "download"
		End If
		fileItem.SetParam("status", status)
		Return AbortMsg

	End Function

	'リモートファイルの情報を取得する
	Private Function z_RequestFileInfo(ByVal urlFile As String, ByVal fileItem As ParamItem) As String
		Dim retMessage As String = ""
		Dim wReq As WebRequest = Nothing
		Dim wRes As WebResponse = Nothing
		Try

			' A HEAD request fills the item's date and size from Last-Modified and Content-Length.
			' A missing header stores "", which makes z_CheckFile request the file.
			wReq = z_GetWebRequest(urlFile, "HEAD")
			wRes = wReq.GetResponse()
			Dim urlFileDate As String = wRes.Headers("Last-Modified")
			If urlFileDate IsNot Nothing Then
				' The header date is re-written in the local date format, the same form that
				' Date.Parse reads back in z_CheckFile and z_DownloadFile.
				fileItem.SetParam("date", Date.Parse(urlFileDate).ToString)
			Else
				fileItem.SetParam("date", "")
			End If
			Dim urlFileSize As String = wRes.Headers("Content-Length")
			If urlFileSize IsNot Nothing Then
				fileItem.SetParam("size", urlFileSize)
			Else
				fileItem.SetParam("size", "")
			End If

		Catch ex As Exception
			retMessage = ex.Message
		Finally
			If wRes IsNot Nothing Then
				wRes.Close()
			End If
		End Try
		Return retMessage
	End Function

	Private Function z_DownloadFiles(ByVal destPath As String) As String
		Dim retMessage As String = ""
		DownloadCount = 0

		' Progress counts only the RequestCount files being fetched, for example "3/7" in the
		' status bar.
		pbrChecker.Maximum = RequestCount
		pbrChecker.Value = 0

		' The staging folder is always emptied first, so leftovers from an earlier run cannot be
		' installed.
		If Directory.Exists(destPath) Then
			Directory.Delete(destPath, True)
		End If
		Directory.CreateDirectory(destPath)
		Dim secUrlFiles As ParamSection
		secUrlFiles = UrlLcmFile.GetSection("Files")
		If secUrlFiles Is Nothing Then
			Return ""
		End If
		For Each fileItem As ParamItem In secUrlFiles.Items
			Dim status As String = fileItem.GetParam("status")
			If status = "download" Then
				Dim destFile As String
				Dim fileId As String = fileItem.Name
				Dim urlFile As String = UrlBase & fileId.Replace("\", "/")
				If fileItem.GetParam("ext") <> "" Then
					urlFile = UrlBase & fileItem.GetParam("ext").Replace("\", "/")
				End If
				destFile = destPath & fileId.Replace("/", "\")
				If ExtentSub <> "" Then
					destFile = destFile.Replace("_" & ExtentSub, "")
					destFile = destFile.Replace("\\", "\")
				End If
				' Staged paths are checked against destPath for the same reason SysFolder paths
				' are checked in z_CheckFile.
				If Not z_IsInFolder(destPath, destFile) Then
					retMessage = "ファイル名が不正です。" & vbLf & fileId
					Exit For
				End If
				Dim strCount As String = (pbrChecker.Value + 1) & "/" & pbrChecker.Maximum
				sbrChecker.Text = urlFile & " (" & strCount & ")"
				Application.DoEvents()
				Do
					retMessage = z_DownloadFile(urlFile, destFile, fileItem)
					If retMessage = "" Then
						' A successful download clears the item's status, so it is not fetched
						' again if the list is reused.
						fileItem.SetParam("status", "")
						DownloadCount += 1
						Exit Do
					Else
						If MessageBox.Show(urlFile & vbLf & vbLf & retMessage, M_ProgramName, _
						 MessageBoxButtons.RetryCancel) = DialogResult.Cancel Then
							' Cancel jumps past the loop with the failure message still set, which
							' Load turns into a download error.
							GoTo __ENDERR
						End If
					End If
				Loop While retMessage <> ""

				If pbrChecker.Value < pbrChecker.Maximum Then
					pbrChecker.Value += 1
				End If
				sbrChecker.Text = ""
				Application.DoEvents()
			End If
		Next
__ENDERR:
		Return retMessage
	End Function

	'ダウンロードファイルをダウンロードする
	'Returns: message
	Private Function z_DownloadFile(ByVal urlFile As String, ByVal destFile As String, ByVal fileItem As ParamItem) As String

		Dim retMessage As String = ""
		Cursor.Current = Cursors.WaitCursor
		Dim chkFileSize As String = ""
		' Size checking applies only when an item with a non-empty size is given. The list
		' download passes Nothing and gets a single attempt.
		If Not (fileItem Is Nothing) Then
			chkFileSize = fileItem.GetParam("size")
		End If
		Dim cnt As Integer = 0
		Do
			retMessage = z_RequestFile(urlFile, destFile)
			If retMessage <> "" Or chkFileSize = "" Then
				Exit Do
			End If
			If File.Exists(destFile) Then
				Dim fInfo As New FileInfo(destFile)
				If fInfo.Length = Integer.Parse(chkFileSize) Then
					Exit Do
				End If
			End If
			' A size mismatch triggers a new download. The check runs before cnt is increased, so
			' there are five downloads in all, at cnt 0 through 4, before the mismatch error is
			' returned.
			If cnt > 3 Then
				retMessage = "ファイルサイズ不一致"
				Exit Do
			End If
			cnt += 1
		Loop
		If retMessage = "" And Not fileItem Is Nothing Then
			Dim szStampDate As String = fileItem.GetParam("date", "")
			If szStampDate <> "" Then
				' Setting the write time to the server date lets the date comparison in
				' z_CheckFile match on the next run.
				File.SetLastWriteTime(destFile, Date.Parse(szStampDate))
			End If
		End If
		Cursor.Current = Cursors.Default
		Return retMessage
	End Function

	'ダウンロードしたファイルのインストールを行う
	Private Function z_InstallFiles() As String
		Dim destDir, fileid, updaterFile, delFile As String
		Dim message As String = ""

		destDir = SysFolder & "_ldownload\"
		Dim buckupDir As String = SysFolder & "_lbuckup\"
		' In client-manager mode only LClientUpdater.exe is copied out of staging. The other
		' staged files stay in _ldownload.
		If IsClientManager Then
			updaterFile = "LClientUpdater.exe"
			If File.Exists(destDir & updaterFile) Then
				File.Copy(destDir & updaterFile, SysFolder & updaterFile, True)
				File.Delete(destDir & updaterFile)
			End If
		Else
			Do
				' Files overwritten by the move are first copied to _lbuckup. After a full
				' success, both the staging and backup folders are removed, and errors from that
				' cleanup are ignored.
				message = z_MoveDirectoryFiles(destDir, SysFolder, buckupDir)
				If message = "" Then
					Try
						If Directory.Exists(destDir) Then
							Directory.Delete(destDir, True)
						End If
						If Directory.Exists(buckupDir) Then
							Directory.Delete(buckupDir, True)
						End If
					Catch ex As Exception
					End Try
					Exit Do
				Else
					' OK retries the whole move, while Cancel leaves this message set, which Load
					' turns into an install error.
					message = "ファイルのインストール中にエラーがありました。" & vbLf & vbLf & _
					 "実行中のプログラムがあれば終了して下さい。"
				End If
			Loop While MessageBox.Show(message, M_ProgramName, MessageBoxButtons.OKCancel) = DialogResult.OK
		End If

		'ファイル削除
		Dim secFiles As ParamSection
		Dim paramItem As ParamItem
		' Deletions run after the move step whatever its result, using the same path mapping and
		' folder check as the scan.
		If DeleteCount > 0 Then
			secFiles = UrlLcmFile.GetSection("Files")
			If secFiles IsNot Nothing Then
				For Each paramItem In secFiles.Items
					Dim status As String = paramItem.GetParam("status")
					If status = "delete" Then
						fileid = paramItem.Name
						delFile = SysFolder & fileid.Replace("/", "\")
						If ExtentSub <> "" Then
							delFile = delFile.Replace("_" & ExtentSub, "")
							delFile = delFile.Replace("\\", "\")
						End If
						If z_IsInFolder(SysFolder, delFile) AndAlso File.Exists(delFile) Then
							File.Delete(delFile)
						End If
					End If
				Next
			End If
		End If

		Return message
	End Function

	'ファイルパスがフォルダー内にあるかを確認する
	Private Function z_IsInFolder(ByVal baseDir As String, ByVal filePath As String) As Boolean
		Try
			Dim fullBase As String
			' An empty base is taken as the current directory. The base gets a trailing separator
			' so that "C:\Sys" does not also accept "C:\System\a.dll".
			If baseDir = "" Then
				fullBase = Path.GetFullPath(".")
			Else
				fullBase = Path.GetFullPath(baseDir)
			End If
			If Not fullBase.EndsWith(Path.DirectorySeparatorChar) Then
				fullBase &= Path.DirectorySeparatorChar
			End If
			' Both paths are made absolute, so ".." segments are resolved before the
			' case-insensitive prefix comparison. Any path error counts as outside the folder.
			Return Path.GetFullPath(filePath).StartsWith(fullBase, StringComparison.OrdinalIgnoreCase)
		Catch ex As Exception
			Return False
		End Try
	End Function

	'ディレクトリのファイルを移動する
	'Returns: message
	Private Function z_MoveDirectoryFiles(ByVal srcDir As String, ByVal destDir As String, ByVal backDir As String) As String
		If Not Directory.Exists(srcDir) Then
			Return ""
		End If
		Dim message As String = ""
		' Trailing backslashes are added because every target path below is built by plain
		' concatenation.
		If srcDir(srcDir.Length - 1) <> "\" Then
			srcDir &= "\"
		End If
		If destDir(destDir.Length - 1) <> "\" Then
			destDir &= "\"
		End If
		If Not Directory.Exists(destDir) Then
			Directory.CreateDirectory(destDir)
		End If
		If Not backDir Is Nothing Then
			If backDir(backDir.Length - 1) <> "\" Then
				backDir &= "\"
			End If
			If Not Directory.Exists(backDir) Then
				Directory.CreateDirectory(backDir)
			End If
		End If

		Dim srcFiles() As String = Directory.GetFiles(srcDir)
		For Each srcFile As String In srcFiles
			Dim fInfo As New FileInfo(srcFile)
			Dim fileName As String = fInfo.Name
			Try
				If Not backDir Is Nothing AndAlso File.Exists(destDir & fileName) Then
					File.Copy(destDir & fileName, backDir & fileName, True)
				End If
				' Copy then delete lets an existing destination be overwritten. A locked file
				' records its error and the loop goes on, so the last error message is the one
				' returned.
				File.Copy(srcFile, destDir & fileName, True)
				File.Delete(srcFile)
			Catch ex As Exception
				message = ex.Message & vbLf & "file=" & fileName
			End Try
		Next

		Dim src_dirs() As String = Directory.GetDirectories(srcDir)
		For Each src_dir As String In src_dirs
			Dim d_info As New DirectoryInfo(src_dir)
			Dim dirName As String = d_info.Name
			Dim subMessage As String
			If backDir Is Nothing Then
				subMessage = z_MoveDirectoryFiles(src_dir, destDir & dirName, Nothing)
			Else
				subMessage = z_MoveDirectoryFiles(src_dir, destDir & dirName, backDir & dirName)
			End If
			' A source subfolder is removed only when its whole subtree moved without error. This
			' is why z_InstallFiles can retry the rest.
			If subMessage = "" Then
				Directory.Delete(src_dir)
			Else
				message = subMessage
			End If
		Next

		Return message
	End Function

	'リモートのファイルをリクエストしてローカルファイルに保存する
	'Returns: システムエラーメッセージ
	Private Function z_RequestFile(ByVal urlFile As String, ByVal destFile As String) As String
		Dim retMessage As String = ""
		Try
			' The parent folder of the target is created first, because neither download path
			' creates it.
			Dim dirPos As Integer = destFile.LastIndexOf("\")
			If dirPos > 0 Then
				Dim pathFile As String = destFile.Substring(0, dirPos)
				If Not Directory.Exists(pathFile) Then
					Directory.CreateDirectory(pathFile)
				End If
			End If

			' WebClient is used only with no proxy and a RequestSize of 0. It applies the
			' credentials and cache headers but not the timeout setting.
			If __Proxy Is Nothing And __ManagerSettings.RequestSize = 0 Then
				Dim wcl As WebClient = z_GetWebClient()
				wcl.DownloadFile(urlFile, destFile)
			Else
				Dim wReq As WebRequest = z_GetWebRequest(urlFile, "GET")
				Dim wRes As WebResponse = wReq.GetResponse()
				Dim strm As Stream = wRes.GetResponseStream()
				Dim strmFile As New FileStream(destFile, FileMode.Create)
				Try
					' readBuff(4096) has 4097 elements, and a chunk size outside 256 to 4097 falls
					' back to 1024. For example, RequestSize 8192 gives 1024, while 2048 is kept.
					Dim readBuff(4096) As Byte
					Dim buffSize As Integer = __ManagerSettings.RequestSize
					If buffSize > readBuff.Length OrElse buffSize < 256 Then
						buffSize = 1024
					End If
					Dim recvCount As Integer = strm.Read(readBuff, 0, buffSize)
					Do While recvCount > 0
						strmFile.Write(readBuff, 0, recvCount)
						recvCount = strm.Read(readBuff, 0, buffSize)
					Loop
				Finally
					strm.Close()
					strmFile.Close()
					wRes.Close()
				End Try
			End If

		Catch ex As Exception
			' The exception text is returned as the result, and callers search it for codes such
			' as 401 or 404.
			retMessage = ex.Message
		End Try
		Return retMessage
	End Function

	'WebRequestオブジェクトを獲得する
	Private Function z_GetWebRequest(ByVal urlFile As String, ByVal method As String) As WebRequest
		Dim wReq As WebRequest = WebRequest.Create(urlFile)
		wReq.Method = method
		' Timeout is configured in seconds, and WebRequest expects milliseconds.
		wReq.Timeout = __ManagerSettings.Timeout * 1000

		If __Proxy IsNot Nothing Then
			wReq.Proxy = __Proxy
		End If

		' Without stored credentials the Windows logon credentials are sent. With them,
		' PreAuthenticate sends them from the first request onward.
		If SysNC Is Nothing Then
			wReq.Credentials = CredentialCache.DefaultCredentials
		Else
			wReq.PreAuthenticate = True
			wReq.Credentials = SysNC
		End If
		'キャッシュ制御
		wReq.Headers.Set("pragma", "no-cache")
		wReq.Headers.Set("cache-control", "no-cache")
		Return wReq
	End Function

	Private Function z_GetWebClient() As WebClient
		Dim wcl As New WebClient()
		If SysNC Is Nothing Then
			wcl.Credentials = CredentialCache.DefaultCredentials
		Else
			wcl.Credentials = SysNC
		End If
		'キャッシュ制御
		wcl.Headers.Set("pragma", "no-cache")
		wcl.Headers.Set("cache-control", "no-cache")
		Return wcl
	End Function

#Region "デプロイメント(クライアント)ログの集約"

	Private Sub z_SendLogData()	'ログ送信ルーチン
		' Logging runs only when the list's "logging" parameter is exactly "True".
		If UrlLcmFile.GetParam("logging") <> Boolean.TrueString Then
			Exit Sub
		End If
		lblProg.Text = "ロギング中..."
		Application.DoEvents()

		Const boundaries As String = "---------------------------0123456789012"
		Dim newLine As String = vbCrLf
		Dim bytBound() As Byte

		' The multipart body has a "login" text field, which is the login item's parameter string,
		' followed by a file part named host.info holding the info file built by
		' z_CreateInfoSystem.
		Dim strHdr As String = "--" & boundaries & newLine
		strHdr &= "Content-Disposition: form-data; name=""login""" & newLine & newLine
		Dim bytHdr() As Byte = Encoding.UTF8.GetBytes(strHdr)

		Dim loginItem As ParamItem = z_GetLoginItem()
		Dim bytLogin() As Byte = Encoding.UTF8.GetBytes(loginItem.Params)

		strHdr = newLine & "--" & boundaries & newLine
		Dim hostName As String = loginItem.GetParam("host")
		strHdr &= "Content-Disposition: form-data; name=""folder""; filename=""" & hostName & ".info""" & newLine
		strHdr &= "Content-Type: application/octet-stream" & newLine & newLine
		Dim bytHdr2() As Byte = Encoding.UTF8.GetBytes(strHdr)

		Dim infoPath As String = Path.GetTempFileName()
		z_CreateInfoSystem(infoPath)

		Dim infoStrm As New FileStream(infoPath, FileMode.Open, FileAccess.Read)

		' The closing delimiter is the boundary framed by "--" on both sides. Parts use "--" plus
		' the boundary, while the Content-Type header names the bare boundary.
		bytBound = Encoding.UTF8.GetBytes(newLine & "--" & boundaries & "--" & newLine)
		Dim wReq As WebRequest = z_GetWebRequest(UrlBase & "Deployment_log.aspx", "POST")

		wReq.ContentType = "multipart/form-data; boundary=" & boundaries
		' ContentLength must equal the bytes written below exactly: two headers, the login text,
		' the info file and the closing delimiter.
		wReq.ContentLength = bytHdr.Length + bytLogin.Length + bytHdr2.Length + infoStrm.Length + bytBound.Length
		Try
			Dim postStrm As Stream
			postStrm = wReq.GetRequestStream()

			postStrm.Write(bytHdr, 0, bytHdr.Length)
			postStrm.Write(bytLogin, 0, bytLogin.Length)
			postStrm.Write(bytHdr2, 0, bytHdr2.Length)

			Dim buff(4096) As Byte
			Dim recvCount As Integer = infoStrm.Read(buff, 0, buff.Length)
			Do While recvCount > 0
				postStrm.Write(buff, 0, recvCount)
				recvCount = infoStrm.Read(buff, 0, buff.Length)
			Loop

			postStrm.Write(bytBound, 0, bytBound.Length)
			postStrm.Close()

			Dim wRes As WebResponse = wReq.GetResponse()
			Dim strm As Stream = wRes.GetResponseStream()
			Dim buff2(4096) As Byte
			' Only the first read of up to 4097 bytes is decoded, and the server must answer
			' exactly "ok".
			Dim recieveByte As Integer = strm.Read(buff2, 0, buff2.Length)
			strm.Close()
			wRes.Close()
			Dim recieveResult As String = Encoding.UTF8.GetString(buff2, 0, recieveByte)
			If recieveResult <> "ok" Then
				MessageBox.Show("ログ送信ができません。サーバーのログディレクトリの確認をして下さい。" & vbLf _
				 & vbLf & recieveResult, M_ProgramName)
			End If
		Catch ex As Exception
			MessageBox.Show("ログ送信エラー" & vbLf & vbLf & ex.Message, M_ProgramName)
		Finally
			' The temporary info file is closed and deleted whether the post succeeded or not.
			infoStrm.Close()
			File.Delete(infoPath)
		End Try
	End Sub

	Private Sub z_CreateInfoSystem(ByVal infoPath As String)

		Const crCorePath As String = "CrCore.dll"
		Dim paramItem, fItem As ParamItem
		Dim paramFolder As ParamSection

		'Lcmファイル
		Dim paramSystem As New ParamSection("System")
		' Builds the System section from the list's System item plus the connect URL, local folder
		' and manager caption and version.
		paramSystem.AddItem(UrlLcmFile.GetItem("System", "System"))
		paramSystem.AddItem(New ParamItem("connect", "url=" & ConnUrl))
		paramSystem.AddItem(New ParamItem("folder", "path=" & SysFolder))
		paramSystem.AddItem(New ParamItem("manager", "caption=" & M_ProgramName & "|ver=" & M_ClientVersion))

		fItem = New ParamItem("environment", "os=" & Environment.OSVersion.ToString)
		Try
			Dim instRoot As String
			Dim ver As String = ""

			Dim regSub As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\.NETFramework")
			instRoot = CType(regSub.GetValue("InstallRoot"), String)
			Dim dir As String
			' Each InstallRoot subfolder that holds mscorlib.dll adds its file version, joined
			' with "/", for example "verA/verB". Any registry or file error leaves the environment
			' item with only the parts set so far.
			For Each dir In Directory.GetDirectories(instRoot)
				Dim libPath As String = dir & "\" & "mscorlib.dll"
				If File.Exists(libPath) Then
					Dim fvi As FileVersionInfo = FileVersionInfo.GetVersionInfo(libPath)
					If ver.Length > 0 Then
						ver &= "/"
					End If
					ver &= "ver" & fvi.FileVersion
				End If
			Next
			fItem.SetParam("framework", ver)

			Dim productName As String = ""
			Dim corePath As String = Environment.SystemDirectory & "\" & crCorePath
			If File.Exists(corePath) Then
				Dim fvi As FileVersionInfo = FileVersionInfo.GetVersionInfo(corePath)
				productName = fvi.ProductName & " (" & fvi.FileVersion & ")"
			End If
			fItem.SetParam("corep", productName)

		Catch ex As Exception
		End Try
		paramSystem.AddItem(fItem)

		'Loginセクション作成
		paramItem = z_GetLoginItem()
		' The login item is rebuilt here, so it reflects AbortMsg and the counts at the time of
		' logging, plus a timestamp in "G" format.
		paramItem.SetParam("time", Date.Now.ToString("G"))
		paramSystem.AddItem(paramItem)

		'Filesセクション作成
		paramFolder = New ParamSection("Files")
		' The Files section lists everything on disk under SysFolder, not the download list.
		If Directory.Exists(SysFolder) Then
			z_CreateInfoFiles(paramFolder, "")
		End If

		Dim paramFile As New ParamFile
		paramFile.ParamsFile = infoPath
		paramFile.AddSection(paramSystem)
		paramFile.AddSection(paramFolder)

		paramFile.Save()

	End Sub

	Private Sub z_CreateInfoFiles(ByVal secFiles As ParamSection, ByVal subDirName As String)
		Dim fileIdName As String
		Dim paramItem As ParamItem
		Dim searchPath As String = SysFolder & subDirName
		' Ids are made relative by cutting off SysFolder's length. For SysFolder "C:\Sys\", the
		' file "C:\Sys\bin\a.dll" gets the id "bin\a.dll".
		Dim baseDirLength As Integer = SysFolder.Length

		Dim filePaths As String() = Directory.GetFiles(searchPath)
		Dim filePath, fileExt As String
		For Each filePath In filePaths
			Dim fInfo As New FileInfo(filePath)
			paramItem = New ParamItem("file", "id=" & filePath.Substring(baseDirLength))

			paramItem.SetParam("size", fInfo.Length)
			paramItem.SetParam("modify", fInfo.LastWriteTime)
			paramItem.SetParam("create", fInfo.CreationTime)
			fileExt = fInfo.Extension.ToLower
			' Only .dll and .exe files carry a "ver" entry, taken from their file version.
			If fileExt = ".dll" Or fileExt = ".exe" Then
				paramItem.SetParam("ver", FileVersionInfo.GetVersionInfo(filePath).FileVersion)
			End If
			secFiles.AddItem(paramItem)
		Next

		Dim dirPaths As String() = Directory.GetDirectories(searchPath)
		For Each dirPath As String In dirPaths
			Dim dirInfo As New DirectoryInfo(dirPath)
			paramItem = New ParamItem("directory", "id=" & dirPath.Substring(baseDirLength))
			paramItem.SetParam("modify", dirInfo.LastWriteTime)
			paramItem.SetParam("create", dirInfo.CreationTime)
			secFiles.AddItem(paramItem)

			' The relative directory name is passed down so that searchPath is rebuilt from
			' SysFolder. Each directory entry is listed before its contents.
			fileIdName = dirPath.Substring(baseDirLength)
			z_CreateInfoFiles(secFiles, fileIdName)
		Next

	End Sub

	Private Function z_GetLoginItem() As ParamItem
		Dim paramItem As New ParamItem("login", "")
		Dim hostName As String = System.Net.Dns.GetHostName
		' The host is resolved by name, and only the first address found is reported.
		Dim hostAddrs() As IPAddress = System.Net.Dns.Resolve(hostName).AddressList

		paramItem.SetParam("host", hostName)
		If hostAddrs.Length > 0 Then
			paramItem.SetParam("ip", hostAddrs(0).ToString)
		End If
		paramItem.SetParam("lcm", LcmName)
		paramItem.SetParam("ver", UrlLcmFile.GetParam("ver"))

		paramItem.SetParam("user", Environment.UserName)
		If SysNC IsNot Nothing Then
			paramItem.SetParam("ncuser", SysNC.UserName)
		End If

		' A new system reports "all". Otherwise the count appears only when files were actually
		' downloaded.
		If IsNewSystem Then
			paramItem.SetParam("download", "all")
		ElseIf DownloadCount > 0 Then
			paramItem.SetParam("download", DownloadCount)
		End If
		If AbortMsg <> "" Then
			paramItem.SetParam("status", AbortMsg)
		End If
		Return paramItem

	End Function

#End Region

End Class
End Namespace
