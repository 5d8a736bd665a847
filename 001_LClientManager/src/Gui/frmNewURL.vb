Option Strict On
Option Explicit On 

Namespace Gui
Public Class frmNewURL

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    ' URLリスト
    Private __UrlList As New ArrayList
    ''' <summary>
    ''' Returns the same list instance every time, so entries the caller adds are the ones
    ''' cmdOK_Click checks for duplicates.
    ''' </summary>
    Public ReadOnly Property UrlList() As ArrayList
        Get
            Return __UrlList
        End Get
    End Property

    ''' <summary>
    ''' Checks the trimmed combo box text in order (no spaces, a case-sensitive ".lcm" ending, not
    ''' already listed), and the first failed check shows a message and keeps the dialog open;
    ''' "list.LCM" fails the ending check.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim urlText As String = cboURL.Text.Trim()
        If urlText.IndexOf(" ") >= 0 Then
            MessageBox.Show("URLアドレスが不正です。", M_ProgramName, MessageBoxButtons.OK) : Exit Sub
        End If
        ' Requires a ".lcm" ending.
        If Not urlText.EndsWith(".lcm") Then
            MessageBox.Show("http://(URLアドレス)/(ディレクトリ)/(ダウンロードリスト).lcm の形式で入力してください。", M_ProgramName, MessageBoxButtons.OK) : Exit Sub
        End If
        ' The caller fills UrlList; the trimmed text must match an entry exactly.
        If UrlList.Contains(urlText) Then
            MessageBox.Show("URLアドレスが登録済みです。", M_ProgramName, MessageBoxButtons.OK) : Exit Sub
        End If

        ' Reached only when all three checks pass, so the dialog closes with an OK result.
        Me.Close()
        Me.DialogResult = DialogResult.OK

    End Sub

End Class
End Namespace
