Imports System.IO
Imports LClientManager
Imports LClientManager.Gui

''' <summary>LClientManager: the main window, the downloader and the dialogs they open (jobs 1 to 6, 9 to 12, 14, 15).</summary>
Public Class ManagerTests

    <Fact>
    Public Sub Job2_RegistersSystemFromMenuAfterUrlDialogRefusesBadUrls()
        Using site As New Site()
            Dim registered As String = site.Publish("Old", "")
            site.Register(registered)
            Dim url As String = site.Publish("Sample", "", "readme.txt", "sub/data.txt#caption=Data")
            Dim urls As New Queue(Of String)({"http://127.0.0.1/a b.lcm", "http://127.0.0.1/list.txt", registered, url})
            Using dialogs As New Dialogs(Function(form, text)
                                             If TypeOf form Is frmNewURL Then CType(form, frmNewURL).cboURL.Text = urls.Dequeue()
                                             Return "OK"
                                         End Function)
                Dim main As frmMain = site.OpenMain("")
                main.MenuSystemNew.PerformClick()
                Assert.True(dialogs.Saw("URLアドレスが不正です。"))
                Assert.True(dialogs.Saw("の形式で入力してください。"))
                Assert.True(dialogs.Saw("URLアドレスが登録済みです。"))
                Assert.True(dialogs.Saw("フォルダーを作成し新規システムを登録します。"))
                Assert.Contains(url, main.cboURL.Items.Cast(Of Object).Select(Function(i) i.ToString()))
                main.Close()
            End Using
            Assert.Equal("content of sub/data.txt", File.ReadAllText(site.Installed("Sample", "sub/data.txt")))
            Assert.Equal(New Date(2024, 1, 2, 3, 4, 5), File.GetLastWriteTime(site.Installed("Sample", "readme.txt")))
            Dim lcm As New Item.ParamFile(site.Installed("Sample", "Client.lcm"))
            Assert.Equal(url, lcm.GetItem("System", "Connect").GetParam("url"))
        End Using
    End Sub

End Class
