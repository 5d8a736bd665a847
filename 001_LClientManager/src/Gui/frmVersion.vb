Namespace Gui
	Public Class frmVersion

		Private Sub New()
			MyBase.New()

			'この呼び出しは、Windows フォーム デザイナで必要です。
			InitializeComponent()

		End Sub

        Dim UpdateURL As String = String.Empty
        Private __ManagerSettings As ClientManagerSettings

        ''' <summary>
        ''' The parameterless constructor is private, so the settings always come through here; Load
        ''' reads UpdateUrl from them.
        ''' </summary>
        Public Sub New(ByVal _ManagerSettings As ClientManagerSettings)
            Me.New()
            __ManagerSettings = _ManagerSettings
        End Sub

		Private Sub frmVersion_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


			LblVersion.Text = M_ProgramName & " Ver" & M_ClientVersion

			Dim strComment As String
			strComment = _
				"この製品は、日本国著作権法により保護されています。" & _
				"この製品の全部または一部を無断で複製したり頒布すると、著作権の侵害となりますのでご注意ください。"
			lblComment.Text = strComment

            If __ManagerSettings.UpdateUrl <> "" Then
                UpdateURL = __ManagerSettings.UpdateUrl
                If UpdateURL <> String.Empty Then
                    cmd_Update.Enabled = True
                End If
            End If
        End Sub

        Private Sub cmd_Update_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Update.Click
			Call z_CheckClientManager()
        End Sub

        Private Sub z_CheckClientManager()
            Dim frm As New frmDownLoader(__ManagerSettings)
            frm.IsClientManager = True
            frm.SysFolder = Application.StartupPath & "\"
            frm.ConnUrl = UpdateURL
            frm.SysNC = Nothing
            frm.ShowDialog(Me)
            If frm.RequestCount > 0 Then
                ' With a positive request count and an abort message, nothing is shown and the
                ' dialog stays open.
                If frm.AbortMsg = String.Empty Then
                    Dim strTarget As String
                    strTarget = """" & Application.StartupPath & "\LClientUpdater.exe" & """"
                    Try
                        Shell(strTarget)
                    Catch ex As Exception
                        MessageBox.Show("クライアントアップデータの起動に失敗しました。" & vbLf & vbLf & strTarget, _
                                        M_ProgramName, MessageBoxButtons.OK)
                    End Try
                    ' End stops the whole process even when Shell failed and the error box was
                    ' shown.
                    Me.Close()
                    End
                End If
            Else
                MessageBox.Show("アップデートはありません。", _
                                M_ProgramName, MessageBoxButtons.OK)
            End If
            frm.Dispose()
        End Sub

    End Class
End Namespace
