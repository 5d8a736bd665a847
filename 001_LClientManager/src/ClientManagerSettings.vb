''' <summary>
''' Holds the client manager's settings (base folder, timeout, request size, proxy, login password,
''' update URL and three switches) and persists them to a parameter file and to the per-user Visual
''' Basic settings store in the registry. The constructor opens the file through Item.ParamFile and,
''' if it exists, reads the encrypt flag of the Common/Props item to pick either the encrypted or
''' the plain reader. Save writes every Props and Update value encrypted with a CryptoRij instance
''' keyed per parameter and sets encrypt=true. SaveNotEncriptedSettings writes plain values to the
''' file only when DoSaveClientConfig is set, and it always stores the switches, proxy and login in
''' the registry. The plain reader takes those same values back from the registry, so the two plain
''' paths must stay in step.
''' </summary>
Public Class ClientManagerSettings

  'パラメータ
  Private __BasePath As String = String.Empty
  ''' <summary>
  ''' Timeout in seconds; the default of 20 remains when the file is missing or has no timeout
  ''' value, and both save paths store it as its decimal string.
  ''' </summary>
  Private __Timeout As Integer = 20   '秒
  ''' <summary>
  ''' 0 means "not defined"; any other value is a size in KB, stored as its decimal string.
  ''' </summary>
  Private __RequestSize As Integer = 0  '0（未定義）or KB
  Private __ProxyAddress As String = String.Empty
  ''' <summary>
  ''' Kept as a string because it is joined with the address as "address,port" when saved and split
  ''' back on the comma when read.
  ''' </summary>
  Private __ProxyPort As String = "0"
  ''' <summary>
  ''' Held in plain text in memory and encrypted only when written out; a non-empty value makes
  ''' modMain show the login dialog before the menu.
  ''' </summary>
  Private __LoginPwd As String = String.Empty
  Private __UpdateUrl As String = String.Empty
  ''' <summary>
  ''' Backs DoSaveClientConfig, which decides whether SaveNotEncriptedSettings writes the parameter
  ''' file at all.
  ''' </summary>
  Private __CheckSaveDef As Boolean = False
  ''' <summary>
  ''' Backs DoSetProxyConfig; when False, both save paths store an empty proxy string, so the
  ''' address and port are not kept.
  ''' </summary>
  Private __CheckProxy As Boolean = False
  ''' <summary>
  ''' Backs DoSetPassword; when False, both save paths store an empty login.
  ''' </summary>
  Private __CheckPasswd As Boolean = False
  Public Property BasePath() As String
    Get
      Return Me.__BasePath
    End Get
    Set(ByVal Value As String)
      Me.__BasePath = Value
    End Set
  End Property
  Public Property Timeout() As Integer
    Get
      Return Me.__Timeout
    End Get
    Set(ByVal Value As Integer)
      Me.__Timeout = Value
    End Set
  End Property
  Public Property RequestSize() As Integer
    Get
      Return Me.__RequestSize
    End Get
    Set(ByVal Value As Integer)
      Me.__RequestSize = Value
    End Set
  End Property
  Public Property ProxyAddress() As String
    Get
      Return Me.__ProxyAddress
    End Get
    Set(ByVal Value As String)
      Me.__ProxyAddress = Value
    End Set
  End Property
  Public Property ProxyPort() As String
    Get
      Return Me.__ProxyPort
    End Get
    Set(ByVal Value As String)
      Me.__ProxyPort = Value
    End Set
  End Property
  Public Property LoginPwd() As String
    Get
      Return Me.__LoginPwd
    End Get
    Set(ByVal Value As String)
      Me.__LoginPwd = Value
    End Set
  End Property
  Public Property UpdateUrl() As String
    Get
      Return Me.__UpdateUrl
    End Get
    Set(ByVal Value As String)
      Me.__UpdateUrl = Value
    End Set
  End Property
  Public Property DoSaveClientConfig() As Boolean
    Get
      Return Me.__CheckSaveDef
    End Get
    Set(ByVal Value As Boolean)
      Me.__CheckSaveDef = Value
    End Set
  End Property
  Public Property DoSetProxyConfig() As Boolean
    Get
      Return Me.__CheckProxy
    End Get
    Set(ByVal Value As Boolean)
      Me.__CheckProxy = Value
    End Set
  End Property
  Public Property DoSetPassword() As Boolean
    Get
      Return Me.__CheckPasswd
    End Get
    Set(ByVal Value As Boolean)
      Me.__CheckPasswd = Value
    End Set
  End Property

  '内部変数
  Private __FileExists As Boolean = False
  ''' <summary>
  ''' The file opened by the constructor; both save methods write back to this same instance.
  ''' </summary>
  Private __ClientDef As Item.ParamFile = Nothing
  Private __IsEncrypted As Boolean = False
  ''' <summary>
  ''' Reflects only whether the file existed at construction; saving does not change it.
  ''' </summary>
  Public ReadOnly Property FileExists() As Boolean
    Get
      Return __FileExists
    End Get
  End Property

  ''' <summary>
  ''' Parameter names inside the Props and Update items. Each name is also appended to "client" to
  ''' form the CryptoRij key for that value, so renaming one leaves previously saved encrypted
  ''' values unreadable.
  ''' </summary>
  Private Const KEY_BASEPATH As String = "base"
  Private Const KEY_TIMEOUT As String = "timeout"
  Private Const KEY_REQUESTSIZE As String = "size"
  Private Const KEY_PROXY As String = "proxy"
  Private Const KEY_LOGINPWD As String = "login"
  Private Const KEY_UPDATEURL As String = "url"
  Private Const KEY_CHECKSAVE As String = "checksavedef"
  Private Const KEY_SETPROXY As String = "setproxy"
  Private Const KEY_SETPASSWD As String = "setpasswd"
  Private Const KEY_ENCRYPT As String = "encrypt"
  ''' <summary>
  ''' Section and item names; every setting lives in Common/Props except the update URL, which lives
  ''' in Common/Update.
  ''' </summary>
  Private Const SECT_COMMON As String = "Common"
  Private Const PARAM_PROPS As String = "Props"
  Private Const PARAM_UPDATE As String = "Update"

  ''' <summary>
  ''' When the file is missing, the field initialisers stay in force; the Boolean returned by
  ''' ReadClientManagerDef is not checked.
  ''' </summary>
  Public Sub New(ByVal _TargetFile As String)
    __ClientDef = New Item.ParamFile(_TargetFile)
    If __ClientDef.FileExist Then
      __FileExists = True
      ReadClientManagerDef(__ClientDef)
    End If
  End Sub

#Region "LClientManager.deFファイルの書き込み"

  ''' <summary>
  ''' Encrypts each value with the key "client" plus its parameter name, e.g. a timeout of 20 is
  ''' stored as EncryptParamValue("timeout", "20"). The Boolean switches convert implicitly to
  ''' "True" or "False" before encryption, which Convert.ToBoolean in the encrypted reader accepts.
  ''' </summary>
  Public Sub Save()
    '書込み項目の取得
    '  プロパティ
    Dim propsItem As Item.ParamItem = __ClientDef.GetItem(ClientManagerSettings.SECT_COMMON, ClientManagerSettings.PARAM_PROPS)
    ' Creates and registers the Props item on first save so the SetParam calls below have a
    ' target.
    If propsItem Is Nothing Then
      propsItem = New Item.ParamItem(ClientManagerSettings.PARAM_PROPS, String.Empty)
      __ClientDef.AddItem(ClientManagerSettings.SECT_COMMON, propsItem)
    End If
    ' Tells ReadClientManagerDef to take the encrypted path on the next load.
    propsItem.SetParam(KEY_ENCRYPT, "true")

    '　スイッチ類暗号化
    propsItem.SetParam(KEY_CHECKSAVE, EncryptParamValue(KEY_CHECKSAVE, DoSaveClientConfig))
    propsItem.SetParam(KEY_SETPROXY, EncryptParamValue(KEY_SETPROXY, DoSetProxyConfig))
    propsItem.SetParam(KEY_SETPASSWD, EncryptParamValue(KEY_SETPASSWD, DoSetPassword))

    '  その他パラメータデータ暗号化
    propsItem.SetParam(KEY_TIMEOUT, EncryptParamValue(KEY_TIMEOUT, Me.__Timeout.ToString))
    propsItem.SetParam(KEY_REQUESTSIZE, EncryptParamValue(KEY_REQUESTSIZE, Me.__RequestSize.ToString))
    ' A base path under the startup folder is stored relative to it, so the folder still resolves
    ' after the installation moves.
    propsItem.SetParam(KEY_BASEPATH, EncryptParamValue(KEY_BASEPATH, RemoveCuurentPathName(Me.__BasePath.Trim)))
    Dim proxyString As String = String.Empty
    ' Example: address "host" and port "8080" are stored as "host,8080", the form the readers
    ' split on the comma.
    If DoSetProxyConfig Then
      proxyString = Me.__ProxyAddress.Trim & "," & Me.__ProxyPort.Trim
    Else
      proxyString = ""
    End If

    propsItem.SetParam(KEY_PROXY, EncryptParamValue(KEY_PROXY, proxyString))

    ' With the switch on but no password entered, the previously stored login is left unchanged.
    If DoSetPassword = False Then
      propsItem.SetParam(KEY_LOGINPWD, EncryptParamValue(KEY_LOGINPWD, String.Empty))
    ElseIf Me.__LoginPwd <> String.Empty Then
      propsItem.SetParam(KEY_LOGINPWD, EncryptParamValue(KEY_LOGINPWD, Me.__LoginPwd))
    End If
    __ClientDef.UpdateItem(ClientManagerSettings.SECT_COMMON, propsItem)

    '  更新関連
    Dim updateItem As Item.ParamItem = __ClientDef.GetItem(ClientManagerSettings.SECT_COMMON, ClientManagerSettings.PARAM_UPDATE)
    If updateItem Is Nothing Then
      updateItem = New Item.ParamItem(ClientManagerSettings.PARAM_UPDATE, String.Empty)
    End If
    updateItem.SetParam(KEY_UPDATEURL, EncryptParamValue(KEY_UPDATEURL, Me.__UpdateUrl.Trim))
    __ClientDef.UpdateItem(ClientManagerSettings.SECT_COMMON, updateItem)

    ' Nothing reaches disk until this call.
    __ClientDef.Save()
  End Sub
  ''' <summary>
  ''' Plain-text save: the file gets only timeout, size, base path and URL, and only when
  ''' DoSaveClientConfig is set. The switches, proxy and login always go to the registry, where
  ''' ReadDecryptedClientManagerDef looks for them.
  ''' </summary>
  Public Sub SaveNotEncriptedSettings()
    If DoSaveClientConfig Then
      Dim propsItem As Item.ParamItem = __ClientDef.GetItem(ClientManagerSettings.SECT_COMMON, ClientManagerSettings.PARAM_PROPS)
      If propsItem Is Nothing Then
        propsItem = New Item.ParamItem(ClientManagerSettings.PARAM_PROPS, String.Empty)
        __ClientDef.AddItem(ClientManagerSettings.SECT_COMMON, propsItem)
      End If
      ' Marks the file as plain so the next load uses ReadDecryptedClientManagerDef.
      propsItem.SetParam(KEY_ENCRYPT, "false")
      propsItem.SetParam(KEY_TIMEOUT, Me.__Timeout.ToString)
      propsItem.SetParam(KEY_REQUESTSIZE, Me.__RequestSize.ToString)
      propsItem.SetParam(KEY_BASEPATH, Me.__BasePath.Trim)
      __ClientDef.UpdateItem(ClientManagerSettings.SECT_COMMON, propsItem)

      Dim updateItem As Item.ParamItem = __ClientDef.GetItem(ClientManagerSettings.SECT_COMMON, ClientManagerSettings.PARAM_UPDATE)
      If updateItem Is Nothing Then
        updateItem = New Item.ParamItem(ClientManagerSettings.PARAM_UPDATE, String.Empty)
        __ClientDef.AddItem(ClientManagerSettings.SECT_COMMON, updateItem)
      End If

      If updateItem Is Nothing Then
        updateItem = New Item.ParamItem(ClientManagerSettings.PARAM_UPDATE, "")
      End If
      updateItem.SetParam(KEY_UPDATEURL, Me.__UpdateUrl.Trim)
      __ClientDef.UpdateItem(ClientManagerSettings.SECT_COMMON, updateItem)
      __ClientDef.Save()
    End If

    ' Runs whether or not the file was written, so the registry always reflects the current
    ' switches.
    M_SaveSetting("CheckSaveDEF", DoSaveClientConfig)
    M_SaveSetting("CheckProxy", DoSetProxyConfig)
    M_SaveSetting("CheckPasswd", DoSetPassword)
    Dim proxyString As String = ""
    If DoSetProxyConfig Then
      proxyString = Me.__ProxyAddress.Trim & "," & Me.__ProxyPort.Trim
    End If
    ' Stores an empty proxy when the switch is off, matching what the encrypted save writes.
    M_SaveSetting("Proxy", proxyString)

    ' An empty password clears the login. A non-empty one is encrypted with the key "client"
    ' alone, the same key that DecryptParamValue("", ...) builds in the plain reader.
    If DoSetPassword = False Then
      M_SaveSetting("Login", "")
    ElseIf Me.__LoginPwd <> "" Then
      Dim passCrypto As New Util.CryptoRij("client")
      Dim encWord As String = passCrypto.Encrypt(LoginPwd)
      M_SaveSetting("Login", encWord)
    End If
  End Sub

#End Region

#Region "LClientManager.defファイルから設定項目を読み込む"

  ''' <summary>
  ''' LClientManager.defから設定項目を読み込む。
  ''' </summary>
  ''' <param name="_ClientDef"></param>
  ''' <returns></returns>
  Private Function ReadClientManagerDef(ByVal _ClientDef As Item.ParamFile) As Boolean
    ' Picks the reader from the encrypt flag. A missing Props or Update item is created and added
    ' to the file so both readers always receive non-null items.
    Dim propsItem As Item.ParamItem = _ClientDef.GetItem(ClientManagerSettings.SECT_COMMON, ClientManagerSettings.PARAM_PROPS)
    If propsItem Is Nothing Then
      'エラー設定ファイルが壊れている
      propsItem = New Item.ParamItem(ClientManagerSettings.PARAM_PROPS, String.Empty)
      __ClientDef.AddItem(ClientManagerSettings.SECT_COMMON, propsItem)
    End If
    Dim updateItem As Item.ParamItem = _ClientDef.GetItem(ClientManagerSettings.SECT_COMMON, ClientManagerSettings.PARAM_UPDATE)
    If updateItem Is Nothing Then
      updateItem = New Item.ParamItem(ClientManagerSettings.PARAM_UPDATE, String.Empty)
      __ClientDef.AddItem(ClientManagerSettings.SECT_COMMON, updateItem)
    End If

    '設定項目の読み込み
    '  暗号化済みフラグを設定
    Dim encryptParam As String = propsItem.GetParam(KEY_ENCRYPT, "false")

    Dim fResult As Boolean = False
    ' The comparison ignores case and a missing flag counts as "false"; any other value reads
    ' nothing, returns False and leaves the defaults in place.
    If encryptParam.ToLower = "false" Then
      fResult = ReadDecryptedClientManagerDef(propsItem, updateItem)
    ElseIf encryptParam.ToLower = "true" Then
      fResult = ReadEncryptedClientManagerDef(propsItem, updateItem)
    End If

    Return fResult
  End Function

  ''' <summary>
  ''' 暗号化されたLCMファイルを読み込む
  ''' </summary>
  ''' <param name="propsItem">データ項目の読み込み元</param>
  ''' <param name="updateItem">自動更新関連項目読み込み元</param>
  ''' <returns>読み込みに成功すればTrue</returns>
  Private Function ReadEncryptedClientManagerDef(ByVal propsItem As Item.ParamItem, ByVal updateItem As Item.ParamItem) As Boolean
    ' Each value is decrypted with the key "client" plus its name. DecryptParamValue turns an
    ' empty stored value into an empty string, so timeout, size and proxy keep their defaults when
    ' absent.
    Dim timeOutParam As String = DecryptParamValue(KEY_TIMEOUT, propsItem.GetParam(KEY_TIMEOUT))
    If timeOutParam <> String.Empty Then
      Me.__Timeout = Integer.Parse(timeOutParam)
    End If
    Dim requestSizeParam As String = DecryptParamValue(KEY_REQUESTSIZE, propsItem.GetParam(KEY_REQUESTSIZE))
    If requestSizeParam <> String.Empty Then
      Me.__RequestSize = Integer.Parse(requestSizeParam)
    End If

    Dim proxyParam As String = DecryptParamValue(KEY_PROXY, propsItem.GetParam(KEY_PROXY))
    If proxyParam <> String.Empty Then
      ' Expects the "address,port" form written by Save; element 1 is read as the port.
      Dim proxys As String() = proxyParam.Split(","c)
      Me.__ProxyAddress = proxys(0)
      Me.__ProxyPort = proxys(1)
    End If
    Me.__BasePath = DecryptParamValue(KEY_BASEPATH, propsItem.GetParam(KEY_BASEPATH))
    Me.__LoginPwd = DecryptParamValue(KEY_LOGINPWD, propsItem.GetParam(KEY_LOGINPWD))

    ' Convert.ToBoolean accepts "True" or "False" in any case, which is what Save produces from
    ' the switches.
    Me.__CheckSaveDef = System.Convert.ToBoolean(DecryptParamValue(KEY_CHECKSAVE, propsItem.GetParam(KEY_CHECKSAVE)))
    Me.__CheckProxy = System.Convert.ToBoolean(DecryptParamValue(KEY_SETPROXY, propsItem.GetParam(KEY_SETPROXY)))
    Me.__CheckPasswd = System.Convert.ToBoolean(DecryptParamValue(KEY_SETPASSWD, propsItem.GetParam(KEY_SETPASSWD)))

    If Not updateItem Is Nothing Then
      Me.__UpdateUrl = DecryptParamValue(KEY_UPDATEURL, updateItem.GetParam(KEY_UPDATEURL))
    End If
    Return True
  End Function

  ''' <summary>
  ''' 暗号化されていないLCMファイルからデータを読み込む
  ''' </summary>
  ''' <param name="propsItem">データ項目の読み込み元</param>
  ''' <param name="updateItem">自動更新関連項目読み込み元</param>
  ''' <returns>読み込みに成功すればTrue</returns>
  Private Function ReadDecryptedClientManagerDef(ByVal propsItem As Item.ParamItem, ByVal updateItem As Item.ParamItem) As Boolean
    ' Timeout, size, base path and update URL come from the file; proxy, login and switches come
    ' from the registry values written by SaveNotEncriptedSettings.
    Dim timeoutParam As String = propsItem.GetParam(KEY_TIMEOUT)
    If timeoutParam <> String.Empty Then
      Me.__Timeout = Integer.Parse(timeoutParam)
    End If

    Dim requestSizeParam As String = propsItem.GetParam(KEY_REQUESTSIZE)
    If requestSizeParam <> String.Empty Then
      Me.__RequestSize = Integer.Parse(requestSizeParam)
    End If

    ' Read from the registry rather than the file, in the same "address,port" form.
    Dim proxyParam As String = M_GetSetting("Proxy", String.Empty)
    If proxyParam <> String.Empty Then
      Dim proxys As String() = proxyParam.Split(","c)
      Me.__ProxyAddress = proxys(0)
      Me.__ProxyPort = proxys(1)
    End If
    Me.__BasePath = propsItem.GetParam(KEY_BASEPATH)
    ' An empty key part gives the key "client", matching the encryption in
    ' SaveNotEncriptedSettings.
    Me.__LoginPwd = DecryptParamValue("", M_GetSetting("Login", String.Empty))

    ' The Boolean overload yields True only for the exact string "True"; a switch saved as off is
    ' stored as an empty string and reads as False.
    Me.__CheckSaveDef = M_GetSetting("CheckSaveDEF", False)
    Me.__CheckProxy = M_GetSetting("CheckProxy", False)
    Me.__CheckPasswd = M_GetSetting("CheckPasswd", False)

    If Not updateItem Is Nothing Then
      Me.__UpdateUrl = updateItem.GetParam(KEY_UPDATEURL, "")
    End If

    Return True
  End Function

#End Region


#Region "暗号化・複合化処理"

  ''' <summary>
  ''' Returns an empty string for empty input without constructing a cipher, which lets the readers
  ''' test for "" to mean "not stored".
  ''' </summary>
  Private Function DecryptParamValue(ByVal _KeyParts As String, ByVal value As String) As String
    If value = String.Empty Then
      Return String.Empty
    End If
    Dim crypto As New Util.CryptoRij("client" & _KeyParts)

    Return crypto.Decrypt(value)
  End Function
  ''' <summary>
  ''' Unlike DecryptParamValue, it has no empty-input shortcut, so an empty string is passed to
  ''' Encrypt.
  ''' </summary>
  Public Function EncryptParamValue(ByVal _KeyParts As String, ByVal value As String) As String
    Dim crypto As New Util.CryptoRij("client" & _KeyParts)

    Return crypto.Encrypt(value)
  End Function

#End Region

#Region "レジストリへの読み書き"

  Private Function M_GetSetting(ByVal keyid As String, ByVal defaultValue As String) As String
    ' Interaction.GetSetting reads the current user's Visual Basic program-settings registry area
    ' and returns the default when the key is absent.
    Return System.Convert.ToString(GetSetting("LLLdotNet", "LClientManager", keyid, defaultValue))
  End Function
  Private Function M_GetSetting(ByVal keyid As String, ByVal defaultValue As Boolean) As Boolean
    ' A case-sensitive comparison with "True"; the default converts through Boolean.ToString, so
    ' False becomes "False" and reads back as False.
    If M_GetSetting(keyid, defaultValue.ToString) = "True" Then
      Return True
    Else
      Return False
    End If
  End Function

  Public Sub M_SaveSetting(ByVal keyid As String, ByVal setValue As String)
    SaveSetting("LLLdotNet", "LClientManager", keyid, setValue)
  End Sub
  ''' <summary>
  ''' False is stored as an empty string, not "False"; the reader treats anything but "True" as
  ''' False.
  ''' </summary>
  Public Sub M_SaveSetting(ByVal keyid As String, ByVal setValue As Boolean)
    If setValue Then
      M_SaveSetting(keyid, "True")
    Else
      M_SaveSetting(keyid, "")
    End If
  End Sub

#End Region

#Region "Pathの整形　基底ディレクトリ名の削除"

  ''' <summary>
  ''' _PathName の先頭に現在のディレクトリ名が含まれていれば削除して返す
  ''' </summary>
  ''' <param name="_PathName">処理するパス</param>
  ''' <returns>先頭のディレクトリ名を削除したパス（先頭にディレクトリ名が無ければ無変換）</returns>
  ''' <remarks>基底ディレクトリが Systems のような相対で設定されていた場合に
  ''' C:\Systems であれば基底を、現在のディレクトリを基準とした相対パスで扱うために
  ''' Systems に戻し、その他であればフルパスで扱う</remarks>
  Private Function RemoveCuurentPathName(ByVal _PathName As String) As String
    ' Example: with a startup path of C:\App, "C:\App\Systems" becomes "Systems", while "D:\Data"
    ' is returned unchanged; GetFolderPath in modMain resolves such relative names against the
    ' startup path again.
    Dim _CurrentPath As String = System.Windows.Forms.Application.StartupPath & "\"
    If _PathName.StartsWith(_CurrentPath) = True Then
      Return _PathName.Substring(_CurrentPath.Length)
    End If

    Return _PathName
  End Function

#End Region


End Class
