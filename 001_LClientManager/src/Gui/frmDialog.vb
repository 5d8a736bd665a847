' Shows download and installation details in a list view, with an optional readme viewer. The
' caller fills LcmFile, ConnUrl and ReadmeText before showing the form, and Load reads them once
' to add name/value rows through z_DisplaySystem. The readme button appears only when ReadmeText
' has text, and MSG lists the Files entries that carry a status.
Option Strict Off
Option Explicit On 

Namespace Gui
Public Class frmDialog

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化処理を追加してください

    End Sub

    ''' <summary>
    ''' Read only in Load, so later changes do not refresh the list; when Nothing, only the URL row
    ''' is shown.
    ''' </summary>
    Public LcmFile As LClientManager.Item.ParamFile = Nothing
    Public ConnUrl As String = ""
    Public ReadmeText As String = ""

    Private Sub frmDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "ZALRATO/.net クライアントマネージャ"
        Call z_DisplaySystem("ダウンロードURL", ConnUrl)
        If Not LcmFile Is Nothing Then
            Call z_DisplaySystem("フォルダー", LcmFile.GetParam("folder"))
            Call z_DisplaySystem("ユーザー", LcmFile.GetParam("company"))
            Call z_DisplaySystem("システム", LcmFile.GetParam("caption"))
            Call z_DisplaySystem("バージョン", LcmFile.GetParam("ver"))
        End If
        ' The readme button is made visible only here, for any non-empty text.
        If ReadmeText <> "" Then
            cmd_MSG.Visible = True
        End If
    End Sub

    Private Sub MSG_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MSG.Click
        Dim sec As LClientManager.Item.ParamSection = Nothing
        Dim strText As String = ""
        ' With no file or no Files section, the message box shows an empty text.
        If Not LcmFile Is Nothing Then sec = LcmFile.GetSection("Files")
        Dim cl As LClientManager.Item.ParamItem
        Dim strStatus As String
        If Not sec Is Nothing Then
            For Each cl In sec.Items
                strStatus = cl.GetParam("status")
                ' Items without a status are skipped; shown entries are joined by line feeds.
                If strStatus <> "" Then
                    If strText <> "" Then strText &= vbLf
                    strText &= cl.ToString
                End If
            Next cl
        End If
        MessageBox.Show(strText, Me.Text)
    End Sub

    Private Sub cmd_MSG_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_MSG.Click
        Dim d As New frmDialogMsg
        d.lblMSG.Text = ReadmeText
        d.ShowDialog(Me)
        ' Needed because a form shown with ShowDialog is not disposed when it closes.
        d.Dispose()
    End Sub

    Private Sub frmDialog_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Column 1 takes the remaining width, e.g. 300 - 100 - 20 = 180.
        Me.LvSystem.Columns(1).Width = Me.LvSystem.Width - Me.LvSystem.Columns(0).Width - 20
    End Sub
    Private Sub z_DisplaySystem(ByVal itemName As String, ByVal itemData As String)
        Dim cl As New System.Windows.Forms.ListViewItem(itemName)
        cl.SubItems.Add(itemData)
        LvSystem.Items.Add(cl)
    End Sub

End Class
End Namespace
