''' <summary>
''' Entry point of the client manager. Main loads ClientManagerSettings from LClientManager.DEF
''' beside the executable and stops unless the base folder is writable. It then shows the menu when
''' there is no argument, or starts a download and launch from the first command-line argument. That
''' argument is either an http URL, matched against the Client.lcm in each system folder, or a path
''' to such a file. The shared M_StartLcmFile holds the chosen list for the downloader, the offline
''' fallback and the credential lookup. The remaining routines manage desktop shortcuts and system
''' folders, wrap the registry store, and normalise the base folder path that every other path is
''' built from.
''' </summary>
Module modMain
  Public Const M_ProgramName As String = "LLL/.net クライアントマネージャ"
  Public Const M_ClientVersion As String = "2.01"
  Public Const M_ClientLcm As String = "Client.lcm"
  ''' <summary>
  ''' Key string given to CryptoRij to decrypt the Credential item of a Client.lcm.
  ''' </summary>
  Public Const M_CredentialKey As String = "CREDENTIAL_KEY"
  ''' <summary>
  ''' Set by z_StartLcmFile; it stays Nothing when a URL argument matches no system folder.
  ''' </summary>
  Public M_StartLcmFile As LClientManager.Item.ParamFile

  Public Sub Main()
    ' Loads settings before anything else, since the writability check needs BasePath.
    Dim _ClientSettings As New ClientManagerSettings(System.Windows.Forms.Application.StartupPath & "\LClientManager.DEF")

    ' End terminates the process at once, without showing any form.
    If CanWriteToBasePath(_ClientSettings.BasePath) = False Then
      End
    End If

    Dim argList As String() = System.Environment.GetCommandLineArgs()
    Dim argFile As String = String.Empty
    ' Element 0 is the executable path, so only the first real argument is used.
    If argList.Length > 1 Then
      argFile = argList(1)
    End If

    If argFile = String.Empty Then
      z_StartMenu(_ClientSettings)
    Else
      z_StartLcmFile(argFile, _ClientSettings)
    End If
  End Sub

  Private Sub z_StartMenu(ByVal _ClientSettings As ClientManagerSettings)
    ' The login dialog appears only when a password is stored; anything other than OK exits
    ' without showing the menu.
    If _ClientSettings.LoginPwd <> String.Empty Then
      Dim loginDlg As New Gui.frmLogin
      loginDlg.LoginPwd = _ClientSettings.LoginPwd
      If loginDlg.ShowDialog() <> DialogResult.OK Then
        Exit Sub
      End If
    End If

    Dim frmMenu As New Gui.frmMain(_ClientSettings)
    frmMenu.ShowDialog()
  End Sub

  Private Sub z_StartLcmFile(ByVal lcmPath As String, ByVal _ClientSettings As ClientManagerSettings)
    Dim connUrl As String = String.Empty
    Dim startFolder As String = String.Empty
    If lcmPath.IndexOf("http://") = 0 Then
      connUrl = lcmPath
      '既存システムからの起動の可能性あり
      Dim sysFolders() As String = System.IO.Directory.GetDirectories(GetFolderPath(_ClientSettings.BasePath))
      For Each sysDir As String In sysFolders
        Dim lcmFile As New Item.ParamFile(sysDir & "\" & M_ClientLcm)
        If lcmFile.FileExist Then
          Dim connectItem As Item.ParamItem = lcmFile.GetItem("System", "Connect")
          If Not connectItem Is Nothing AndAlso connUrl = connectItem.GetParam("url") Then
            'ログオンパラメータがダウンロード中のシステムと一致するシステムに行く
            M_StartLcmFile = lcmFile
            startFolder = sysDir & "\"
            Exit For
          End If
        End If
      Next
    Else
      ' A path not ending in ".lcm" is treated as a folder. Example: "Sales" becomes
      ' GetFolderPath(BasePath) & "Sales\Client.lcm", while "C:\Sys\Sales" becomes
      ' "C:\Sys\Sales\Client.lcm" because a colon after the first character marks it as absolute.
      If lcmPath.ToLower.IndexOf(".lcm") <> lcmPath.Length - 4 Then
        If lcmPath.IndexOf(":") > 0 Then
          lcmPath = lcmPath & "\" & M_ClientLcm
        Else
          lcmPath = GetFolderPath(_ClientSettings.BasePath) & lcmPath & "\" & M_ClientLcm
        End If
      End If
      M_StartLcmFile = New Item.ParamFile(lcmPath)
      If M_StartLcmFile.FileExist = False Then
        System.Windows.Forms.MessageBox.Show("指定パスにダウンロードリストが存在しません。" & vbLf & lcmPath, M_ProgramName, MessageBoxButtons.OK)
        Exit Sub
      End If
      Dim localUrlItem As Item.ParamItem = M_StartLcmFile.GetItem("System", "Connect")
      If Not localUrlItem Is Nothing Then
        connUrl = localUrlItem.GetParam("url")
      End If
      If connUrl = String.Empty Then
        System.Windows.Forms.MessageBox.Show("ダウンロードリストにURL情報がありません。" & vbLf & lcmPath, M_ProgramName, MessageBoxButtons.OK)
        Exit Sub
      End If
      ' Keeps the directory part with its trailing backslash, e.g. "C:\Sys\A\Client.lcm" gives
      ' "C:\Sys\A\".
      If lcmPath.IndexOf("\") > 0 Then
        startFolder = lcmPath.Substring(0, lcmPath.LastIndexOf("\") + 1)
      End If
    End If

    Dim formDL As New Gui.frmDownLoader(_ClientSettings)
    formDL.ConnUrl = connUrl
    formDL.SysFolder = startFolder
    If Not M_StartLcmFile Is Nothing Then
      ' Credentials are passed to the downloader only when a local list was found.
      formDL.SysNC = M_GetSysNC(M_StartLcmFile)
    End If
    formDL.ShowDialog()
    ' A non-empty AbortMsg ends the run without launching anything.
    If formDL.AbortMsg <> String.Empty Then
      Exit Sub
    End If

    Dim sysFolder As String = String.Empty
    Dim sysFile As String = String.Empty
    ' After a download, the start program comes from the downloaded list. In offline mode it comes
    ' from the local list, whose folder (or its caption, when folder is empty) names the system
    ' folder under the base folder. Slashes are turned into backslashes for Shell.
    If Not formDL.UrlLcmFile Is Nothing Then
      sysFolder = formDL.SysFolder
      sysFile = formDL.UrlLcmFile.GetParam("start").Replace("/", "\")
    Else
      If formDL.OfflineMode Then
        sysFolder = M_StartLcmFile.GetParam("folder")
        If sysFolder = String.Empty Then
          sysFolder = M_StartLcmFile.GetParam("caption")
        End If
        sysFolder = GetFolderPath(_ClientSettings.BasePath) & sysFolder & "\"
        sysFile = M_StartLcmFile.GetParam("start").Replace("/", "\")
      End If
    End If
    ' With no start entry, nothing is launched and the downloader form is left as it is.
    If sysFile <> String.Empty Then
      formDL.lblProg.Text = "プログラム起動中..."
      Application.DoEvents()

      Try
        ' Shell returns the process id; AppActivate is retried every 500 ms for up to 30 seconds
        ' until the new window can take focus. Failures of AppActivate only end the wait, while a
        ' failure of Shell shows the error message.
        Dim processID As Integer = Shell(sysFolder & sysFile, AppWinStyle.NormalFocus, False)
        Dim limitDate As Date = Date.Now.AddSeconds(30)
        Dim isLoop As Boolean = True
        While isLoop
          Try
            AppActivate(processID)
            isLoop = False
          Catch
            If Date.Now < limitDate Then
              System.Threading.Thread.Sleep(500)
            Else
              isLoop = False
            End If
          End Try
        End While
      Catch prgEx As Exception
        System.Windows.Forms.MessageBox.Show("開始プログラムが正常に起動できません。" & vbLf & vbLf & sysFolder & sysFile, M_ProgramName, MessageBoxButtons.OK)
      End Try
    End If

  End Sub

  ''' <summary>
  ''' Decrypts the Credential item's Params with M_CredentialKey and splits on "/". One part gives a
  ''' user with an empty password, two give user and password, three add the domain. Any other
  ''' count, or a decryption error, returns Nothing.
  ''' </summary>
  Public Function M_GetSysNC(ByVal lcmFile As Item.ParamFile) As System.Net.NetworkCredential
    Dim _SysNC As System.Net.NetworkCredential = Nothing
    Dim useridItem As Item.ParamItem = lcmFile.GetItem("System", "Credential")
    If Not useridItem Is Nothing Then
      If useridItem.Params <> String.Empty Then
        Try
          Dim crypto As New Util.CryptoRij(M_CredentialKey)
          Dim userids() As String = crypto.Decrypt(useridItem.Params).Split("/"c)
          If userids.Length = 1 Then
            _SysNC = New System.Net.NetworkCredential(userids(0), "")
          ElseIf userids.Length = 2 Then
            _SysNC = New System.Net.NetworkCredential(userids(0), userids(1))
          ElseIf userids.Length = 3 Then
            _SysNC = New System.Net.NetworkCredential(userids(0), userids(1), userids(2))
          End If
        Catch ex As Exception
        End Try
      End If
    End If
    Return _SysNC
  End Function


  ''' <summary>
  ''' Returns an empty string on success or when no shortcut is needed, and an error text otherwise.
  ''' An existing shortcut for the same working folder is recreated only for a new system (newSystem
  ''' not 0); one pointing elsewhere is overwritten only if the user answers Yes.
  ''' </summary>
  Function M_CreateDesktopIcon(ByVal folder As String, ByVal lcmFile As LClientManager.Item.ParamFile, ByVal newSystem As Integer) As String
    Dim caption As String = lcmFile.GetParam("caption")
    Dim iconPath As String = lcmFile.GetParam("desktop")
    If iconPath = String.Empty Then
      Return String.Empty
    End If
    iconPath = folder & iconPath
    If Not System.IO.File.Exists(iconPath) Then
      System.Windows.Forms.MessageBox.Show("desktopパラメータが不正です。" & vbLf & iconPath, M_ProgramName, MessageBoxButtons.OK)
      Return "desktopパラメータエラー"
    End If
    Dim exceptMessage As String = String.Empty
    Dim iconItem As Item.ParamItem = M_GetDesktopInfo(caption)
    If iconItem Is Nothing Then
      exceptMessage = z_CreateDesktopIcon(caption, folder, iconPath)
    Else
      Dim iconFolder As String = iconItem.GetParam("work")
      ' An exact string comparison, so folder must carry the same trailing backslash that the
      ' shortcut's working directory was saved with.
      If iconFolder = folder Then
        If newSystem <> 0 Then
          exceptMessage = z_CreateDesktopIcon(caption, folder, iconPath)
        End If
      ElseIf System.Windows.Forms.MessageBox.Show("デスクトップアイコンは別フォルダー用として存在します。上書き登録しますか？", M_ProgramName, MessageBoxButtons.YesNo) = DialogResult.Yes Then
        exceptMessage = z_CreateDesktopIcon(caption, folder, iconPath)
      End If
    End If
    Return exceptMessage
  End Function

  ''' <summary>
  ''' Deletes any existing shortcut of that name first, then creates one that targets the folder's
  ''' Client.lcm; folder is expected to end with a backslash because the file name is appended
  ''' directly.
  ''' </summary>
  Private Function z_CreateDesktopIcon(ByVal linkName As String, ByVal folder As String, ByVal iconPath As String) As String
    Dim deskFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
    Dim deskIcon As String = deskFolder & "\" & linkName & ".lnk"
    If System.IO.File.Exists(deskIcon) Then
      System.IO.File.Delete(deskIcon)
    End If
    Dim exceptMessage As String = String.Empty
    Try
      Dim shortcut As New Util.clsShortcut(deskIcon)
      With shortcut
        .Path = folder & M_ClientLcm
        .IconPath = iconPath
        .WorkingDirectory = folder
        .WindowStyle = ProcessWindowStyle.Normal
        .Save()
      End With
    Catch sysEx As Exception
      System.Windows.Forms.MessageBox.Show("デスクトップアイコンを作成できません。" & vbLf & sysEx.Message, M_ProgramName, MessageBoxButtons.OK)
      exceptMessage = "アイコン作成エラー"
    End Try
    Return exceptMessage
  End Function
  ''' <summary>
  ''' Returns Nothing when no shortcut exists. Otherwise it returns an item whose "work" holds the
  ''' shortcut's working directory, or whose "err" holds the message if the shortcut could not be
  ''' opened.
  ''' </summary>
  Public Function M_GetDesktopInfo(ByVal linkName As String) As Item.ParamItem
    Dim deskFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
    Dim deskIcon As String = deskFolder & "\" & linkName & ".lnk"
    If Not System.IO.File.Exists(deskIcon) Then
      Return Nothing
    End If

    Dim paramItem As New Item.ParamItem("link", "name=" & linkName)
    Try
      Dim shortcut As New Util.clsShortcut(deskIcon)
      shortcut.Open(deskIcon)
      paramItem.SetParam("work", shortcut.WorkingDirectory)
    Catch sysEx As Exception
      paramItem.SetParam("err", sysEx.Message)
    End Try
    Return paramItem
  End Function

  ''' <summary>
  ''' Deletes the system folder recursively and then its desktop shortcut. If the process's current
  ''' directory is that folder, it first moves to the parent, since Windows will not remove a
  ''' directory that is some process's current directory. Errors are shown and returned as text.
  ''' </summary>
  Function M_DeleteSystem(ByVal folder As String, ByVal linkname As String) As String
    Dim exceptMessage As String = String.Empty
    Try
      If folder <> String.Empty Then
        Dim currentDir As String = System.IO.Directory.GetCurrentDirectory
        If currentDir & "\" = folder Then
          Dim dirInfo As New System.IO.DirectoryInfo(currentDir)
          System.IO.Directory.SetCurrentDirectory(dirInfo.Parent.FullName)
        End If
        System.IO.Directory.Delete(folder, True)
      End If

      If linkname <> String.Empty Then
        Dim iconItem As LClientManager.Item.ParamItem = M_GetDesktopInfo(linkname)
        ' Removes the shortcut only when it belongs to the deleted folder, or when no folder was
        ' given.
        If Not iconItem Is Nothing AndAlso (folder = iconItem.GetParam("work") Or folder = String.Empty) Then
          Dim deskFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
          Dim deskIcon As String = deskFolder & "\" & linkname & ".lnk"
          If System.IO.File.Exists(deskIcon) Then
            System.IO.File.Delete(deskIcon)
          End If
        End If
      End If
    Catch sysEx As Exception
      System.Windows.Forms.MessageBox.Show("システムを削除できません。" & vbLf & sysEx.Message, M_ProgramName, MessageBoxButtons.OK)
      exceptMessage = "システム削除エラー"
    End Try
    Return exceptMessage
  End Function

  Function M_GetSetting(ByVal keyid As String, ByVal defaultValue As String) As String
    ' Same registry area as the helpers in ClientManagerSettings, so values written by either are
    ' visible to both.
    Return System.Convert.ToString(GetSetting("LLLdotNet", "LClientManager", keyid, defaultValue))
  End Function
  Function M_GetSetting(ByVal keyid As String, ByVal defaultValue As Boolean) As Boolean
    If M_GetSetting(keyid, defaultValue.ToString) = "True" Then
      Return True
    Else
      Return False
    End If
  End Function
  Sub M_SaveSetting(ByVal keyid As String, ByVal setValue As String)
    SaveSetting("LLLdotNet", "LClientManager", keyid, setValue)
  End Sub
  ''' <summary>
  ''' False is stored as an empty string; the reader returns True only for "True".
  ''' </summary>
  Sub M_SaveSetting(ByVal keyid As String, ByVal setValue As Boolean)
    If setValue Then
      M_SaveSetting(keyid, "True")
    Else
      M_SaveSetting(keyid, String.Empty)
    End If
  End Sub

  ''' <summary>
  ''' システムを保存するパスの書き込み権限の有無をチェックする
  ''' </summary>
  ''' <param name="_TargetPath">保存先ディレクトリ</param>
  ''' <returns>書き込み権限があればTrue。無ければFalse</returns>
  ''' <remarks>保存先フォルダへの書き込み権限がある事がわかっていないと
  ''' 正常起動できそうにないため、ここで書き込み権限チェックを行い
  ''' 書き込み権限が無い場合は起動させないようにする</remarks>
  Private Function CanWriteToBasePath(ByVal _TargetPath As String) As Boolean
    ' Creates the base folder if missing, then proves it is writable by moving a temporary file
    ' into it. The temporary file is removed in the Finally block whatever the outcome.
    Dim _TempFileInfo As IO.FileInfo = Nothing
    Dim _TempDirectoryInfo As IO.DirectoryInfo = Nothing
    Dim sBasePath As String = GetFolderPath(_TargetPath)

    '基底扱いのパスが無ければ作成する
    If IO.Directory.Exists(sBasePath) = False Then
      Try
        _TempDirectoryInfo = IO.Directory.CreateDirectory(sBasePath)

        If IO.Directory.Exists(sBasePath) = False Then
          ' Routes a silent creation failure into the same catch block, so the user sees one
          ' message and any partly created directory is removed.
          Throw New Exception()
        End If
      Catch SE As Exception
        System.Windows.Forms.MessageBox.Show( _
            "システム保存ディレクトリを指定された場所に作成できませんでした。 " & Chr(13) & Chr(10) & sBasePath _
            & Chr(13) & Chr(10) & "オプション設定からシステム保存ディレクトリを設定してください", _
            "確認", MessageBoxButtons.OK)

        If _TempDirectoryInfo Is Nothing = False Then
          _TempDirectoryInfo.Delete()
        End If

        Return False
      End Try
    End If

    Try
      ' GetTempFileName creates an empty file in the temp folder; moving it into sBasePath, which
      ' ends with a backslash, tests the write permission.
      Dim _TempFileName As String = System.IO.Path.GetTempFileName()
      _TempFileInfo = New IO.FileInfo(_TempFileName)

      _TempFileInfo.MoveTo(sBasePath & _TempFileInfo.Name)

      If IO.File.Exists(sBasePath & _TempFileInfo.Name) = False Then
        Throw New Exception()
      End If
    Catch SE As Exception
      System.Windows.Forms.MessageBox.Show( _
          "システム保存ディレクトリにファイルを書き込むことが出来ませんでした。 " & Chr(13) & Chr(10) & sBasePath _
          & Chr(13) & Chr(10) & "オプション設定からシステム保存ディレクトリを再設定してください", _
          "確認", MessageBoxButtons.OK)

      If _TempFileInfo Is Nothing = False Then
        _TempFileInfo.Delete()
      End If

        'デバッグモードならば先へ進む
#If Not DEBUG Then
      ' In DEBUG builds this Return is compiled out, so after the message the function falls
      ' through and returns True.
      Return False
#End If
    Finally
      ' After MoveTo the FileInfo points at the moved location, so this removes the file from the
      ' base folder; FileInfo.Delete does not throw for a file that is already gone.
      If _TempFileInfo Is Nothing = False Then
        _TempFileInfo.Delete()
      End If
    End Try

    Return True
  End Function


  ''' <summary>
  ''' フォルダ指定パスを正規化する（末尾の \ を保証する）
  ''' </summary>
  ''' <param name="_TargetPath">基準ディレクトリ</param>
  ''' <returns>正規化したディレクトリ</returns>
  Public Function GetFolderPath(ByVal _TargetPath As String) As String
    ' Examples: "" gives StartupPath\Systems\, "Data" gives StartupPath\Data\, and "D:\Sys" gives
    ' "D:\Sys\". Any colon at all marks a path as absolute.
    Dim sFolderPath As String = _TargetPath

    If sFolderPath = "" Then
      sFolderPath = "Systems"
    End If

    If sFolderPath.IndexOf(":") < 0 Then
      sFolderPath = System.Windows.Forms.Application.StartupPath & "\" & sFolderPath
    End If

    If sFolderPath.EndsWith("\") = False Then
      sFolderPath = sFolderPath & "\"
    End If

    Return sFolderPath
  End Function

End Module
