Imports System.IO
Imports System.IO.Compression

Public Class ZipUtility
    '將 gzip 壓縮檔解壓縮成 DestinationFile；不是 gzip 時在寫入 DestinationFile 之前丟出例外
    Public Sub DecompressFile(ByVal SourceFile As String, ByVal DestinationFile As String)
        Using Buffer As New MemoryStream
            ' Both streams close when this block ends, before the write, so SourceFile and
            ' DestinationFile may name the same path; the whole output is held in memory.
            Using Source As FileStream = File.OpenRead(SourceFile), Unzip As New GZipStream(Source, CompressionMode.Decompress)
                Unzip.CopyTo(Buffer)
            End Using
            File.WriteAllBytes(DestinationFile, Buffer.ToArray())
        End Using
    End Sub
End Class
