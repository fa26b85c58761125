''' <summary>
''' Wraps process and message box calls: PrevInstance counts processes sharing this program's name,
''' ShowProcess finds an ID by name, and CloseProcess kills by ID and blocks until exit.
''' </summary>
Module Module1
    Public Class EverySpecialDirectory
    End Class

    '另一個同名的本程式正在執行時傳回 True
    Public Function PrevInstance() As Boolean
        Return Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName).Length > 1
    End Function

    Public Sub MsgBoxA(ByVal Message As String, ByVal Title As String)
        MsgBox(Message, MsgBoxStyle.OkOnly, Title)
    End Sub

    '傳回該名稱執行中程序的 ID，沒有時傳回 0
    Public Function ShowProcess(ByVal Name As String) As Integer
        Dim Processes() As Process = Process.GetProcessesByName(Name)
        If Processes.Length = 0 Then
            Return 0
        End If
        ' With several matches, the first in the returned array wins.
        Return Processes(0).Id
    End Function

    '結束該程序並等待它結束
    Public Sub CloseProcess(ByVal ProcessID As Integer)
        Dim P As Process = Process.GetProcessById(ProcessID)
        P.Kill()
        P.WaitForExit()
    End Sub
End Module
