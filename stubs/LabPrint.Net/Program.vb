'標籤管理系統 LabPrint.Net.exe 的替身: 開啟一個空白視窗直到被關閉，
'讓更新服務員可以讀取它的檔案版本、關閉它並重新啟動它。
Module Program
    Sub Main()
        System.Windows.Forms.Application.Run(New System.Windows.Forms.Form With {.Text = "LabPrint.Net"})
    End Sub
End Module
