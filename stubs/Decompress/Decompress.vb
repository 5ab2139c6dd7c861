' Stand-in for the service's Decompress web method (sara/SaraFtpUploaded.asmx/Decompress), which
' can't be had here. Usage: Decompress.exe FTP_ROOT PORT. It listens on 127.0.0.1:PORT, where
' http_proxy sends the program's request, and unpacks FTP_ROOT/Sara/0001/<UI>/Backup/<FN> into
' that folder with the LHA archiver: 200 when done, 404 when the archive isn't there, 500 when
' unpacking fails.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions

Module Decompress
    Sub Main(ByVal args As String())
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(1)))
        listener.Start()
        Do
            Using client As TcpClient = listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                Dim reader As New StreamReader(stream)
                ' GET http://host/sara/SaraFtpUploaded.asmx/Decompress?UI=<mobile ID>&FN=<archive> HTTP/1.1
                Dim request As String = reader.ReadLine()
                If request Is Nothing Then
                    Continue Do
                End If
                Do While reader.ReadLine() <> ""
                Loop
                Dim folder As String = Path.Combine(args(0), "Sara", "0001", Parameter(request, "UI"), "Backup")
                Dim archive As String = Parameter(request, "FN")
                Dim status As String = "404 Not Found"
                If archive <> "" AndAlso File.Exists(Path.Combine(folder, archive)) Then
                    status = If(Unpack(folder, archive), "200 OK", "500 Internal Server Error")
                End If
                Dim body As String = "<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf & "<string>" & status & "</string>"
                Dim response As Byte() = Encoding.UTF8.GetBytes("HTTP/1.1 " & status & vbCrLf & "Content-Type: text/xml; charset=utf-8" & vbCrLf &
                    "Content-Length: " & Encoding.UTF8.GetByteCount(body) & vbCrLf & "Connection: close" & vbCrLf & vbCrLf & body)
                stream.Write(response, 0, response.Length)
            End Using
        Loop
    End Sub

    Private Function Parameter(ByVal request As String, ByVal name As String) As String
        Return Uri.UnescapeDataString(Regex.Match(request, "[?&]" & name & "=([^&\s]*)").Groups(1).Value)
    End Function

    ' The archiver's exit code says nothing here; an archive it unpacked lists each file as "Melted".
    Private Function Unpack(ByVal folder As String, ByVal archive As String) As Boolean
        Dim info As New ProcessStartInfo("lha", "xf """ & archive & """")
        info.WorkingDirectory = folder
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Try
            Using archiver As Process = Process.Start(info)
                Dim output As String = archiver.StandardOutput.ReadToEnd()
                archiver.WaitForExit()
                Return archiver.ExitCode = 0 AndAlso output.Contains("Melted")
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function
End Module
