'原廠下載網站的替身: python3 -m http.server 在 127.0.0.1 的空閒埠上提供 Folder 中的檔案
Public Class Site
    Implements IDisposable

    Public ReadOnly Folder As String = NewFolder()
    Public ReadOnly Url As String
    Private ReadOnly Server As Process

    Public Sub New()
        Server = Process.Start(New ProcessStartInfo("python3", "-u -m http.server 0 --bind 127.0.0.1") With
                               {.WorkingDirectory = Folder, .UseShellExecute = False, .RedirectStandardOutput = True})
        '第一行: Serving HTTP on 127.0.0.1 port 40123 (http://127.0.0.1:40123/) ...
        Url = "http://127.0.0.1:" & Server.StandardOutput.ReadLine().Split(" "c)(5) & "/"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Kill()
    End Sub
End Class
