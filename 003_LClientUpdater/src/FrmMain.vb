''' <summary>
''' Runs the whole client update from the form's Load handler and then ends the process. It first
''' waits for any process named by ClientManager to exit, giving up after about eleven seconds. It
''' then calls z_MoveDirectoryFiles to move everything from the download folder into the startup
''' folder, backing up each file it overwrites, and lets the user retry or quit on failure. Finally
''' it deletes the download and backup folders, reports completion, and relaunches the manager only
''' when a command-line argument was passed.
''' </summary>
Public Class frmMain

    Private ProgramName As String = "LLL/.net クライアントアップデータ"
    Private ClientManager As String = "LClientManager"

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Me.ProgramName
        Me.Show()

        'クライアントマネージャ終了待ち
        Dim processes() As Process
        Dim i As Integer = 0
        ' The check runs before each sleep, and i reaches 11 after the eleventh sleep, so the wait
        ' lasts at most about eleven seconds. The update then continues even if the manager is
        ' still running.
        While True
            processes = Process.GetProcessesByName(Me.ClientManager)
            If processes.Length = 0 Then Exit While
            ' Keeps the form in front while the updater waits.
            Me.TopMost = True
            Threading.Thread.Sleep(1000)
            i += 1
            If i > 10 Then Exit While
        End While

        'フォルダ移動
        '   ダウンロードフォルダ→メインフォルダ
        '   バックアップ：コピー元＞コピー先
        Dim s_dir As String = Application.StartupPath & "\"
        Dim d_dir As String = s_dir & "_ldownload\"
        Dim back_dir As String = s_dir & "_lbackup\"

        Dim sMsg As String
        While True
            ' An empty result means every file moved, or that there was no download folder. Moved
            ' files are already gone from the source, so a retry handles only the files that are
            ' left.
            sMsg = Me.z_MoveDirectoryFiles(d_dir, s_dir, back_dir)
            If sMsg = "" Then Exit While
            sMsg = "クライアントマネージャの更新中にエラーがありました。" _
                & vbLf & vbLf & "実行中のプログラムがあれば終了して再実行して下さい。"
            Dim res As DialogResult = MessageBox.Show(sMsg, _
                Me.ProgramName, MessageBoxButtons.OKCancel)
            ' Cancel ends the program at once, so the folders are kept and the manager is not
            ' restarted.
            If res <> DialogResult.OK Then End
        End While

        'ダウンロードフォルダとバックアップフォルダを削除
        Try
            ' This is reached only after a fully successful move. Any deletion error is ignored.
            If System.IO.Directory.Exists(d_dir) = True Then _
                System.IO.Directory.Delete(d_dir, True)
            If System.IO.Directory.Exists(back_dir) = True Then _
                System.IO.Directory.Delete(back_dir, True)
        Catch ex As Exception
        End Try

        '実行パラメータの取得：クライアントマネージャで起動していればマネージャのパラメータを取得
        Dim StartPrm As String = ""
        Dim Params As String() = Environment.GetCommandLineArgs()
        ' Params(0) is the program's own path, so the first real argument is at index 1. Without
        ' one, StartPrm stays empty and the updater only updates.
        If Params.Length > 1 Then StartPrm = Params(1).Trim()

        'クライアントマネージャを再起動：実行パラメータがあればクライアントマネージャを再起動
        '   （クライアントマネージャ以外で起動した場合は、アップデートのみ行い何もしない）
        Dim InfoMsg As String = "クライアントマネージャの更新が完了しました。"
        If StartPrm <> "" Then
            InfoMsg = InfoMsg _
                & vbLf & vbLf & "クライアントマネージャを再起動して、システムを開始します。"
        End If

        Dim ret As DialogResult = MessageBox.Show(InfoMsg, _
            Me.ProgramName, MessageBoxButtons.OK)
        If ret = DialogResult.OK Then
            If StartPrm <> "" Then
                ' For example, a startup path of C:\app\ with the argument abc gives
                ' "C:\app\LClientManager.exe" abc. The quotes keep a path with spaces together.
                Dim execStr As String = """" & s_dir & Me.ClientManager & ".exe"" " & StartPrm
                Try
                    Shell(execStr)
                Catch ex As Exception
                    MessageBox.Show("クライアントマネージャを再起動できません。" _
                        & vbLf & vbLf & execStr, Me.ProgramName, MessageBoxButtons.OK)
                End Try
            End If
        End If

        End

    End Sub

    '＜ディレクトリ内のファイルをとサブディレクトリ移動（再帰処理）＞
    Private Function z_MoveDirectoryFiles( _
                        ByVal srcDir As String, _
                        ByVal destDir As String, _
                        ByVal backDir As String) As String
        ' Stays empty unless a file or subfolder fails. Only the most recent error message is
        ' kept.
        Dim sRetMsg As String = ""

        '--- 移動元のディレクトリが存在しない場合は終了
        If (System.IO.Directory.Exists(srcDir) = False) Then
            Return ""
        End If

        '--- コピー指定記号（'\'）があるか？
        If srcDir(srcDir.Length - 1) <> "\" Then srcDir = srcDir & "\"
        If destDir(destDir.Length - 1) <> "\" Then destDir = destDir & "\"

        '--- 移動先ディレクトリが存在しない場合は作る
        If (System.IO.Directory.Exists(destDir) = False) Then
            System.IO.Directory.CreateDirectory(destDir)
        End If

        '--- バックアップディレクトリへの指定があり、ディレクトリが存在しない場合は作る
        If Not backDir Is Nothing Then
            If backDir(backDir.Length - 1) <> "\" Then backDir = backDir & "\"
            If (System.IO.Directory.Exists(backDir) = False) Then
                System.IO.Directory.CreateDirectory(backDir)
            End If
        End If

        '--- ファイルを移動する
        Dim files As String() = System.IO.Directory.GetFiles(srcDir)
        Dim sAFile As String
        For Each sAFile In files

            Dim destAFileName As String
            Dim aFile As System.IO.FileInfo = New System.IO.FileInfo(sAFile)
            destAFileName = aFile.Name

            Try
                ' Copies the file about to be replaced into the backup folder, which mirrors the
                ' destination's subfolder layout.
                If Not backDir Is Nothing Then
                    ' バックアップを取る
                    If System.IO.File.Exists(destDir & destAFileName) Then
                        System.IO.File.Copy(destDir & destAFileName, backDir & destAFileName, True)
                    End If
                End If

                'ファイルを移動する
                System.IO.File.Copy(sAFile, destDir & destAFileName, True)
                ' The source is deleted only after the overwrite copy succeeds, so a failed file
                ' stays in place for the next retry.
                System.IO.File.Delete(sAFile)

            Catch ex As Exception
                ' Records the error and goes on with the remaining files.
                sRetMsg = ex.Message & vbLf & "file=" & destAFileName
            End Try
        Next sAFile

        '--- 下位にあるディレクトリをコピーする, ディレクトリを再帰的調査
        Dim dirs As String() = System.IO.Directory.GetDirectories(srcDir)
        Dim sADir As String
        For Each sADir In dirs
            Dim destDirName As String
            Dim aDir As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(sADir)
            destDirName = aDir.Name

            Dim sSubMsg As String
            If backDir Is Nothing Then
                ' The recursion builds the matching subfolder under both the destination and the
                ' backup folder.
                sSubMsg = z_MoveDirectoryFiles(sADir, destDir & destDirName, Nothing)
            Else
                sSubMsg = z_MoveDirectoryFiles(sADir, destDir & destDirName, backDir & destDirName)
            End If

            ' 下位のディレクトリを削除（一応）
            If sSubMsg = "" Then
                ' Runs only when the subtree reported no error. By then its files and subfolders
                ' have been removed, so a non-recursive delete is enough. The top-level source
                ' folder is left for the caller to delete.
                System.IO.Directory.Delete(sADir)
            Else
                sRetMsg = sSubMsg
            End If
        Next sADir

        Return sRetMsg

    End Function

End Class
