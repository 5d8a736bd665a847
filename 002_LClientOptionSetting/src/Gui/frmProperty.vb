' Shows and edits an options dialog for a ClientManagerSettings object that the caller passes in.
' On Load it copies the settings into check boxes, text fields and combo boxes, and each check box
' enables or disables its group of controls. On OK it checks the proxy and password entries,
' copies the control values back into the same settings object and saves them unencrypted. The
' settings constructor must be used, because Load and OK both read the stored settings object.
Namespace Gui

    ''' <summary>
    ''' オプション設定画面を表すクラスです。
    ''' </summary>
    Public Class frmProperty
        Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

        ''' <summary>
        ''' The designer needs this parameterless constructor. On its own it leaves the settings
        ''' field unset.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            'この呼び出しは、Windows フォーム デザイナで必要です。
            InitializeComponent()

            'InitializeComponent() 呼び出しの後で初期化を追加します。

        End Sub

#End Region


#Region " フィールド "

        ''' <summary>
        ''' The form reads from this settings object in Load and writes into it in cmdOK_Click
        ''' before saving.
        ''' </summary>
        Private __ManagerSettings As ClientManagerSettings

#End Region

#Region " コンストラクタ "

        Public Sub New(ByVal _ManagerSettings As ClientManagerSettings)
            ' Runs the parameterless constructor first, so InitializeComponent has created the
            ' controls before the settings are stored.
            MyClass.New()

            __ManagerSettings = _ManagerSettings

        End Sub

#End Region

#Region " プライベートメソッド "
        ''' <summary>
        ''' オープン時の処理であり、画面の初期化を行います。
        ''' </summary>
        ''' <param name="sender">イベント発生元</param>
        ''' <param name="e">イベントデータ</param>
        ''' <remarks></remarks>
        Private Sub frmProperty_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

            ' 現在のクライアント設定を読込み表示する.
            CheckSaveDEF.Checked = __ManagerSettings.DoSaveClientConfig
            CheckProxy.Checked = __ManagerSettings.DoSetProxyConfig
            CheckPasswd.Checked = __ManagerSettings.DoSetPassword

            ' Makes each panel's enabled state match its loaded check box. From then on the
            ' CheckedChanged handlers keep them in step.
            PanelDEF.Enabled = CheckSaveDEF.Checked
            GroupProxy.Enabled = CheckProxy.Checked
            GroupPawsswd.Enabled = CheckPasswd.Checked

            ' When the proxy is off, the address and port boxes start empty instead of showing
            ' stored values.
            If CheckProxy.Checked = True Then
                ProxyAddress.Text = __ManagerSettings.ProxyAddress
                ProxyPort.Text = __ManagerSettings.ProxyPort
            Else
                ProxyAddress.Text = String.Empty
                ProxyPort.Text = String.Empty
            End If

            ' '[BasePath] の初期値に system 内で使用するフォルダを使用する.

            Dim _BasePath As String = __ManagerSettings.BasePath

            ' The current path is always the first item. My Documents and the literal "Systems"
            ' are added only when they differ from it, so the current value never appears twice.
            ' For example, a stored "Systems" gives the list "Systems" followed by My Documents.
            BasePath.Items.Add(_BasePath)

            Dim _MyDocFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)

            If _BasePath <> _MyDocFolder Then
                BasePath.Items.Add(_MyDocFolder)
            End If

            If _BasePath <> "Systems" Then
                BasePath.Items.Add("Systems")
            End If

            BasePath.Text = _BasePath

            Timeout.Value = __ManagerSettings.Timeout
            ' RequestSize is numeric, so it is shown as text in the combo box.
            cboSize.Text = System.Convert.ToString(__ManagerSettings.RequestSize)
            UpdateURL.Text = __ManagerSettings.UpdateUrl
        End Sub

#End Region

#Region " プロパティ "

#End Region

#Region " イベント "
        ''' <summary>
        ''' 画面のコントロールを有効くか判定します
        ''' </summary>
        ''' <param name="sender">イベント発生元</param>
        ''' <param name="e">イベントデータ</param>
        ''' <remarks></remarks>
        Private Sub CheckSaveDEF_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckSaveDEF.CheckedChanged
            Me.PanelDEF.Enabled = CheckSaveDEF.Checked
        End Sub

        ''' <param name="sender">イベント発生元</param>
        ''' <param name="e">イベントデータ</param>
        ''' <remarks></remarks>
        Private Sub CheckProxy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckProxy.CheckedChanged
            Me.GroupProxy.Enabled = CheckProxy.Checked
        End Sub

        ''' <param name="sender">イベント発生元</param>
        ''' <param name="e">イベントデータ</param>
        ''' <remarks></remarks>
        Private Sub CheckPasswd_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckPasswd.CheckedChanged
            Me.GroupPawsswd.Enabled = CheckPasswd.Checked
        End Sub
#End Region

        ''' <summary>
        ''' Each failing check overwrites _ErrMsg. If both the proxy and password checks fail, the
        ''' password message and focus win. The address is checked before the port, so at most one
        ''' proxy message is produced.
        ''' </summary>
        Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

            ' エラーチェック
            Dim _ErrMsg As String = String.Empty

            ' プロキシ設定は有効か
            If Me.CheckProxy.Checked = True Then
                If Me.ProxyAddress.Text = String.Empty Then
                    _ErrMsg = "プロキシサーバー アドレスが未設定です。"
                    Me.ProxyAddress.Focus()
                ElseIf Me.ProxyPort.Text = String.Empty Then
                    _ErrMsg = "プロキシサーバー ポートが未設定です。"
                    Me.ProxyPort.Focus()
                End If
            End If

            ' パスワード設定は有効か
            If Me.CheckPasswd.Checked = True AndAlso Me.LoginPwd1.Text <> String.Empty Then
                If Me.LoginPwd1.Text <> Me.LoginPwd2.Text Then
                    _ErrMsg = "変更パスワードが不正です。"
                    Me.LoginPwd1.Focus()
                End If
            End If

            ' エラーがあれば処理中止
            If _ErrMsg <> String.Empty Then
                MessageBox.Show(_ErrMsg, "LLL/.net クライアントマネージャ オプション設定", MessageBoxButtons.OK)
                ' Leaves the dialog open without writing any value into the settings.
                Exit Sub
            End If

            ' [Basic設定]を読み込む
            With Me

                ' 変更後の値を設定オブジェクトにコピーする
                __ManagerSettings.DoSaveClientConfig = .CheckSaveDEF.Checked
                __ManagerSettings.DoSetProxyConfig = .CheckProxy.Checked
                __ManagerSettings.DoSetPassword = .CheckPasswd.Checked

                ' Timeout, request size, base path and update URL are written only while saving is
                ' enabled. Otherwise the previous values stay in the settings.
                If __ManagerSettings.DoSaveClientConfig = True Then
                    __ManagerSettings.Timeout = Convert.ToInt32(.Timeout.Text)
                    ' A blank or whitespace-only size, for example "  ", is stored as 0 instead of
                    ' being converted.
                    If .cboSize.Text.Trim() <> "" Then
                        __ManagerSettings.RequestSize = Convert.ToInt32(.cboSize.Text)
                    Else
                        __ManagerSettings.RequestSize = 0
                    End If

                    __ManagerSettings.BasePath = .BasePath.Text
                    ' 「アップデートURL」のURLを保持

                    __ManagerSettings.UpdateUrl = Me.UpdateURL.Text.Trim()
                End If

                ' 設定を書き込む
                If __ManagerSettings.DoSetProxyConfig = True Then
                    __ManagerSettings.ProxyAddress = .ProxyAddress.Text.Trim()
                    __ManagerSettings.ProxyPort = .ProxyPort.Text.Trim()
                Else
                    __ManagerSettings.ProxyAddress = ""
                    __ManagerSettings.ProxyPort = ""
                End If

                If __ManagerSettings.DoSetPassword = True Then
                    ' Emptiness is tested on the trimmed text, but the untrimmed text is stored. A
                    ' password made only of spaces is therefore not saved.
                    If Me.LoginPwd1.Text.Trim() <> String.Empty Then
                        __ManagerSettings.LoginPwd = Me.LoginPwd1.Text
                    End If
                End If


            End With

            ' Any save failure is reported in a message box and not raised further. Access denial
            ' gets its own message naming the application folder.
            Try
                ' 設定を暗号化せずに保存する
                __ManagerSettings.SaveNotEncriptedSettings()

            Catch ex As UnauthorizedAccessException

                MessageBox.Show( _
                 "設定の保存に失敗しました。" & vbCrLf & _
                 Application.StartupPath & "への書込み権限をもつユーザで設定を行うか、別のフォルダへ再インストールしてください")

            Catch ex As Exception

                ' その他の例外が発生時には、ユーザーに通知してアクションを取ることを促す場合が多い
                MessageBox.Show( _
                 "下記のエラーが発生したため、設定の保存に失敗しました。" & vbCrLf & _
                 ex.Message)

            End Try

            ' These lines run after either save outcome, so the dialog still closes with OK when
            ' saving failed.
            Me.Close()
            Me.DialogResult = DialogResult.OK


        End Sub

    End Class

End Namespace

#Region " 非実装部分 "
#End Region
