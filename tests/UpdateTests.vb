Imports System.IO
Imports System.IO.Compression
Imports System.Net

Public Class UpdateTests
    '原廠網站提供版本檔與壓縮檔 LabPrint.Net.gz；表單已由 解析記錄檔 讀入版本檔，如 檢查更新 所做
    Private Function FormAfterVersionFile(ByVal Site As Site, ByVal PublicPath As String) As Lab更新服務員.Frm_Lab更新服務員
        File.WriteAllText(Site.Folder & "LabPrintinfo.txt", "LabPrint.Net,1.0.012," & Site.Url & "LabPrint.Net.gz")
        Dim Form = NewForm(PublicPath, Site.Url & "LabPrintinfo.txt")
        Using Client As New WebClient
            ' The version file is fetched straight into destinationFileName, taking the place of
            ' the form's own download before parsing.
            Client.DownloadFile(Site.Url & "LabPrintinfo.txt", GetField(Form, "destinationFileName"))
        End Using
        Form.解析記錄檔()
        ' The compressed file name comes from the address, so ".../LabPrint.Net.gz" gives
        ' "LabPrint.Net".
        SetField(Form, "DownLoadCompressFile", Path.GetFileNameWithoutExtension(GetField(Form, "NewFileDownloadPath")))
        Return Form
    End Function

    '以命令列找出由輸出資料夾啟動的 LabPrint.Net.exe (Mono 把 .NET 程式都叫做 mono-sgen)
    Private Function RunningLabPrint() As List(Of Process)
        ' Reads each process's command line from /proc, so this works only on Linux; backslashes
        ' become slashes so either separator matches the output-folder path.
        Return Process.GetProcesses().Where(
            Function(P) File.Exists("/proc/" & P.Id & "/cmdline") AndAlso
                File.ReadAllText("/proc/" & P.Id & "/cmdline").Replace("\", "/").Contains(InOutputFolder("LabPrint.Net.exe"))).ToList()
    End Function

    <Fact>
    Public Sub InstallCopiesTheNewVersionAndRestartsTheProgram()
        Using Site As New Site
            ' Closing the GZipStream writes the gzip trailer and closes the file, so the archive
            ' is complete before the form downloads it.
            Using Source As FileStream = File.OpenRead(InOutputFolder("new/LabPrint.Net.exe")),
                  Target As New GZipStream(File.Create(Site.Folder & "LabPrint.Net.gz"), CompressionMode.Compress)
                Source.CopyTo(Target)
            End Using
            Dim PublicPath As String = NewFolder()
            Dim Form = FormAfterVersionFile(Site, PublicPath)
            Dim TempPath As String = GetField(Form, "TempPath")
            AnswerBoxes(Sub() Click(Form.Button3))
            Dim Started = RunningLabPrint()
            ' Started copies are killed before any assertion so a failing one leaves nothing
            ' running.
            Started.ForEach(Sub(P) P.Kill())
            Started.ForEach(Sub(P) P.WaitForExit())
            Assert.NotEmpty(Started)
            ' Private part 12 marks the build from new/, so this proves the decompressed file was
            ' copied into PublicPath.
            Assert.Equal(12, FileVersionInfo.GetVersionInfo(PublicPath & "LabPrint.Net.exe").FilePrivatePart)
            Assert.False(File.Exists(TempPath & "LabPrint.Net"))
            Assert.False(File.Exists(TempPath & "LabPrint.Net.exe"))
            Assert.True(Form.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub DownloadThatIsNotGzipIsNotInstalled()
        Using Site As New Site
            ' Text without a gzip header makes GZipStream throw while copying, the failure this
            ' test expects the form to report.
            File.WriteAllText(Site.Folder & "LabPrint.Net.gz", "這不是 gzip 檔")
            Dim PublicPath As String = NewFolder()
            Dim Form = FormAfterVersionFile(Site, PublicPath)
            '前一次更新複製失敗時留在暫存目錄的舊版
            File.Copy(InOutputFolder("LabPrint.Net.exe"), GetField(Form, "TempPath") & "LabPrint.Net.exe")
            AnswerBoxes(Sub() Form.下載更新())
            Assert.StartsWith("更新檔解壓縮失敗", Form.ListBox1.Items(Form.ListBox1.Items.Count - 1))
            ' The stale copy left in TempPath must not reach PublicPath either.
            Assert.False(File.Exists(PublicPath & "LabPrint.Net.exe"))
        End Using
    End Sub

    <Fact>
    Public Sub DecompressWithAnEmptyPathFails()
        Assert.Equal("路徑為空，解壓縮失敗。", NewForm(NewFolder()).解壓縮檔案("", "LabPrint.Net.exe"))
    End Sub

    <Fact>
    Public Sub ShowProcessFindsARunningProcessAndCloseProcessEndsIt()
        Dim Sleeper As String = NewFolder() & "labsleeper"
        ' A copy under a unique name keeps GetProcessesByName from matching other sleep processes.
        File.Copy("/bin/sleep", Sleeper)
        Dim Running As Process = Process.Start(Sleeper, "60")
        Assert.Equal(Running.Id, Lab更新服務員.ShowProcess("labsleeper"))
        Lab更新服務員.CloseProcess(Running.Id)
        ' CloseProcess waits for exit, so HasExited is already true here.
        Assert.True(Running.HasExited)
        Assert.Equal(0, Lab更新服務員.ShowProcess("labsleeper"))
    End Sub
End Class
