Imports System.IO
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' FTP client for the upload: a control connection to the server, and a passive-mode data
''' connection for each file sent.
''' </summary>
Public Class clsFTP
    ''' <summary>True from a successful login until CloseConnection.</summary>
    Public Connected As Boolean

    Private ReadOnly strServer As String
    Private ReadOnly strRemotePath As String
    Private ReadOnly strUser As String
    Private ReadOnly strPassword As String
    Private ReadOnly intPort As Integer
    Private objControl As TcpClient
    Private objReader As StreamReader
    Private strReply As String

    Public Sub New(ByVal server As String, ByVal remotePath As String, ByVal user As String, ByVal password As String, ByVal port As Integer)
        strServer = server
        strRemotePath = remotePath
        strUser = user
        strPassword = password
        intPort = port
    End Sub

    ''' <summary>
    ''' Logs in and goes to the remote path; raises with the server's reply when it refuses.
    ''' </summary>
    Public Function Login() As Boolean
        objControl = New TcpClient(strServer, intPort)
        objReader = New StreamReader(objControl.GetStream(), Encoding.UTF8)
        If ReadReply() <> 220 Then
            Throw New IOException(strReply)
        End If
        Dim intCode As Integer = SendCommand("USER " & strUser)
        If intCode = 331 Then
            intCode = SendCommand("PASS " & strPassword)
        End If
        If intCode <> 230 Then
            Throw New IOException(strReply)
        End If
        Connected = True
        Return ChangeDirectory(strRemotePath)
    End Function

    Public Function ChangeDirectory(ByVal strDirectory As String) As Boolean
        Return SendCommand("CWD " & strDirectory) = 250
    End Function

    Public Sub SetBinaryMode(ByVal bMode As Boolean)
        If bMode Then
            SendCommand("TYPE I")
        Else
            SendCommand("TYPE A")
        End If
    End Sub

    ''' <summary>
    ''' Sends a local file under its own name, the part of the Windows path after the last "\".
    ''' </summary>
    Public Sub UploadFile(ByVal strFileName As String)
        Using objFile As FileStream = File.OpenRead(strFileName)
            If SendCommand("PASV") <> 227 Then
                Throw New IOException(strReply)
            End If
            ' 227 Entering Passive Mode (h1,h2,h3,h4,p1,p2)
            Dim strAddress As String() = strReply.Split("("c, ")"c)(1).Split(","c)
            Using objData As New TcpClient(String.Join(".", strAddress, 0, 4), CInt(strAddress(4)) * 256 + CInt(strAddress(5)))
                If SendCommand("STOR " & strFileName.Substring(strFileName.LastIndexOf("\"c) + 1)) \ 100 <> 1 Then
                    Throw New IOException(strReply)
                End If
                objFile.CopyTo(objData.GetStream())
            End Using
        End Using
        If ReadReply() <> 226 Then
            Throw New IOException(strReply)
        End If
    End Sub

    Public Sub CloseConnection()
        SendCommand("QUIT")
        objControl.Close()
        Connected = False
    End Sub

    Private Function SendCommand(ByVal strCommand As String) As Integer
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(strCommand & vbCrLf)
        objControl.GetStream().Write(bytes, 0, bytes.Length)
        Return ReadReply()
    End Function

    ''' <summary>
    ''' Reads a whole reply, the last line of a multi-line one, and returns its code.
    ''' </summary>
    Private Function ReadReply() As Integer
        Do
            strReply = objReader.ReadLine()
            If strReply Is Nothing Then
                Throw New IOException("FTP server closed the connection.")
            End If
        Loop Until strReply.Length > 3 AndAlso strReply.Chars(3) = " "c AndAlso IsNumeric(strReply.Substring(0, 3))
        Return CInt(strReply.Substring(0, 3))
    End Function
End Class
