Imports System.IO
Imports LClientManager
Imports LClientManager.Gui

''' <summary>LClientManager: the main window, the downloader and the dialogs they open (jobs 1 to 6, 9 to 12, 14, 15).</summary>
Public Class ManagerTests

    ''' <summary>
    ''' Drives the New System menu through frmNewURL four times: the test expects refusals for a URL
    ''' with a space, for one not ending in .lcm and for an already registered one, then
    ''' registration of the fourth.
    ''' </summary>
    <Fact>
    Public Sub Job2_RegistersSystemFromMenuAfterUrlDialogRefusesBadUrls()
        Using site As New Site()
            ' Registering Old first makes its URL the duplicate that the third entry must be
            ' refused for.
            Dim registered As String = site.Publish("Old", "")
            site.Register(registered)
            Dim url As String = site.Publish("Sample", "", "readme.txt", "sub/data.txt#caption=Data")
            ' Each frmNewURL shown takes the next URL, so this order is the order of the refusals;
            ' a fifth showing would find the queue empty and Dequeue would throw.
            Dim urls As New Queue(Of String)({"http://127.0.0.1/a b.lcm", "http://127.0.0.1/list.txt", registered, url})
            Using dialogs As New Dialogs(Function(form, text)
                                             ' Every other modal form, such as the message boxes,
                                             ' is simply answered OK.
                                             If TypeOf form Is frmNewURL Then CType(form, frmNewURL).cboURL.Text = urls.Dequeue()
                                             Return "OK"
                                         End Function)
                ' With an empty URL OpenMain selects no entry itself.
                Dim main As frmMain = site.OpenMain("")
                ' PerformClick returns only after the whole dialog sequence, since each dialog is
                ' modal and Dialogs answers it from a timer that ticks inside that modal loop.
                main.MenuSystemNew.PerformClick()
                Assert.True(dialogs.Saw("URLアドレスが不正です。"))
                Assert.True(dialogs.Saw("の形式で入力してください。"))
                Assert.True(dialogs.Saw("URLアドレスが登録済みです。"))
                Assert.True(dialogs.Saw("フォルダーを作成し新規システムを登録します。"))
                Assert.Contains(url, main.cboURL.Items.Cast(Of Object).Select(Function(i) i.ToString()))
                main.Close()
            End Using
            Assert.Equal("content of sub/data.txt", File.ReadAllText(site.Installed("Sample", "sub/data.txt")))
            ' Put stamps every served file with one fixed time; the installed file is expected to
            ' carry that Last-Modified time as its own write time.
            Assert.Equal(New Date(2024, 1, 2, 3, 4, 5), File.GetLastWriteTime(site.Installed("Sample", "readme.txt")))
            ' Registration saves the list as Client.lcm in the system folder, with the list URL
            ' kept as the url param of the Connect item in the System section.
            Dim lcm As New Item.ParamFile(site.Installed("Sample", "Client.lcm"))
            Assert.Equal(url, lcm.GetItem("System", "Connect").GetParam("url"))
        End Using
    End Sub

    <Fact>
    Public Sub Job2_ListInXmlOrWithAnItemMarkerIsInstalledAndSavedWithItsItemsAndTexts()
        Using site As New Site()
            site.Put("Xml/readme.txt", "xml readme")
            ' The same kind of list written as XML, with Section and Item elements and the params
            ' in a Params attribute.
            site.Put("Xml/Xml.lcm", "<?xml version=""1.0""?>" & vbLf & "<Document><Section Name=""System""><Item Name=""System"" Params=""caption=Xml|company=ACME"" /></Section>" &
                     "<Section Name=""Files""><Item Name=""readme.txt"" /></Section></Document>")
            site.Register(site.Url("Xml/Xml.lcm"))
            Assert.Equal("xml readme", File.ReadAllText(site.Installed("Xml", "readme.txt")))
            site.Put("Marked/readme.txt", "marked readme")
            ' The line starting with a space is kept, space included, as the Texts of the System
            ' item, and [Files#item=@] names @ as the item marker, so @readme.txt#caption=Readme
            ' becomes the item readme.txt with caption Readme.
            site.Put("Marked/Marked.lcm", "[System]" & vbLf & "System#caption=Marked|company=ACME" & vbLf & " a note" & vbLf & "[Files#item=@]" & vbLf & "@readme.txt#caption=Readme")
            site.Register(site.Url("Marked/Marked.lcm"))
            Dim lcm As New Item.ParamFile(site.Installed("Marked", "Client.lcm"))
            Assert.Equal(" a note", lcm.GetItem("System", "System").Texts)
            Assert.Equal("Readme", lcm.GetItem("Files", "readme.txt").GetParam("caption"))
        End Using
    End Sub

    <Fact>
    Public Sub Job1_MainWindowListsRegisteredSystemsWithTheirItemsAndFiles()
        Using site As New Site()
            ' old.txt carries the delete flag; the test expects it listed as absent (×) with
            ' 【削除要求】 appended to its caption.
            Dim url As String = site.Publish("Sample", "start=start.exe", "readme.txt#caption=Readme", "old.txt#caption=Old|delete")
            site.Register(url)
            ' A folder under Systems without a list is expected to be ignored: the combo box still
            ' holds one entry.
            Directory.CreateDirectory(Path.Combine(site.Systems, "NoList"))
            Using New Dialogs(Function(f, t) "OK")
                Dim main As frmMain = site.OpenMain(url)
                Assert.Equal(1, main.cboURL.Items.Count)
                ' Rows 2 and 3 of the system list are expected to show the caption and the start
                ' program.
                Assert.Equal("Sample", main.LvSystem.Items(2).SubItems(1).Text)
                Assert.Equal("start.exe", main.LvSystem.Items(3).SubItems(1).Text)
                Assert.Equal("readme.txt", main.LvFiles.Items(0).Text)
                Assert.Equal("○", main.LvFiles.Items(0).SubItems(3).Text)
                Assert.Equal("×", main.LvFiles.Items(1).SubItems(3).Text)
                Assert.Equal("Old【削除要求】", main.LvFiles.Items(1).SubItems(4).Text)
                main.Close()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub Job3_UpdateDownloadsChangedFilesOnlyRemovesDeletedAndRetriesAFailedDownload()
        Using site As New Site()
            ' gone.txt is flagged for deletion, and the final checks expect its local copy to be
            ' removed.
            Dim url As String = site.Publish("Sample", "msg-update=readme.txt", "readme.txt", "keep.txt", "changed.txt", "gone.txt#delete")
            site.Register(url)
            Dim keep As String = site.Installed("Sample", "keep.txt")
            ' keep.txt gets new content of the same 19-byte length and its old write time back;
            ' with Last-Modified and Content-Length unchanged on the server it is expected to be
            ' left alone, as the final check on its uppercase content shows.
            Dim keepDate As Date = File.GetLastWriteTime(keep)
            File.WriteAllText(keep, "CONTENT OF KEEP.TXT")
            File.SetLastWriteTime(keep, keepDate)
            File.WriteAllText(site.Installed("Sample", "gone.txt"), "local")
            ' Put restamps the same fixed time, so the new changed.txt differs from the installed
            ' copy only in length, 21 bytes against 22, and is expected to be downloaded.
            site.Put("Sample/changed.txt", "changed on the server")
            Dim served As String = Path.Combine(site.Served, "Sample", "changed.txt")
            Using dialogs As New Dialogs(Function(form, text)
                                             If text.Contains("システムのアップデートがあります") Then
                                                 ' Moving the served file away before its download
                                                 ' makes the server answer 404 for it.
                                                 File.Move(served, served & ".away")
                                                 ' Control.OnClick is protected, so reflection raises
                                                 ' Click on the notice's MSG control; the test then
                                                 ' expects a dialog text listing changed.txt# and
                                                 ' gone.txt#delete|status=delete.
                                                 GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(CType(form, frmDialog).MSG, {EventArgs.Empty})
                                             End If
                                             ' The 404 error naming changed.txt brings the file
                                             ' back and answers Retry, after which the download is
                                             ' expected to succeed.
                                             If text.Contains("changed.txt") AndAlso text.Contains("404") Then
                                                 File.Move(served & ".away", served)
                                                 Return "Retry"
                                             End If
                                             Return "OK"
                                         End Function)
                Dim main As frmMain = site.OpenMain(url)
                Assert.True(dialogs.Saw("システムのアップデートがあります"))
                Assert.True(dialogs.Saw("changed.txt#") AndAlso dialogs.Saw("gone.txt#delete|status=delete"))
                ' Row 2 is changed.txt, expected to be present after the retry.
                Assert.Equal("○", main.LvFiles.Items(2).SubItems(3).Text)
                main.Close()
            End Using
            Assert.Equal("changed on the server", File.ReadAllText(site.Installed("Sample", "changed.txt")))
            Assert.Equal("CONTENT OF KEEP.TXT", File.ReadAllText(keep))
            Assert.False(File.Exists(site.Installed("Sample", "gone.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub Job3_FileInUseIsReportedAndInstalledWhenTheUserRetries()
        Using site As New Site()
            Dim url As String = site.Publish("Sample", "", "readme.txt", "sub/data.txt")
            site.Register(url)
            site.Put("Sample/readme.txt", "new readme")
            site.Put("Sample/sub/data.txt", "new data")
            ' An open handle that shares nothing makes writing the installed readme.txt fail
            ' during the update.
            Dim inUse As New FileStream(site.Installed("Sample", "readme.txt"), FileMode.Open, FileAccess.Read, FileShare.None)
            Using dialogs As New Dialogs(Function(form, text)
                                             ' Every dialog releases the handle; the first is the
                                             ' install error, so the retry the test expects after
                                             ' OK can replace the file, and closing an already
                                             ' closed stream does nothing.
                                             inUse.Close()
                                             Return "OK"
                                         End Function)
                site.OpenMain(url).Close()
                Assert.True(dialogs.Saw("ファイルのインストール中にエラーがありました。"))
            End Using
            Assert.Equal("new readme", File.ReadAllText(site.Installed("Sample", "readme.txt")))
            Assert.Equal("new data", File.ReadAllText(site.Installed("Sample", "sub/data.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub Job3_MissingServerFileStopsWithThe404Message()
        Using site As New Site()
            Dim url As String = site.Publish("Sample", "", "readme.txt", "missing.txt")
            ' Publish created missing.txt; deleting it leaves the list naming a file the server
            ' answers with 404.
            File.Delete(Path.Combine(site.Served, "Sample", "missing.txt"))
            Dim dialogs As Dialogs = site.Register(url)
            Assert.True(dialogs.Saw("リモートサーバーにファイルが存在しません。"))
            ' A failed registration is expected to leave no Client.lcm behind.
            Assert.False(File.Exists(site.Installed("Sample", "Client.lcm")))
        End Using
    End Sub

    <Fact>
    Public Sub Job4_SystemDeleteRemovesFolderAndOwnIconButLeavesIconOfAnotherFolder()
        Using site As New Site()
            Dim own As String = site.Publish("Own", "desktop=readme.txt", "readme.txt")
            Dim other As String = site.Publish("Other", "desktop=readme.txt", "readme.txt")
            site.Register(own)
            site.Register(other)
            ' Other.lnk is replaced by a shortcut whose working directory is the site root, not
            ' the Other folder; deleting Other is then expected to leave this icon while Own's
            ' icon goes.
            Dim shortcut As New Util.clsShortcut(Path.Combine(site.Desktop, "Other.lnk"))
            shortcut.WorkingDirectory = site.Root
            shortcut.Save()
            Using dialogs As New Dialogs(Function(f, t) "OK")
                ' Each system is selected in a main window of its own and deleted there, the
                ' confirmation being answered OK.
                For Each url As String In {own, other}
                    Dim main As frmMain = site.OpenMain(url)
                    main.MenuSystemDelete.PerformClick()
                    main.Close()
                Next
                Assert.True(dialogs.Saw("システムを削除します。よろしいですか？"))
            End Using
            Assert.False(Directory.Exists(Path.Combine(site.Systems, "Own")))
            Assert.False(Directory.Exists(Path.Combine(site.Systems, "Other")))
            Assert.False(File.Exists(Path.Combine(site.Desktop, "Own.lnk")))
            Assert.True(File.Exists(Path.Combine(site.Desktop, "Other.lnk")))
        End Using
    End Sub

    <Fact>
    Public Sub Job5_DesktopIconIsMadeAfterDownloadAndByMenuAndReplacedOnlyWhenConfirmed()
        Using site As New Site()
            Dim url As String = site.Publish("Sample", "desktop=readme.txt", "readme.txt")
            site.Register(url)
            Dim icon As String = Path.Combine(site.Desktop, "Sample.lnk")
            ' The work param of the Sample icon is expected to be the system folder, ending in a
            ' backslash.
            Dim work As String = M_GetDesktopInfo("Sample").GetParam("work")
            Assert.True(work.EndsWith("Sample\") AndAlso Directory.Exists(work))
            ' With the icon gone, the first menu click is expected to make it again, as the
            ' unchanged work value shows.
            File.Delete(icon)
            Dim replace As String = "No"
            ' replace is read each time a question comes, so changing it between clicks changes
            ' the answer.
            Using dialogs As New Dialogs(Function(form, text) If(text.Contains("上書き登録しますか"), replace, "OK"))
                Dim main As frmMain = site.OpenMain(url)
                main.MenuAddIcon.PerformClick()
                Assert.Equal(work, M_GetDesktopInfo("Sample").GetParam("work"))
                ' An icon pointing at the site root takes the place of Sample.lnk; answering No to
                ' the overwrite question is expected to keep it.
                Dim shortcut As New Util.clsShortcut(icon)
                shortcut.WorkingDirectory = site.Root
                shortcut.Save()
                main.MenuAddIcon.PerformClick()
                Assert.Equal(site.Root, M_GetDesktopInfo("Sample").GetParam("work"))
                ' Yes lets the menu replace it, bringing work back to the system folder.
                replace = "Yes"
                main.MenuAddIcon.PerformClick()
                Assert.Equal(work, M_GetDesktopInfo("Sample").GetParam("work"))
                main.Close()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub Job6_RunStartProgramRunsItFromTheSystemFolderOrSaysThereIsNone()
        Using site As New Site()
            ' Sample's start program is a copy of StartProbe.exe; Plain has no start= param and is
            ' expected to give the no-start-program message.
            Dim url As String = site.PublishStartable("")
            Dim plain As String = site.Publish("Plain", "", "readme.txt")
            site.Register(url)
            site.Register(plain)
            Using dialogs As New Dialogs(Function(f, t) "OK")
                Dim main As frmMain = site.OpenMain(url)
                main.MenuProgStart.PerformClick()
                main.Close()
                main = site.OpenMain(plain)
                main.MenuProgStart.PerformClick()
                main.Close()
                Assert.True(dialogs.Saw("開始プログラムの設定がありません。"))
            End Using
            ' start.exe.txt in the system folder is taken as the sign that start.exe ran there;
            ' the process runs on its own, so WaitFor polls for it.
            Assert.True(WaitFor(Function() File.Exists(site.Installed("Sample", "start.exe.txt"))))
        End Using
    End Sub

    <Fact>
    Public Sub Job9_CredentialIsAskedOnceStoredEncryptedAndUsedNextTime()
        ' With a user and password the stub server answers 401 to any request without the matching
        ' Basic Authorization header.
        Using site As New Site("user", "secret")
            Dim url As String = site.Publish("Sample", "", "readme.txt")
            Dim cancelled As String = site.Publish("Cancelled", "", "readme.txt")
            ' Pressing 取消 on frmCredential is expected to stop registration before a system folder
            ' is made.
            site.Register(cancelled, Function(form, text) If(TypeOf form Is frmCredential, "取消", "OK"))
            Assert.False(Directory.Exists(Path.Combine(site.Systems, "Cancelled")))
            site.Register(url, Function(form, text)
                                   Dim credential As frmCredential = TryCast(form, frmCredential)
                                   If credential IsNot Nothing Then
                                       credential.txtUser.Text = "user"
                                       credential.txtPassword.Text = "secret"
                                       ' Checking chkSave makes cmd_OK_Click set SaveCredMode on
                                       ' the downloader.
                                       credential.chkSave.Checked = True
                                   End If
                                   Return "OK"
                               End Function)
            Assert.True(File.Exists(site.Installed("Sample", "readme.txt")))
            Dim lcm As New Item.ParamFile(site.Installed("Sample", "Client.lcm"))
            ' The Credential item must not hold the password in plain text, yet M_GetSysNC must
            ' give it back.
            Assert.DoesNotContain("secret", lcm.GetItem("System", "Credential").Params)
            Assert.Equal("secret", M_GetSysNC(lcm).Password)
            ' Removing readme.txt forces a download on the next opening; no dialog at all means
            ' the saved credential was sent without asking.
            File.Delete(site.Installed("Sample", "readme.txt"))
            Using dialogs As New Dialogs(Function(f, t) "OK")
                site.OpenMain(url).Close()
                Assert.Empty(dialogs.Texts)
            End Using
            Assert.True(File.Exists(site.Installed("Sample", "readme.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub Job10_ExpiredOrInvalidLicenseStopsTheDownload()
        Using site As New Site()
            Dim expired As String = site.Publish("Expired", "update=KEY", "readme.txt")
            ' License holds a date encrypted with KEY, the same value as the update= param; a date
            ' already past is expected to stop the download.
            site.AddSystemItem("Expired", "License#" & New Util.CryptoRij("KEY").Encrypt("2000/01/01"))
            Dim invalid As String = site.Publish("Invalid", "update=KEY", "readme.txt")
            ' This license is encrypted with another key, so it does not decrypt to valid data
            ' under KEY.
            site.AddSystemItem("Invalid", "License#" & New Util.CryptoRij("OTHER").Encrypt("OK"))
            Assert.True(site.Register(expired).Saw("ライセンス評価期限が過ぎています。"))
            Assert.True(site.Register(invalid).Saw("ライセンスデータが不正です。"))
            ' Neither refused registration may leave a system folder.
            Assert.Empty(Directory.GetDirectories(site.Systems))
        End Using
    End Sub

    <Fact>
    Public Sub Job11_ListWithLoggingPostsTheInfoFileOfTheSystemFolder()
        Using site As New Site()
            site.Register(site.Publish("Sample", "logging", "readme.txt"))
            ' The stub keeps uploaded file parts under their own names and form fields as
            ' <name>.log, so exactly one uploaded .info file and a login field are expected;
            ' Single throws if there are none or several.
            Dim info As String = Directory.GetFiles(site.Server.LogFolder, "*.info").Single()
            Assert.Contains("readme.txt", File.ReadAllText(info))
            Assert.Contains("lcm=Sample", File.ReadAllText(Path.Combine(site.Server.LogFolder, "login.log")))
        End Using
    End Sub

    <Fact>
    Public Sub Job12_NewLcmOffersTheNewSystemAndRegistersItInItsOwnFolder()
        Using site As New Site()
            Dim newUrl As String = site.Publish("NewSys", "", "new.txt")
            Dim url As String = site.Publish("Base", "", "readme.txt")
            ' NewLcm points at a second list; answering Yes to the question containing 登録しますか is
            ' expected to install it into its own NewSys folder, while Base is installed as well.
            site.AddSystemItem("Base", "NewLcm#url=" & newUrl)
            Dim dialogs As Dialogs = site.Register(url, Function(form, text) If(text.Contains("登録しますか"), "Yes", "OK"))
            Assert.True(dialogs.Saw("新システムの登録を完了しました。"))
            Assert.True(File.Exists(site.Installed("NewSys", "new.txt")))
            Assert.True(File.Exists(site.Installed("Base", "readme.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub Job14_VersionDialogEnablesUpdateCheckOnlyWithAnUpdateUrl()
        Using site As New Site()
            For Each updateUrl As String In {"", site.Url("mgr/mgr.lcm")}
                site.Settings.UpdateUrl = updateUrl
                ' The form is shown first so its Load handlers have run before the button state is
                ' checked.
                Using version As New frmVersion(site.Settings)
                    version.Show()
                    Assert.Equal(updateUrl <> "", version.cmd_Update.Enabled)
                End Using
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Job15_RequestSizeAndProxyTakeTheWebRequestPath()
        Using site As New Site()
            site.Settings.RequestSize = 512
            site.Settings.ProxyAddress = "127.0.0.1"
            site.Settings.ProxyPort = site.ProxyPort.ToString()
            ' The host becomes lcm.proxy.test, a reserved name that does not resolve, so the file
            ' can only arrive through the proxy port, which the stub forwards to its own folder;
            ' ProxyRequests then has to be above zero.
            site.Register(site.Publish("Sample", "", "readme.txt").Replace("127.0.0.1", "lcm.proxy.test"))
            Assert.Equal("content of readme.txt", File.ReadAllText(site.Installed("Sample", "readme.txt")))
            Assert.True(site.Server.ProxyRequests > 0)
        End Using
    End Sub

    ''' <summary>
    ''' Polls every 200 ms for up to 30 seconds and checks once more after the deadline, so a
    ''' condition met at the last moment still counts and a timeout gives False rather than an
    ''' exception.
    ''' </summary>
    Public Shared Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        Dim limit As Date = Date.Now.AddSeconds(30)
        While Not condition() AndAlso Date.Now < limit
            Threading.Thread.Sleep(200)
        End While
        Return condition()
    End Function

End Class
