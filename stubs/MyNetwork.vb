'替身: Mono 的 Visual Basic 執行階段中，My.Computer.Network.DownloadFile(showUI:=True) 每次都丟出
'NullReferenceException (它的進度對話方塊建立不起來)。本檔只在非 Windows 上編入程式，取代表單所呼叫的
'那一個 DownloadFile 多載: 下載時顯示一個小進度視窗，完成即關閉，下載的錯誤照樣丟出；
'overwrite 與使用者取消依引數處理。userName、password 與 connectionTimeout 不使用。
Imports System.IO
Imports System.Net

Namespace My
    Partial Friend Class MyComputer
        Private ReadOnly m_Network As New ProgressNetwork

        ''' <summary>
        ''' Unlike the usual My.Computer.Network, which is typed as
        ''' Microsoft.VisualBasic.Devices.Network, this property returns a ProgressNetwork. Its
        ''' DownloadFile shadows the base method rather than overriding it, so the progress window
        ''' replaces the base dialog only when the call is made through a ProgressNetwork-typed
        ''' reference such as this property.
        ''' </summary>
        Public Shadows ReadOnly Property Network As ProgressNetwork
            Get
                Return m_Network
            End Get
        End Property
    End Class

    Friend Class ProgressNetwork
        Inherits Microsoft.VisualBasic.Devices.Network

        Public Shadows Sub DownloadFile(ByVal address As String, ByVal destinationFileName As String, ByVal userName As String, ByVal password As String,
                                        ByVal showUI As Boolean, ByVal connectionTimeout As Integer, ByVal overwrite As Boolean, ByVal onUserCancel As FileIO.UICancelOption)
            If Not showUI Then
                MyBase.DownloadFile(address, destinationFileName, userName, password, showUI, connectionTimeout, overwrite, onUserCancel)
                Return
            End If
            If Not overwrite AndAlso File.Exists(destinationFileName) Then
                Throw New IOException("檔案已存在: " & destinationFileName)
            End If
            Dim Result As ComponentModel.AsyncCompletedEventArgs = Nothing
            Using Client As New WebClient, Window As New Form With {.Text = "下載中", .ClientSize = New Drawing.Size(320, 80)},
                  Bar As New ProgressBar With {.Bounds = New Drawing.Rectangle(12, 12, 296, 20)},
                  CancelButton As New Button With {.Text = "取消", .Bounds = New Drawing.Rectangle(233, 44, 75, 26)}
                Window.Controls.AddRange({Bar, CancelButton})
                AddHandler Client.DownloadProgressChanged, Sub(sender, e) Bar.Value = e.ProgressPercentage
                AddHandler Client.DownloadFileCompleted, Sub(sender, e) Result = e
                AddHandler CancelButton.Click, Sub() Client.CancelAsync()
                Window.Show()
                Client.DownloadFileAsync(New Uri(address), destinationFileName)
                Do While Result Is Nothing
                    Application.DoEvents()
                    Threading.Thread.Sleep(20)
                Loop
            End Using
            If Result.Cancelled Then
                File.Delete(destinationFileName)
                If onUserCancel = FileIO.UICancelOption.ThrowException Then
                    Throw New OperationCanceledException()
                End If
            ElseIf Result.Error IsNot Nothing Then
                Throw Result.Error
            End If
        End Sub
    End Class
End Namespace
