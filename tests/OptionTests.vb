Imports System.IO
Imports LClientManager
Imports LClientOptionSetting.Gui

''' <summary>LClientOptionSetting and the settings it shares with the manager (jobs 15, 16).</summary>
Public Class OptionTests

    ''' <summary>
    ''' Walks the options dialog through three refused OK clicks and one accepted click. It then
    ''' reads the DEF file back with a fresh settings object to confirm that the dialog wrote what
    ''' the manager loads.
    ''' </summary>
    <Fact>
    Public Sub Job16_OptionsDialogRefusesInvalidEntriesAndSavesWhatTheManagerReadsBack()
        Using site As New Site()
            Dim def As String = Path.Combine(site.Root, "LClientManager.DEF")
            ' The Common section holds Props as pipe-separated key=value pairs, and the dialog
            ' must show timeout 20 and base path Systems from them before anything changes.
            File.WriteAllText(def, "[Common]" & vbLf & "Props#timeout=20|base=Systems" & vbLf)
            ' Every message box raised inside this block answers OK, and its text is collected in
            ' Texts so the refusals can be checked in order afterwards.
            Using dialogs As New Dialogs(Function(f, t) "OK")
                Using form As New frmProperty(New ClientManagerSettings(def))
                    form.Show()
                    Assert.Equal(20D, form.Timeout.Value)
                    Assert.Equal("Systems", form.BasePath.Text)
                    ' Ticking the DEF box sends the save into this DEF file, which is what the
                    ' rereading at the end relies on.
                    form.CheckSaveDEF.Checked = True
                    form.CheckProxy.Checked = True
                    ' First OK: the proxy is on with a port but no address, so it is refused with
                    ' the first message.
                    form.ProxyPort.Text = "8080"
                    form.cmdOK.PerformClick()
                    form.ProxyAddress.Text = "proxy.local"
                    ' Second OK: the address is now set but the port is blank, so it is refused
                    ' with the second message.
                    form.ProxyPort.Text = ""
                    form.cmdOK.PerformClick()
                    form.ProxyPort.Text = "8080"
                    form.CheckPasswd.Checked = True
                    form.LoginPwd1.Text = "pw"
                    ' Third OK: the two password fields differ, so the dialog must stay visible.
                    form.LoginPwd2.Text = "other"
                    form.cmdOK.PerformClick()
                    Assert.True(form.Visible)
                    form.LoginPwd2.Text = "pw"
                    form.Timeout.Value = 45
                    form.cboSize.Text = "512"
                    form.UpdateURL.Text = "http://127.0.0.1/mgr/mgr.lcm"
                    ' This click passes every check and closes with DialogResult OK. The timeout,
                    ' request size and update URL changed here must then appear in the reread
                    ' file.
                    form.cmdOK.PerformClick()
                    Assert.Equal(DialogResult.OK, form.DialogResult)
                End Using
                ' Exactly three texts are expected, one per refused click in order, because the
                ' accepted click shows no message.
                Assert.Equal({"プロキシサーバー アドレスが未設定です。", "プロキシサーバー ポートが未設定です。", "変更パスワードが不正です。"}, dialogs.Texts)
            End Using
            ' A new object on the same path reads from disk rather than reusing the form's
            ' settings.
            Dim saved As New ClientManagerSettings(def)
            Assert.True(saved.DoSaveClientConfig)
            Assert.Equal(45, saved.Timeout)
            Assert.Equal(512, saved.RequestSize)
            Assert.Equal("proxy.local", saved.ProxyAddress)
            Assert.Equal("8080", saved.ProxyPort)
            Assert.Equal("pw", saved.LoginPwd)
            Assert.Equal("http://127.0.0.1/mgr/mgr.lcm", saved.UpdateUrl)
        End Using
    End Sub

    ''' <summary>The login dialog of both starts: the options program's and the manager's copy (jobs 1, 16).</summary>
    <Fact>
    Public Sub Job16_LoginDialogStaysOpenOnAWrongPassword()
        ' Both login forms get the same checks. They are typed as Object so that late binding can
        ' set LoginPwd on either class, and their controls are looked up by name.
        For Each login As Object In {New frmLogin(), New LClientManager.Gui.frmLogin()}
            login.LoginPwd = "pw"
            login.Show()
            Dim form As Form = CType(login, Form)
            ' This differs from "pw" only in case, so the form stays open only if the comparison
            ' is case-sensitive.
            form.Controls.Find("InputPwd", False)(0).Text = "PW"
            CType(form.Controls.Find("cmd_OK", False)(0), Button).PerformClick()
            Assert.True(form.Visible)
            form.Controls.Find("InputPwd", False)(0).Text = "pw"
            CType(form.Controls.Find("cmd_OK", False)(0), Button).PerformClick()
            Assert.Equal(DialogResult.OK, form.DialogResult)
            ' Disposed by hand because the loop variable is not in a Using block.
            form.Dispose()
        Next
    End Sub

    ''' <summary>Proxy and password saved with the DEF box unticked go to the registry, and the DEF the build ships makes them read back.</summary>
    <Fact>
    Public Sub Job16_UntickedDefBoxKeepsTheShippedDefAndTheRegistryValuesAreReadBack()
        Using site As New Site()
            Dim def As String = Path.Combine(site.Root, "LClientManager.DEF")
            ' Copies the DEF from the test output folder, the one built alongside the program, so
            ' the file under test is the shipped one.
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LClientManager.DEF"), def)
            Dim shipped As String = File.ReadAllText(def)
            Using form As New frmProperty(New ClientManagerSettings(def))
                form.Show()
                ' The shipped DEF leaves the save-to-DEF box unticked, which is the case this test
                ' covers.
                Assert.False(form.CheckSaveDEF.Checked)
                form.CheckProxy.Checked = True
                form.ProxyAddress.Text = "proxy.local"
                form.ProxyPort.Text = "8080"
                form.CheckPasswd.Checked = True
                form.LoginPwd1.Text = "pw"
                form.LoginPwd2.Text = "pw"
                form.cmdOK.PerformClick()
            End Using
            ' The file is unchanged, showing that nothing was written to it.
            Assert.Equal(shipped, File.ReadAllText(def))
            Dim saved As New ClientManagerSettings(def)
            ' Proxy and password come back from elsewhere, while base path Systems and timeout 20
            ' still come from the shipped DEF, so the reader combines both sources.
            Assert.Equal({"proxy.local", "8080", "pw", "Systems", "20"}, {saved.ProxyAddress, saved.ProxyPort, saved.LoginPwd, saved.BasePath, saved.Timeout.ToString()})
        End Using
    End Sub

    ''' <summary>An encrypted DEF is read back, and stays readable once the options dialog has saved plain values over it.</summary>
    <Fact>
    Public Sub Job15_EncryptedDefIsReadBackWithItsValuesAndAfterTheOptionsAreSavedOverIt()
        Using site As New Site()
            Dim def As String = Path.Combine(site.Root, "LClientManager.DEF")
            ' The settings point at a path with no file yet. Every value is set in code and saved
            ' with DoSaveClientConfig on, so it goes to the DEF.
            Dim settings As New ClientManagerSettings(def)
            settings.BasePath = "Systems"
            settings.Timeout = 33
            settings.RequestSize = 1024
            settings.DoSetProxyConfig = True
            settings.ProxyAddress = "proxy.local"
            settings.ProxyPort = "3128"
            settings.DoSetPassword = True
            settings.LoginPwd = "pw"
            settings.UpdateUrl = "http://127.0.0.1/mgr/mgr.lcm"
            settings.DoSaveClientConfig = True
            settings.Save()
            ' The proxy address not appearing as plain text shows that the saved file is not
            ' stored readable.
            Assert.DoesNotContain("proxy.local", File.ReadAllText(def))
            Dim saved As New ClientManagerSettings(def)
            Assert.Equal({"Systems", "33", "1024", "proxy.local", "3128", "pw", "http://127.0.0.1/mgr/mgr.lcm", "True"},
                         {saved.BasePath, saved.Timeout.ToString(), saved.RequestSize.ToString(), saved.ProxyAddress, saved.ProxyPort, saved.LoginPwd, saved.UpdateUrl, saved.DoSetProxyConfig.ToString()})
            ' Only the timeout is changed here. The reread must still give base path Systems next
            ' to the new 60.
            Using form As New frmProperty(saved)
                form.Show()
                form.Timeout.Value = 60
                form.cmdOK.PerformClick()
            End Using
            Dim resaved As New ClientManagerSettings(def)
            Assert.Equal({"60", "Systems"}, {resaved.Timeout.ToString(), resaved.BasePath})
        End Using
    End Sub

End Class
