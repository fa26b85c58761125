Imports System.IO
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

'測試共用: 以反射設定表單欄位、按下按鈕、回答訊息方塊
Module Helpers
    ''' <summary>
    ''' Form fields and Control.OnClick are private or protected, so every lookup here uses these
    ''' flags.
    ''' </summary>
    Private Const Fields As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    Public Function NewFolder() As String
        ' The trailing slash lets callers append a file name directly, as in Folder &
        ' "LabPrintinfo.txt".
        Dim Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()) & "/"
        Directory.CreateDirectory(Folder)
        Return Folder
    End Function

    '測試輸出資料夾中的檔案 (LabPrint.Net 替身也建置在這裡)
    Public Function InOutputFolder(ByVal Name As String) As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Name)
    End Function

    '顯示的表單，持有 Load 由參數 "PublicPath,DownloadUrl,CompanyName" 設定的欄位；
    'Load 本身不執行，因為測試主機的命令列沒有這個參數；表單已顯示，如程式中按下按鈕時 (下載更新 會呼叫 Me.Show)
    Public Function NewForm(ByVal PublicPath As String, Optional ByVal DownloadUrl As String = "") As Lab更新服務員.Frm_Lab更新服務員
        Dim Form As New Lab更新服務員.Frm_Lab更新服務員
        ' Show raises Load, so its handler is detached first; the delegate must name the same
        ' method on this same instance to match the attached one.
        GetType(Form).GetEvent("Load").RemoveEventHandler(Form, [Delegate].CreateDelegate(GetType(EventHandler), Form, "Frm_PWS更新服務員_Load"))
        Dim TempPath As String = NewFolder()
        SetField(Form, "PublicPath", PublicPath)
        SetField(Form, "DownloadUrl", DownloadUrl)
        SetField(Form, "CompanyNameA", "測試公司")
        SetField(Form, "TempPath", TempPath)
        SetField(Form, "destinationFileName", TempPath & "LabPrintinfo.txt")
        SetField(Form, "ExeFilePathName", InOutputFolder("LabPrint.Net.exe"))
        SetField(Form, "m_ZipUtility", New Lab更新服務員.ZipUtility)
        Form.Show()
        Return Form
    End Function

    Public Sub SetField(ByVal Form As Object, ByVal Name As String, ByVal Value As Object)
        Form.GetType.GetField(Name, Fields).SetValue(Form, Value)
    End Sub

    Public Function GetField(ByVal Form As Object, ByVal Name As String) As Object
        Return Form.GetType.GetField(Name, Fields).GetValue(Form)
    End Function

    '按下按鈕，經由表單的 Click 事件處理常式
    Public Sub Click(ByVal Button As Button)
        ' OnClick is protected on Control, hence reflection; it raises Click as a user press
        ' would, running the form's handler synchronously.
        GetType(Control).GetMethod("OnClick", Fields).Invoke(Button, {EventArgs.Empty})
    End Sub

    '執行 Action，其間出現的訊息方塊一一按下確定；傳回它們的訊息
    Public Function AnswerBoxes(ByVal Action As Action) As List(Of String)
        Dim Messages As New List(Of String)
        ' A Windows Forms timer ticks only while messages are pumped on this thread, which a modal
        ' message box does, so boxes opened inside Action are closed from within their own loop.
        Using Answerer As New Timer With {.Interval = 200}
            AddHandler Answerer.Tick,
                Sub()
                    ' OpenForms is copied first because closing a box changes the collection
                    ' during the loop.
                    For Each Box As Form In Application.OpenForms.Cast(Of Form).ToList()
                        If Box.GetType.Name = "MessageBoxForm" Then
                            Messages.Add(Box.GetType.GetField("msgbox_text", Fields).GetValue(Box))
                            Box.Close()
                        End If
                    Next
                End Sub
            Answerer.Start()
            Action()
        End Using
        Return Messages
    End Function
End Module
