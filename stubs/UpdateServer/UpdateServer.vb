'Stand-in for the update server updates.example, which can't be had here.
'UpdateServer.exe PORT FOLDER listens on 127.0.0.1:PORT; the program reaches it through http_proxy.
'  /getfile?file=NAME: when FOLDER holds an update folder NAME, one line: a 38-character base,
'    NAME/NAME.zip and CR LF; else an empty body.
'  .../NAME/NAME.zip: a zip made at that moment from the files of the update folder NAME.
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Module UpdateServer

    Private Const BaseUrl As String = "http://updates.example/staffnet/files/"
    Private updates As String

    Sub Main(ByVal args() As String)
        updates = args(1)
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Do
            Using client As TcpClient = listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                Dim reader As New StreamReader(stream)
                Dim target As String = reader.ReadLine().Split(" "c)(1)
                Do While reader.ReadLine() <> String.Empty
                Loop
                Dim status As String = "200 OK"
                Dim body As Byte()
                Try
                    body = Answer(New Uri(New Uri(BaseUrl), target))
                Catch ex As Exception
                    status = "404 Not Found"
                    body = Encoding.ASCII.GetBytes(ex.Message)
                End Try
                Dim head As Byte() = Encoding.ASCII.GetBytes("HTTP/1.0 " & status & vbCrLf & "Content-Length: " & body.Length & vbCrLf & vbCrLf)
                stream.Write(head, 0, head.Length)
                stream.Write(body, 0, body.Length)
            End Using
        Loop
    End Sub

    Private Function Answer(ByVal request As Uri) As Byte()
        If request.AbsolutePath = "/getfile" Then
            Dim name As String = Uri.UnescapeDataString(Mid(request.Query, Len("?file=") + 1))
            If Not Directory.Exists(Path.Combine(updates, name)) Then Return New Byte() {}
            Return Encoding.ASCII.GetBytes(BaseUrl & name & "/" & name & ".zip" & vbCrLf)
        End If
        Dim zipFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".zip")
        System.IO.Compression.ZipFile.CreateFromDirectory(Path.Combine(updates, Path.GetFileNameWithoutExtension(request.AbsolutePath)), zipFile)
        Answer = File.ReadAllBytes(zipFile)
        File.Delete(zipFile)
    End Function

End Module
