' A password dialog: the caller must set LoginPwd before showing it, because loading throws when
' no password is set. Pressing OK closes it with DialogResult.OK only when the typed text matches.
' Otherwise the dialog stays open and returns focus to the input.
Namespace Gui
Partial Public Class frmLogin

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Private __LoginPwd As String
    '------------------------------------------------------
    'ログインパスワードを設定します
    '------------------------------------------------------
    Public WriteOnly Property LoginPwd() As String
        Set(ByVal Value As String)
            __LoginPwd = Value
        End Set
    End Property
    '------------------------------------------------------
    '確定ボタン
    '------------------------------------------------------
    Private Sub cmd_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_OK.Click
        ' The match must be exact. A wrong entry gives no message and leaves the dialog open for
        ' another try.
        If Me.InputPwd.Text = __LoginPwd Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Else
            Me.InputPwd.Focus()
        End If
    End Sub

    Private Sub frmLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A password of only spaces counts as unset and stops the load.
        If __LoginPwd.Trim.Length = 0 Then
            'パスワードが設定されていない場合はロードエラー
            Throw New ArgumentNullException
        End If
    End Sub
End Class
End Namespace
