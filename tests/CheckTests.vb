Imports System.IO

Public Class CheckTests
    <Fact>
    Public Sub CheckForUpdatesEndsAtTheWarrantyRefusal()
        Using Site As New Site
            File.WriteAllText(Site.Folder & "LabPrintinfo.txt", "LabPrint.Net,9.9.999," & Site.Url & "LabPrint.Net.gz")
            Dim Form = NewForm(NewFolder(), Site.Url & "LabPrintinfo.txt")
            ' The check must end after exactly one message box, beginning with the vendor-contact
            ' text, with the form closed and VersionInfo2 still the empty string.
            Dim Messages = AnswerBoxes(Sub() Form.檢查更新())
            Assert.Single(Messages)
            Assert.StartsWith("更新遇到例外狀況，請連繫原廠。", Messages(0))
            Assert.True(Form.IsDisposed)
            Assert.Equal("", GetField(Form, "VersionInfo2"))
        End Using
    End Sub

    <Fact>
    Public Sub VersionFileLastLineStandsAndFileIsDeleted()
        Dim Form = NewForm(NewFolder())
        Dim VersionFile As String = GetField(Form, "destinationFileName")
        ' The second line must win, and its version has spaces around it, so later lines replace
        ' earlier ones and fields are trimmed, giving 1.0.012.
        File.WriteAllLines(VersionFile, {"LabPrint.Net,1.0.005,http://127.0.0.1/old.gz", "LabPrint.Net, 1.0.012 ,http://127.0.0.1/LabPrint.Net.gz"})
        Form.解析記錄檔()
        Assert.Equal("1.0.012", GetField(Form, "VersionInfo2"))
        Assert.Equal("http://127.0.0.1/LabPrint.Net.gz", GetField(Form, "NewFileDownloadPath"))
        Assert.False(File.Exists(VersionFile))
    End Sub

    <Fact>
    Public Sub VersionFileLineWithTooFewFieldsSaysContentErrorAndCloses()
        Dim Form = NewForm(NewFolder())
        File.WriteAllText(GetField(Form, "destinationFileName"), "LabPrint.Net,1.0.012")
        ' A line of only two fields, with no download address, must raise just the content-error
        ' box.
        Assert.Equal({"記錄檔內容錯誤。"}, AnswerBoxes(Sub() Form.解析記錄檔()))
        Assert.True(Form.IsDisposed)
    End Sub

    <Fact>
    Public Sub VersionNumberPadsThePrivatePartToThreeDigits()
        Dim Form = NewForm(NewFolder())
        ' The output-folder build has private part 5 and the one under new/ has 12, read back as
        ' 1.0.005 and 1.0.012.
        Assert.Equal("1.0.005", Form.取得應用程式版本號碼(InOutputFolder("LabPrint.Net.exe")))
        Assert.Equal("1.0.012", Form.取得應用程式版本號碼(InOutputFolder("new/LabPrint.Net.exe")))
        Dim Version As String = Nothing
        ' A missing file gives the empty string and one box, not an exception.
        Dim Messages = AnswerBoxes(Sub() Version = Form.取得應用程式版本號碼(InOutputFolder("missing.exe")))
        Assert.Equal("", Version)
        Assert.StartsWith("無法取得系統版本號碼", Assert.Single(Messages))
    End Sub

    <Fact>
    Public Sub GivingUpHidesTheQuestion()
        Dim Form = NewForm(NewFolder())
        Form.Height = 493
        Form.Panel1.Visible = True
        Click(Form.Button4)
        Assert.Equal("使用者放棄", Form.ListBox1.Items(Form.ListBox1.Items.Count - 1))
        Assert.False(Form.Panel1.Visible)
        ' Giving up must shrink the form from 493 to 444 pixels high, 49 less.
        Assert.Equal(444, Form.Height)
    End Sub
End Class
