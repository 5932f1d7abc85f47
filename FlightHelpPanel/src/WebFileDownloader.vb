Imports System.IO
Imports System.Net

''' <summary>
''' Downloads a file over HTTP on the caller's thread. The size is raised first, then the running
''' byte count as data arrives, then completion; any failure is raised with its exception instead.
''' </summary>
Public Class WebFileDownloader

    Public Event FileDownloadSizeObtained(ByVal iFileSize As Long)
    Public Event AmountDownloadedChanged(ByVal iNewProgress As Long)
    Public Event FileDownloadComplete()
    Public Event FileDownloadFailed(ByVal ex As Exception)

    Public Sub DownloadFileWithProgress(ByVal URL As String, ByVal Location As String)
        Try
            Using Response As WebResponse = WebRequest.Create(URL).GetResponse()
                RaiseEvent FileDownloadSizeObtained(Response.ContentLength)
                Using Source As Stream = Response.GetResponseStream(), Target As New FileStream(Location, FileMode.Create)
                    Dim Buffer(4095) As Byte
                    Dim Downloaded As Long = 0
                    Dim Count As Integer = Source.Read(Buffer, 0, Buffer.Length)
                    Do While Count > 0
                        Target.Write(Buffer, 0, Count)
                        Downloaded += Count
                        RaiseEvent AmountDownloadedChanged(Downloaded)
                        Count = Source.Read(Buffer, 0, Buffer.Length)
                    Loop
                End Using
            End Using
        Catch ex As Exception
            RaiseEvent FileDownloadFailed(ex)
            Return
        End Try
        RaiseEvent FileDownloadComplete()
    End Sub

End Class
