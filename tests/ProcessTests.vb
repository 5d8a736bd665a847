Imports System.IO

''' <summary>The programs started as processes: the manager with an argument, self-update and LClientUpdater (jobs 7, 8, 13, 17).</summary>
Public Class ProcessTests

    ''' <summary>
    ''' For both a folder name and the installed Client.lcm path, the manager must refresh
    ''' readme.txt from the server and run the start program. With the server stopped, it must still
    ''' start the system because the published list marks it offline.
    ''' </summary>
    <Fact>
    Public Sub Job7_StartWithFolderNameOrLcmPathUpdatesAndStartsTheSystemAndOfflineWhenListSaysSo()
        Using site As New Site()
            Dim program As String = Path.Combine(site.InstallPrograms(), "LClientManager.exe")
            site.PublishStartable("offline")
            site.Register(site.Url("Sample/Sample.lcm"))
            ' The start program writes start.exe.txt beside itself, so that file existing means
            ' the system was launched.
            Dim started As String = site.Installed("Sample", "start.exe.txt")
            Dim readme As String = site.Installed("Sample", "readme.txt")
            For Each argument As String In {"Sample", site.Installed("Sample", "Client.lcm")}
                ' Each pass serves a different readme text, so a pass succeeds only if its own
                ' download happened.
                site.Put("Sample/readme.txt", "new for " & argument)
                ' Quoted so a path containing spaces stays a single argument.
                Assert.True(site.Run(program, """" & argument & """", Function() File.Exists(started) AndAlso File.ReadAllText(readme) = "new for " & argument))
                ' Removing the marker lets the next pass detect a fresh start.
                File.Delete(started)
            Next
            ' With the server stopped no download can happen, so only the offline flag lets the
            ' system start.
            site.Server.Stop()
            Assert.True(site.Run(program, "Sample", Function() File.Exists(started)))
        End Using
    End Sub

    ''' <summary>
    ''' The list URL itself is the argument, and the registered system must be updated to the new
    ''' readme and then started.
    ''' </summary>
    <Fact>
    Public Sub Job8_StartWithListUrlUpdatesAndStartsTheRegisteredSystem()
        Using site As New Site()
            Dim program As String = Path.Combine(site.InstallPrograms(), "LClientManager.exe")
            Dim url As String = site.PublishStartable("")
            site.Register(url)
            site.Put("Sample/readme.txt", "new")
            Dim readme As String = site.Installed("Sample", "readme.txt")
            Assert.True(site.Run(program, url, Function() File.Exists(site.Installed("Sample", "start.exe.txt")) AndAlso File.ReadAllText(readme) = "new"))
        End Using
    End Sub

    ''' <summary>
    ''' The system item's MgrLcm entry points at mgr/mgr.lcm. The manager downloads the listed
    ''' files, and the updater moves them into the program folder and restarts the manager, which
    ''' then starts Sample.
    ''' </summary>
    <Fact>
    Public Sub Job13_MgrLcmDownloadsManagerFilesAndTheUpdaterRestartsTheManager()
        Using site As New Site()
            Dim folder As String = site.InstallPrograms()
            site.Put("mgr/LClientUpdater.exe", "")
            ' Replaces the empty file just put with the built updater, so the downloaded copy can
            ' actually run.
            File.Copy(Path.Combine(folder, "LClientUpdater.exe"), Path.Combine(site.Served, "mgr", "LClientUpdater.exe"), True)
            site.Publish("mgr", "folder=*", "LClientUpdater.exe", "extra.txt")
            Dim url As String = site.PublishStartable("")
            site.AddSystemItem("Sample", "MgrLcm#url=" & site.Url("mgr/mgr.lcm"))
            Assert.True(site.Run(Path.Combine(folder, "LClientManager.exe"), url, Function() File.Exists(site.Installed("Sample", "start.exe.txt"))))
            Assert.Equal("content of extra.txt", File.ReadAllText(Path.Combine(folder, "extra.txt")))
            ' The download folder being gone shows the updater finished moving files in.
            Assert.False(Directory.Exists(Path.Combine(folder, "_ldownload")))
        End Using
    End Sub

    ''' <summary>
    ''' The program folder holds the old a.txt and a symlink locked.txt whose target does not exist,
    ''' which the first move of locked.txt runs into. The updater must then retry.
    ''' </summary>
    <Fact>
    Public Sub Job17_UpdaterMovesDownloadIntoPlaceKeepingBackupUntilDoneAndRetriesAfterAnError()
        Using site As New Site()
            Dim folder As String = site.InstallPrograms()
            File.WriteAllText(Path.Combine(folder, "a.txt"), "old")
            Directory.CreateDirectory(Path.Combine(folder, "_ldownload", "sub"))
            File.WriteAllText(Path.Combine(folder, "_ldownload", "a.txt"), "new")
            File.WriteAllText(Path.Combine(folder, "_ldownload", "sub", "b.txt"), "b")
            File.WriteAllText(Path.Combine(folder, "_ldownload", "locked.txt"), "locked")
            ' Relies on the ln command, so this test needs a Unix-like system.
            Process.Start("ln", "-s /nonexistent/locked.txt " & Path.Combine(folder, "locked.txt")).WaitForExit()
            Dim backup As String = Path.Combine(folder, "_lbackup", "a.txt")
            Dim sawBackup As Boolean = False
            Assert.True(site.Run(Path.Combine(folder, "LClientUpdater.exe"), "", Function()
                                                                                   ' The first time the backup appears, this records
                                                                                   ' whether it holds the old content, then deletes the
                                                                                   ' symlink so the updater's next attempt can place
                                                                                   ' locked.txt.
                                                                                   If File.Exists(backup) AndAlso Not sawBackup Then
                                                                                       sawBackup = File.ReadAllText(backup) = "old"
                                                                                       File.Delete(Path.Combine(folder, "locked.txt"))
                                                                                   End If
                                                                                   ' Finished once locked.txt exists as a real file and
                                                                                   ' _ldownload has been removed.
                                                                                   Return File.Exists(Path.Combine(folder, "locked.txt")) AndAlso Not Directory.Exists(Path.Combine(folder, "_ldownload"))
                                                                               End Function))
            Assert.True(sawBackup)
            Assert.Equal("new", File.ReadAllText(Path.Combine(folder, "a.txt")))
            Assert.Equal("b", File.ReadAllText(Path.Combine(folder, "sub", "b.txt")))
            ' The backup folder exists only while moving and must be removed after success.
            Assert.False(Directory.Exists(Path.Combine(folder, "_lbackup")))
        End Using
    End Sub

End Class
