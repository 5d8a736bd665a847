Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports LClientManager

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers the modal dialogs that the code opens while a test drives it. Each dialog is handed to
''' the test's answer with its text; the answer returns the caption of the button to press.
''' </summary>
Public Class Dialogs
    Implements IDisposable

    Private ReadOnly Ticker As New Timer With {.Interval = 50}
    Private ReadOnly Answer As Func(Of Form, String, String)
    Private ReadOnly Busy As New List(Of Form)
    Public ReadOnly Texts As New List(Of String)

    Public Sub New(ByVal answer As Func(Of Form, String, String))
        Me.Answer = answer
        AddHandler Ticker.Tick, AddressOf Tick
        Ticker.Start()
    End Sub

    Public Function Saw(ByVal part As String) As Boolean
        Return Texts.Exists(Function(t) t.Contains(part))
    End Function

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        Busy.RemoveAll(Function(f) Not f.Visible)
        For Each dialog As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not dialog.Modal OrElse Not dialog.Visible OrElse Busy.Contains(dialog) OrElse TypeOf dialog Is LClientManager.Gui.frmDownLoader Then Continue For
            Busy.Add(dialog)
            Dim text As String = TextOf(dialog)
            Texts.Add(text)
            Dim shown As Form = dialog
            dialog.BeginInvoke(New MethodInvoker(Sub() Press(shown, Answer(shown, text))))
        Next
    End Sub

    Private Sub Press(ByVal dialog As Form, ByVal caption As String)
        Dim button As Button = Controls(dialog).OfType(Of Button).FirstOrDefault(Function(b) b.Visible AndAlso b.Text.Replace("&", "") = caption)
        If button Is Nothing Then
            Texts.Add("no button " & caption)
            dialog.Close()
        Else
            button.PerformClick()
        End If
        If dialog.DialogResult = DialogResult.None Then Busy.Remove(dialog)
    End Sub

    Private Shared Function TextOf(ByVal dialog As Form) As String
        Dim message As Reflection.FieldInfo = dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If message IsNot Nothing Then Return CStr(message.GetValue(dialog))
        Return dialog.Text & vbLf & String.Join(vbLf, Controls(dialog).OfType(Of Label).Select(Function(l) l.Text))
    End Function

    Private Shared Function Controls(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(Controls(c)))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Ticker.Dispose()
    End Sub
End Class

''' <summary>
''' A web server stand-in serving a folder of its own, a base folder for the systems and a desktop
''' folder, all under a new temporary folder.
''' </summary>
Public Class Site
    Implements IDisposable

    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "lcmtest-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Served As String = Path.Combine(Root, "srv")
    Public ReadOnly Systems As String = Path.Combine(Root, "Systems")
    Public ReadOnly Desktop As String = Path.Combine(Root, "Desktop")
    Public ReadOnly Port As Integer = FreePort()
    Public ReadOnly Server As LWebServer.WebServer
    Public ReadOnly Settings As New ClientManagerSettings(Path.Combine(Root, "LClientManager.DEF"))

    Public ReadOnly ProxyPort As Integer = FreePort(Port)

    Public Sub New(Optional ByVal user As String = Nothing, Optional ByVal password As String = Nothing)
        Directory.CreateDirectory(Served)
        Directory.CreateDirectory(Systems)
        Directory.CreateDirectory(Desktop)
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", Desktop)
        For Each key As String In {"CheckSaveDEF", "CheckProxy", "CheckPasswd", "Proxy", "Login"}
            SaveSetting("LLLdotNet", "LClientManager", key, "")
        Next
        Settings.BasePath = FromStartup(Systems)
        Server = New LWebServer.WebServer(Port, Served, user, password, ProxyPort)
        Server.Start()
    End Sub

    ''' <summary>A free loopback port other than the one given (a port just closed may come again).</summary>
    Public Shared Function FreePort(Optional ByVal other As Integer = 0) As Integer
        Do
            Dim probe As New TcpListener(IPAddress.Loopback, 0)
            probe.Start()
            FreePort = CType(probe.LocalEndpoint, IPEndPoint).Port
            probe.Stop()
        Loop While FreePort = other
    End Function

    ''' <summary>A relative base folder: the code puts every base folder under Application.StartupPath.</summary>
    Public Shared Function FromStartup(ByVal folder As String) As String
        Dim depth As Integer = Application.StartupPath.Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries).Length
        Return String.Concat(Enumerable.Repeat("..\", depth)) & folder.TrimStart("/"c).Replace("/", "\")
    End Function

    ''' <summary>Publishes a list "name.lcm" in folder "name" with its System item params and its files.</summary>
    Public Function Publish(ByVal name As String, ByVal systemParams As String, ByVal ParamArray files As String()) As String
        Dim folder As String = Path.Combine(Served, name)
        Directory.CreateDirectory(folder)
        Dim lines As New List(Of String) From {"[System]", "System#caption=" & name & "|company=ACME|" & systemParams, "[Files]"}
        For Each file As String In files
            Dim fileName As String = file.Split("#"c)(0)
            lines.Add(If(file.Contains("#"), file, file & "#"))
            If Not IO.File.Exists(Path.Combine(folder, fileName)) Then Put(name & "/" & fileName, "content of " & fileName)
        Next
        IO.File.WriteAllLines(Path.Combine(folder, name & ".lcm"), lines)
        Return Url(name & "/" & name & ".lcm")
    End Function

    ''' <summary>Publishes "Sample" with readme.txt and start.exe, the tests' start program, as its start= program.</summary>
    Public Function PublishStartable(ByVal systemParams As String) As String
        Directory.CreateDirectory(Path.Combine(Served, "Sample"))
        IO.File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "StartProbe.exe"), Path.Combine(Served, "Sample", "start.exe"))
        Return Publish("Sample", "start=start.exe|" & systemParams, "start.exe", "readme.txt")
    End Function

    ''' <summary>Adds an item to the System section of a published list.</summary>
    Public Sub AddSystemItem(ByVal name As String, ByVal item As String)
        Dim file As String = Path.Combine(Served, name, name & ".lcm")
        IO.File.WriteAllText(file, IO.File.ReadAllText(file).Replace("[Files]", item & vbLf & "[Files]"))
    End Sub

    Public Sub Put(ByVal relative As String, ByVal content As String)
        Dim file As String = Path.Combine(Served, relative)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        IO.File.WriteAllText(file, content)
        IO.File.SetLastWriteTime(file, New Date(2024, 1, 2, 3, 4, 5))
    End Sub

    Public Function Url(ByVal relative As String) As String
        Return "http://127.0.0.1:" & Port & "/" & relative
    End Function

    Public Function Installed(ByVal system As String, ByVal file As String) As String
        Return Path.Combine(Systems, system, file)
    End Function

    ''' <summary>Registers a list through the downloader, as File > System registration starts it.</summary>
    Public Function Register(ByVal url As String, Optional ByVal answer As Func(Of Form, String, String) = Nothing) As Dialogs
        Dim dialogs As New Dialogs(If(answer, Function(f, t) "OK"))
        Using loader As New LClientManager.Gui.frmDownLoader(Settings)
            loader.ConnUrl = url
            loader.ShowDialog()
        End Using
        dialogs.Dispose()
        Return dialogs
    End Function

    ''' <summary>Opens the main window on the settings and selects the system with the URL (which updates it).</summary>
    Public Function OpenMain(ByVal url As String) As LClientManager.Gui.frmMain
        Dim main As New LClientManager.Gui.frmMain(Settings)
        main.Show()
        Dim entry As Object = main.cboURL.Items.Cast(Of Object).FirstOrDefault(Function(i) i.ToString() = url)
        If entry IsNot Nothing Then main.cboURL.SelectedItem = entry
        Return main
    End Function

    ''' <summary>Copies the three programs into a program folder of the site's own, with a plain LClientManager.DEF naming the site's base folder.</summary>
    Public Function InstallPrograms() As String
        Dim folder As String = Path.Combine(Root, "program")
        Directory.CreateDirectory(folder)
        For Each program As String In {"LClientManager.exe", "LClientUpdater.exe", "LClientOptionSetting.exe"}
            IO.File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, program), Path.Combine(folder, program))
        Next
        IO.File.WriteAllText(Path.Combine(folder, "LClientManager.DEF"), "[Common]" & vbLf & "Props#base=..\Systems" & vbLf)
        Return folder
    End Function

    ''' <summary>Starts a program as a process and presses Enter on the focused window until the condition holds, then ends the programs it left running.</summary>
    Public Function Run(ByVal program As String, ByVal argument As String, ByVal condition As Func(Of Boolean)) As Boolean
        Process.Start(New ProcessStartInfo("mono", """" & program & """ " & argument) With {.UseShellExecute = False})
        Dim limit As Date = Date.Now.AddSeconds(60)
        While Not condition() AndAlso Date.Now < limit
            Threading.Thread.Sleep(1000)
            Process.Start(New ProcessStartInfo("xdotool", "key Return") With {.UseShellExecute = False}).WaitForExit()
        End While
        Process.Start(New ProcessStartInfo("pkill", "-f " & Path.GetFileName(Root)) With {.UseShellExecute = False}).WaitForExit()
        Return condition()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Stop()
        Try
            Directory.Delete(Root, True)
        Catch
        End Try
    End Sub
End Class
