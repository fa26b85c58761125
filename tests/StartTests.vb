''' <summary>
''' Checks that the form closes itself when shown without its command-line argument, after a
''' parameter-error box, and when Button1 is clicked.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub StartWithoutArgumentSaysParameterErrorAndCloses()
        Dim Form As New Lab更新服務員.Frm_Lab更新服務員
        Dim Messages = AnswerBoxes(Sub() Form.Show())
        Assert.Equal({"參數錯誤。"}, Messages)
        Assert.True(Form.IsDisposed)
    End Sub

    <Fact>
    Public Sub Button1ClosesTheForm()
        Dim Form As New Lab更新服務員.Frm_Lab更新服務員
        Click(Form.Button1)
        Assert.True(Form.IsDisposed)
    End Sub
End Class
