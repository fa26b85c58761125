Imports System
Imports System.Text
Imports System.Net
Imports System.IO
Public Class Frm_Lab更新服務員
    ''' <summary>
    ''' Address of the version-information text file, taken from the second command-line field; 檢查更新
    ''' downloads it to destinationFileName.
    ''' </summary>
    Dim DownloadUrl As String
    Dim destinationFileName As String
    Dim VersionInfo1 As String = "" '目前版本編號
    Dim VersionInfo2 As String = "" '新版本編號
    ''' <summary>
    ''' Filled by 解析記錄檔 from the third field of the config line; 下載更新 downloads the archive from
    ''' this address.
    ''' </summary>
    Dim NewFileDownloadPath As String = ""
    ''' <summary>
    ''' Derived with GetFileNameWithoutExtension, so ".../Lab.zip" is saved in the temp folder as
    ''' "Lab".
    ''' </summary>
    Dim DownLoadCompressFile As String '被下載回來的壓縮檔
    ''' <summary>
    ''' First command-line field and the copy target for the new executable; it is joined directly
    ''' to AppExeName, so it must end with a backslash.
    ''' </summary>
    Dim PublicPath As String = ""
    Dim ExeFilePathName As String
    Dim m_ZipUtility As ZipUtility

    Dim Enterkey As String = vbNewLine
    Dim TempPath As String
    Dim AllSpecialDirectory(7) As EverySpecialDirectory
    Dim CompanyNameA As String
    Dim ProgramName As String
    ''' <summary>
    ''' The full file name is used to build paths, while AppExeName1, without the extension, is
    ''' passed to ShowProcess to find a running copy.
    ''' </summary>
    Dim AppExeName As String = "LabPrint.Net.exe"
    Dim AppExeName1 As String = "LabPrint.Net"
    ''' <summary>
    ''' The command line must hold at least three comma-separated fields: "path,url,name". With
    ''' fewer than three, the index access throws and the inner Catch closes the form.
    ''' </summary>
    Private Sub Frm_PWS更新服務員_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If PrevInstance() Then
            MsgBox("Lab更新服務員已經在執行中。")
            End
        End If
        m_ZipUtility = New ZipUtility
        Label1.Text = "LAB更新服務員將協助您更新標籤管理系統。" & Enterkey & Enterkey & "僅保固內客戶可獲取免費更新。" & Enterkey & "保固外客戶請勿更新，以免資料庫版本不同造成問題。"
        Dim CommandLine As String
        Dim CommandLineParts() As String
        Try
            CommandLine = Command()
            ' A command line with no comma at all is rejected before it is split.
            If InStr(CommandLine, ",") = 0 Then
                MsgBox("參數錯誤。")
                Me.Close()
                Me.Dispose()
                Exit Sub
            End If
            CommandLineParts = Split(CommandLine, ",")

            Try
                PublicPath = CommandLineParts(0).Trim()
                DownloadUrl = CommandLineParts(1).Trim()
                CompanyNameA = CommandLineParts(2).Trim()
            Catch ex As Exception
                MsgBox("參數錯誤。")
                Me.Close()
                Exit Sub
            End Try
            TempPath = My.Computer.FileSystem.SpecialDirectories.Temp
            ' TempPath is given a trailing backslash so that file names can be appended to it
            ' directly.
            If Strings.Right(TempPath, 1) <> "\" Then
                TempPath = TempPath & "\"
            End If
            If PublicPath.Trim = "" Or DownloadUrl.Trim = "" Or CompanyNameA.Trim = "" Then
                MsgBoxA("參數錯誤。" & Enterkey & "請由主程式啟動更新管理員以確保版本一致性。", "訊息")
                Me.Close()
            End If

            destinationFileName = TempPath & "LabPrintinfo.txt"
            ' ExeFilePathName points at the installed executable beside this updater. Replace
            ' collapses a doubled backslash when DirectoryPath already ends in one, as a drive
            ' root does: "C:\" & "\" becomes "C:\".
            ExeFilePathName = Replace(My.Application.Info.DirectoryPath & "\", "\\", "\") & AppExeName
        Catch ex As Exception
            MsgBoxA(ex.Message, "訊息")
            Close()
            Dispose()
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        檢查更新()
    End Sub

    ''' <summary>
    ''' Steps run in order: local network check, company-name check, config download, parse,
    ''' installed-version read, compare. Any failing step writes to the list or closes the form and
    ''' returns. Panel1, which offers the install, appears only when the server version is newer.
    ''' </summary>
    Sub 檢查更新()
        Dim HasVersion As Boolean = False
        Dim NetText As String = ""
        With ListBox1.Items
            Try
                .Clear()
                VersionInfo2 = "" '新版本編號
                VersionInfo1 = ""
                .Add("目前公用路徑: " & PublicPath)
                ' DoEvents lets the list repaint before the blocking network calls that follow.
                Application.DoEvents()
                Dim Client As New WebClient
                .Add("請稍候，正在從網站上檢查更新版本。")
                .Add("這個動作將會連上網際網路")
                .Add("您若有安裝防火牆，防火牆必須放行。")
                .Add("")
                .Add("開始檢查更新")
                My.Application.DoEvents()
                If 測試本機網路(NetText) = False Then
                    .Add("")
                    .Add("目前無法連線網際網路，當可以連線時再試一次")
                    ListBox1.SelectedIndex = .Count - 1
                    Exit Sub
                End If
                ' CheckBlackName also returns True when its own download fails, so that failure
                ' stops the check as well.
                If CheckBlackName(CompanyNameA) = True Then
                    Me.Close()
                    Me.Dispose()
                    Exit Sub
                End If
                My.Application.DoEvents()
                Client.DownloadFile(DownloadUrl, destinationFileName) '下載配置檔

                解析記錄檔() '取得要更新的版本與路徑
                ' VersionInfo2 stays empty when the config had no lines or parsing failed.
                ' IsDisposed covers 解析記錄檔 having already closed the form.
                If VersionInfo2 = "" Or IsDisposed Then Exit Sub
                DownLoadCompressFile = Path.GetFileNameWithoutExtension(NewFileDownloadPath)
                VersionInfo1 = 取得應用程式版本號碼(ExeFilePathName)
                If VersionInfo1 = "" Then
                    Beep()
                    .Add("更新失敗，請連繫原廠。")
                    Exit Sub
                End If
                ' Version compares each part numerically, so the padded "1.2.010" is greater than
                ' "1.2.009" and equal to "1.2.10". A malformed server string throws here and lands
                ' in the Catch.
                If New Version(VersionInfo2) > New Version(VersionInfo1) Then
                    .Add("搜尋到有新版本。")
                    .Add("您目前的版本:" & VersionInfo1)
                    .Add("新的版本:" & VersionInfo2)
                    ' 493 enlarges the window to show Panel1; Button3 and Button4 shrink it back
                    ' to 444.
                    Me.Height = 493
                    ListBox1.SelectedIndex = .Count - 1
                    Panel1.Visible = True

                Else
                    Beep()
                    .Add("沒有新版本，您目前的版本已經是最新的了。")

                End If
                ListBox1.SelectedIndex = ListBox1.Items.Count - 1
            Catch ex As Exception
                Button2.Enabled = True
                Label1.Text = "更新並未完成。"
                Me.Show()
                MsgBox("例外狀況: " & Enterkey & ex.Message)
                ListBox1.Items.Add("更新並未完成。")
                ListBox1.Items.Add("例外狀況: " & Enterkey & ex.Message)
                ListBox1.SelectedIndex = ListBox1.Items.Count - 1
                NotifyIcon1.Text = "Lab 更新服務員"
                Button1.Enabled = True
                Button2.Enabled = True
            End Try
        End With

    End Sub
    ''' <summary>
    ''' Downloads the archive, extracts the executable into temp, closes any running copy, copies
    ''' the executable into PublicPath, then restarts it. Both buttons stay disabled until a failure
    ''' re-enables them in the Catch.
    ''' </summary>
    Sub 下載更新()
        Dim Message As String = ""
        Dim ProcessID As Integer
        Button2.Enabled = False
        Button1.Enabled = False
        With ListBox1.Items
            Try
                If PublicPath.Trim = Replace(My.Application.Info.DirectoryPath.Trim & "\", "\\", "\") Then
                    .Add("預設下載存放路徑與主程式執行檔路徑相同")

                End If
                .Add("正在開始下載更新" & Enterkey & "下載的同時，您可以繼續您的工作。")
                ListBox1.SelectedIndex = .Count - 1
                ' Timer1's first tick hides the form and disables the timer, so the window
                ' disappears once while the download runs.
                Timer1.Enabled = True
                NotifyIcon1.Text = "Lab更新服務員/下載更新中..."
                Application.DoEvents()
                ' The arguments mean: no user name or password, show the progress dialog, a 100
                ' millisecond connection timeout, overwrite any existing file, and throw on cancel
                ' so that a cancel reaches the Catch.
                My.Computer.Network.DownloadFile(NewFileDownloadPath, TempPath & DownLoadCompressFile, "", "", True, 100, True, FileIO.UICancelOption.ThrowException)

                .Add("下載完成，正在解壓縮檔案，請稍候。")
                Me.Show()
                Cursor = Cursors.WaitCursor
                Application.DoEvents()

                ' The archive is extracted to a single file at TempPath & AppExeName. An empty
                ' string means success.
                Message = 解壓縮檔案(TempPath & DownLoadCompressFile, TempPath & AppExeName)
                If File.Exists(TempPath & DownLoadCompressFile) = True Then
                    File.Delete(TempPath & DownLoadCompressFile)
                End If
                Cursor = Cursors.Default

                If Message = "" Then
                    .Add("解壓完成。")
                    NotifyIcon1.Text = "Lab 更新服務員"
                    Me.Show()
                Else
                    Beep()
                    Beep()
                    .Add("更新檔解壓縮失敗" & Enterkey & Message & Enterkey & "請重新下載或是連繫原廠。")
                    NotifyIcon1.Text = "Lab 更新服務員"
                    Me.Show()
                End If
                ListBox1.SelectedIndex = .Count - 1
                If Message <> "" Then Exit Sub
                My.Application.DoEvents()

                ' ShowProcess returning 0 ends the loop. Otherwise the user is warned, the process
                ' is closed and the check repeats until no instance is found.
                Do
                    ProcessID = ShowProcess(AppExeName1)
                    If ProcessID = 0 Then
                        Exit Do
                    End If
                    MsgBoxA("更新管理員偵測到有一個標籤管理系統正在執行中，請先儲存您的工作並結束標籤管理系統" & Enterkey & "直接按下確定鍵，由系統直接關閉並更新到新版本。", "訊息")

                    CloseProcess(ProcessID)
                    Application.DoEvents()
                Loop

                設定目錄權限(PublicPath)

                .Add("正在複製檔案。")
                My.Application.DoEvents()
                ' FileCopy overwrites the target and reports failure as text instead of throwing,
                ' so the temp executable is kept when the copy fails.
                Message = FileCopy(TempPath & AppExeName, PublicPath & AppExeName)
                If Message <> "" Then
                    ListBox1.Items.Add("複製檔案失敗。")
                    ListBox1.Items.Add(Message)
                    Exit Sub
                End If
                .Add("複製完成，請稍候。")
                .Add("正在刪除暫存檔...")
                ListBox1.SelectedIndex = .Count - 1
                My.Application.DoEvents()
                If File.Exists(TempPath & AppExeName) = True Then
                    File.Delete(TempPath & AppExeName)
                End If
                .Add("更新完畢，重新啟動管理系統。")
                My.Application.DoEvents()
                ' The restarted executable is launched from this updater's own directory,
                ' minimized with focus.
                Shell(Replace(My.Application.Info.DirectoryPath.Trim & "\", "\\", "\") & AppExeName, vbMinimizedFocus)
                NotifyIcon1.Text = "Lab更新服務員"
                Me.Close()
            Catch ex As Exception
                Button2.Enabled = True
                Label1.Text = "更新並未完成。"
                Me.Show()
                MsgBox("例外狀況: " & Enterkey & ex.Message)
                ListBox1.Items.Add("更新並未完成。")
                ListBox1.Items.Add("例外狀況: " & Enterkey & ex.Message)
                ListBox1.SelectedIndex = ListBox1.Items.Count - 1
                NotifyIcon1.Text = "Lab 更新服務員"
                Button1.Enabled = True
                Button2.Enabled = True
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Adds an Allow FullControl rule for the current Windows identity. No inheritance flags are
    ''' given, so the rule covers the directory itself.
    ''' </summary>
    Sub 設定目錄權限(ByVal Path As String)
        Try


            '建立DirectoryInfo物件
            Dim DInfo As New System.IO.DirectoryInfo(Path)
            '建立DirectorySecurity物件
            Dim DSecurity As System.Security.AccessControl.DirectorySecurity = DInfo.GetAccessControl
            '建立FileSystemAccessRule物件
            Dim DARule As New System.Security.AccessControl.FileSystemAccessRule _
                (System.Security.Principal.WindowsIdentity.GetCurrent().Name, _
                 System.Security.AccessControl.FileSystemRights.FullControl, _
                 System.Security.AccessControl.AccessControlType.Allow)
            '指定權限
            DSecurity.AddAccessRule(DARule)
            '套用權限
            DInfo.SetAccessControl(DSecurity)
        Catch ex As Exception
            ' Errors are only reported, so the caller continues.
            MsgBox(ex.Message & vbNewLine & "設定目錄權限" & vbNewLine & "請確定目前使用者有 " & Path & "這個目錄的寫入權限。")
        End Try
    End Sub

    ''' <summary>
    ''' Each line must read "name,version,url", for example "Lab,1.2.010,&lt;url&gt;". Every line
    ''' overwrites the three fields, so the last line wins. A line with fewer than three fields
    ''' closes the form; Exit Sub inside Using still disposes the reader. The file is deleted only
    ''' after a full read.
    ''' </summary>
    Sub 解析記錄檔()
        Try


            Using sr As StreamReader = File.OpenText(destinationFileName)
                Dim s As String
                Dim result() As String
                s = sr.ReadLine()
                Do While Not s Is Nothing

                    result = Split(s, ",")
                    Try
                        ProgramName = result(0).Trim
                        VersionInfo2 = result(1).Trim
                        NewFileDownloadPath = result(2).Trim
                    Catch ex As Exception
                        MsgBox("記錄檔內容錯誤。")
                        Me.Close()
                        Exit Sub
                    End Try
                    s = sr.ReadLine()
                Loop

            End Using
            If File.Exists(destinationFileName) = True Then
                File.Delete(destinationFileName)
            End If
        Catch ex As Exception
            MessageBox.Show("檔案無法開啟或讀取。" & System.Environment.NewLine _
                        & "請確認檔案名稱是否正確，以及您是否有讀取權限。" & System.Environment.NewLine _
                        & Environment.NewLine & "例外狀況：" & ex.Message)
            Exit Sub
        End Try
    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The Enabled check only guards the single hide; disabling the timer makes it act once per
    ''' download.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If Timer1.Enabled = True Then
            Me.Hide()
        End If
        Timer1.Enabled = False
    End Sub

    ''' <summary>
    ''' Returns "" on success, otherwise an error text. The source archive is deleted in both cases,
    ''' and empty paths are refused without touching files.
    ''' </summary>
    Function 解壓縮檔案(ByVal SourceFile As String, ByVal DestinationFile As String) As String

        If SourceFile.Length > 0 AndAlso DestinationFile.Length > 0 Then
            Try
                m_ZipUtility.DecompressFile(SourceFile, DestinationFile)
                If File.Exists(SourceFile) = True Then
                    File.Delete(SourceFile)
                End If
                DestinationFile = ""
                SourceFile = ""
            Catch ex As Exception
                If File.Exists(SourceFile) = True Then
                    File.Delete(SourceFile)
                End If
                Return "解壓縮檔案過程中發生錯誤!" & Environment.NewLine & ex.Message
            End Try
        Else
            Return "路徑為空，解壓縮失敗。"
        End If
        Return ""
    End Function

    ''' <summary>
    ''' The build part is ignored and the private part is padded to three digits: major 1, minor 2,
    ''' private 9 gives "1.2.009", and private 45 gives "1.2.045". On failure it returns "", which
    ''' makes 檢查更新 stop.
    ''' </summary>
    Function 取得應用程式版本號碼(ByVal FileName As String) As String
        Dim vi As FileVersionInfo
        Dim 子版本 As String

        Try
            vi = FileVersionInfo.GetVersionInfo(FileName)
            If vi.FilePrivatePart < 10 Then
                子版本 = "00" & vi.FilePrivatePart
            ElseIf vi.FilePrivatePart < 100 Then
                子版本 = "0" & vi.FilePrivatePart
            Else
                子版本 = vi.FilePrivatePart
            End If
            Return vi.FileMajorPart & "." & vi.FileMinorPart & "." & 子版本
        Catch ex As Exception
            MsgBoxA("無法取得系統版本號碼，程式可能不存在。" & vbNewLine & _
                          "錯誤訊息: " & ex.Message, "訊息")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Wraps File.Copy with overwrite and turns any exception into its message; "" means success.
    ''' </summary>
    Function FileCopy(ByVal SourceFile As String, ByVal DestinationFile As String) As String
        Try
            File.Copy(SourceFile, DestinationFile, True)
        Catch ex As Exception
            Return ex.Message
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Downloads a UTF-8 list and treats each line as a substring to look for in CompanyName: the
    ''' line "AB" matches the name "XABY". A match returns True after a message. The temp list is
    ''' deleted on every path.
    ''' </summary>
    Function CheckBlackName(ByVal CompanyName As String) As Boolean
        Dim Downloader As WebClient = New WebClient()
        Dim ServerBlackName As String()
        Dim SerName As String

        Try
            Downloader.DownloadFile("http://updates.vendor.example/download/Upinfo/LabBlackName.tmp", TempPath & "LabBlackName.tmp")
            Downloader = Nothing
            ServerBlackName = File.ReadAllLines(TempPath & "LabBlackName.tmp", System.Text.Encoding.UTF8)
            For Each SerName In ServerBlackName
                If InStr(CompanyName, SerName) <> 0 Then
                    MsgBoxA("抱歉，您已經過了保固期，無法獲得免費更新。" & Enterkey & Enterkey & "目前，您可以以一個優惠的價格購買昇級版本，並同時享有壹年的維護保固與免費更新服務。" & Enterkey & Enterkey & "範例軟體公司" & Enterkey & "http://www.vendor.example", "訊息")
                    File.Delete(TempPath & "LabBlackName.tmp")
                    Return True
                End If
            Next
            If File.Exists(TempPath & "LabBlackName.tmp") Then
                File.Delete(TempPath & "LabBlackName.tmp")
            End If
            Return False
        Catch ex As Exception
            If File.Exists(TempPath & "LabBlackName.tmp") Then
                File.Delete(TempPath & "LabBlackName.tmp")
            End If
            MsgBoxA("更新遇到例外狀況，請連繫原廠。" & Enterkey & ex.Message, "訊息")
            Me.Close()
            ' Returning True after an exception makes 檢查更新 stop as it would for a match.
            Return True
        End Try

    End Function

    ''' <summary>
    ''' Only asks whether a network connection is available; it does not test whether the update
    ''' server can be reached. Message receives the exception text when one occurs.
    ''' </summary>
    Function 測試本機網路(ByRef Message As String) As Boolean


        Cursor.Current = Cursors.WaitCursor
        Try
            Message = ""
            Application.DoEvents()

            If My.Computer.Network.IsAvailable = True Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Message = ex.Message
        End Try
        Cursor.Current = Cursors.Default
    End Function

    ''' <summary>
    ''' The user declined the update: the decision is logged and the window collapses back to 444.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        With ListBox1.Items
            .Add("使用者放棄")
            ListBox1.SelectedIndex = .Count - 1
        End With
        Panel1.Visible = False
        Me.Height = 444

    End Sub

    ''' <summary>
    ''' The panel is collapsed before the download starts, because 下載更新 runs on this click and
    ''' blocks the UI.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.Height = 444
        Panel1.Visible = False
        下載更新()
    End Sub
End Class
