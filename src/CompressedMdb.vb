Imports System.IO

''' <summary>
''' Packs the application's Access databases into an LZH archive with the LHA archiver.
''' </summary>
Public Class CompressedMdb

    ''' <summary>
    ''' Packs the .mdb files of the folder above the archive's folder into strArchive, each under its
    ''' bare name. Returns False when the archive was written, True when it wasn't.
    ''' </summary>
    Public Shared Function Compressed_MdbFile(ByVal strArchive As String) As Boolean
        ' The path is a Windows one: its folders are split off by "\" here, not by Path.
        Dim strArchiveFolder As String = strArchive.Substring(0, strArchive.LastIndexOf("\"c))
        Dim strMdbFolder As String = strArchiveFolder.Substring(0, strArchiveFolder.LastIndexOf("\"c))
        Try
            ' Mono turns "\" into "/" in a process's working directory, so env changes to the folder.
            Dim strArguments As String = "-C """ & strMdbFolder & """ lha a """ & Path.GetFullPath(strArchive) & """"
            Dim strMdbFiles As String() = Directory.GetFiles(strMdbFolder, "*.mdb")
            If strMdbFiles.Length = 0 Then
                Return True
            End If
            For Each strMdb As String In strMdbFiles
                strArguments &= " """ & Path.GetFileName(strMdb) & """"
            Next
            Dim objInfo As New ProcessStartInfo("env", strArguments)
            objInfo.UseShellExecute = False
            Using objArchiver As Process = Process.Start(objInfo)
                objArchiver.WaitForExit()
                Return objArchiver.ExitCode <> 0 OrElse Not File.Exists(strArchive)
            End Using
        Catch ex As Exception
            Return True
        End Try
    End Function
End Class
