Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports Microsoft.Win32

' Runs frmServerSave as the program does, in the scratch folder and registry (HOME) that tests/run
' gives it, against the FTP server and Decompress stand-in that stubs/start brings up there.
Public Class frmServerSaveTests
    ''' <summary>
    ''' Tests drive frmServerSave end to end against a local FTP server and the Decompress service.
    ''' The constructor resets the scratch state before each test: archives, the FTP tree, the
    ''' registry key and the database folder. Settings writes registry values that
    ''' clsConversionCode.DecryptString can read back. Run then shows the form, with a timer that
    ''' answers each message box and records its caption. Each test calls Settings before Run and
    ''' asserts on the captions, the status text and the files left under ftproot.
    ''' </summary>
    Private Const FtpAccount As String = "upload", FtpPassword As String = "secret", FtpMobileID As String = "0001234"
    ''' <summary>
    ''' Backup is relative to HOME, which the constructor makes current. It follows the layout
    ''' Decompress unpacks into, FTP_ROOT/Sara/0001/&lt;UI&gt;/Backup, with UI set to FtpMobileID.
    ''' </summary>
    Private ReadOnly Backup As String = Path.Combine("ftproot", "Sara", "0001", FtpMobileID, "Backup")
    Private ReadOnly Captions As New List(Of String)

    Public Sub New()
        ' The scratch folder is HOME; without the ftproot that stubs/start makes there, nothing is touched.
        Directory.SetCurrentDirectory(Environment.GetEnvironmentVariable("HOME"))
        ' Only files are deleted and folders stay, so uploads and unpacked databases from earlier
        ' tests can't satisfy a later assertion.
        For Each strFile As String In Directory.GetFiles(".", "*.lzh").Concat(Directory.GetFiles("ftproot", "*", SearchOption.AllDirectories))
            File.Delete(strFile)
        Next
        ' False makes the delete a no-op when the key is absent.
        Registry.CurrentUser.DeleteSubKeyTree("SOFTWARE\Rhizome", False)
        If Directory.Exists("C:\SARA2004") Then
            Directory.Delete("C:\SARA2004", True)
        End If
        Directory.CreateDirectory("C:\SARA2004")
        ' A 100000-character file makes the packed archive large, and the whole-content comparison
        ' in the web backup test would catch a truncated upload or unpack.
        File.WriteAllText(Path.Combine("C:\SARA2004", "sara.mdb"), New String("s"c, 100000))
        File.WriteAllText(Path.Combine("C:\SARA2004", "option.mdb"), "option")
    End Sub

    ' Writes the settings as a user would: WebSaveFG as it is, the others enciphered.
    Private Shared Sub Settings(ByVal intWebSaveFG As Integer, ByVal strMobileID As String, Optional ByVal strPassword As String = FtpPassword, Optional ByVal strServer As String = "127.0.0.1")
        ' The key and IV match clsConversionCode's, so each value round-trips through
        ' DecryptString. Each value gets a new encryptor that starts from the IV.
        Using objKey As RegistryKey = Registry.CurrentUser.CreateSubKey("SOFTWARE\Rhizome\Sara\DRO"), objAes As Aes = Aes.Create()
            ' WebSaveFG is stored as a plain integer; only the four string values are enciphered.
            objKey.SetValue("WebSaveFG", intWebSaveFG)
            For Each objSetting In New Dictionary(Of String, String) From {{"eternal", FtpAccount}, {"nishibu", strMobileID}, {"heaven", strPassword}, {"possible", strServer}}
                Dim bytes As Byte() = Encoding.UTF8.GetBytes(objSetting.Value)
                Using objEncryptor As ICryptoTransform = objAes.CreateEncryptor(Encoding.ASCII.GetBytes("RhizomeSaraDRO01"), Encoding.ASCII.GetBytes("SaraFtpSettings!"))
                    objKey.SetValue(objSetting.Key, Convert.ToBase64String(objEncryptor.TransformFinalBlock(bytes, 0, bytes.Length)))
                End Using
            Next
        End Using
    End Sub

    ' Runs the form as Sub Main does (or through start itself), answering each message box and noting its caption; returns
    ' the status line the form leaves.
    Private Function Run(ByVal answer As DialogResult, Optional ByVal start As Action = Nothing) As String
        Dim form As New frmServerSave
        ' The label is fetched before the form runs and read once the form has closed.
        Dim status As Control = form.Controls("lblStatus")
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       ' Any visible form other than frmServerSave counts as a
                                       ' message box: its caption is recorded, and setting
                                       ' DialogResult closes it with the test's answer.
                                       Dim objForms As List(Of Form) = Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).ToList()
                                       For Each objForm As Form In objForms
                                           If TypeOf objForm IsNot frmServerSave Then
                                               Captions.Add(objForm.Text)
                                               objForm.DialogResult = answer
                                           ElseIf objForms.Count = 1 AndAlso Captions.Count > 0 Then
                                               ' A form left open after its message is closed, as a user would.
                                               objForm.Close()
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            ' With start given, the form built here is never shown, and the entry point decides
            ' what appears.
            If start Is Nothing Then
                Application.Run(form)
            Else
                start()
            End If
        End Using
        Return status.Text
    End Function

    <Fact>
    Public Sub StartAsksToSubscribeAndClosesWhenWebSaveIsOff()
        Settings(0, FtpMobileID)
        Run(DialogResult.No, Sub() GetType(frmServerSave).Assembly.EntryPoint.Invoke(Nothing, Nothing))
        Assert.Equal({"沙羅携帯オプション"}, Captions)
        Assert.Empty(Directory.GetFiles(".", "*.lzh"))
    End Sub

    <Fact>
    Public Sub WebBackupUnpacksTheDatabasesInTheUsersBackupFolder()
        Settings(1, FtpMobileID)
        ' An empty status line means no step reported an error.
        Assert.Equal("", Run(DialogResult.OK))
        Assert.Equal({"Webへ保存"}, Captions)
        Assert.Equal(File.ReadAllText(Path.Combine("C:\SARA2004", "sara.mdb")), File.ReadAllText(Path.Combine(Backup, "sara.mdb")))
        Assert.Equal("option", File.ReadAllText(Path.Combine(Backup, "option.mdb")))
    End Sub

    <Fact>
    Public Sub BadSettingClosesTheForm()
        Settings(1, FtpMobileID)
        ' This text isn't Base64, so DecryptString raises on it.
        Registry.CurrentUser.OpenSubKey("SOFTWARE\Rhizome\Sara\DRO", True).SetValue("possible", "not cipher text")
        Run(DialogResult.OK)
        Assert.Equal({"沙羅ケータイ"}, Captions)
        Assert.Empty(Directory.GetFiles(".", "*.lzh"))
    End Sub

    <Fact>
    Public Sub MissingMobileIDPacksAndSendsNothing()
        ' PKCS7 pads even an empty string to one 16-byte block, so the stored text is non-empty
        ' yet decrypts to "".
        Settings(1, "")
        Run(DialogResult.OK)
        Assert.Equal({"モバイルID未入力エラー"}, Captions)
        Assert.Empty(Directory.GetFiles(".", "*.lzh"))
    End Sub

    <Fact>
    Public Sub RefusedLoginOrDeadServerShowsTheErrorAndSendsNothing()
        Settings(1, FtpMobileID, "wrong")
        ' Login raises an IOException carrying the server's reply, and a wrong password draws code
        ' 530.
        Assert.StartsWith("530 ", Run(DialogResult.OK))
        Settings(1, FtpMobileID, strServer:="127.0.0.2")
        Assert.Contains("refused", Run(DialogResult.OK))
        Assert.Empty(Captions)
        Assert.Empty(Directory.GetFiles("ftproot", "*", SearchOption.AllDirectories))
    End Sub

    <Fact>
    Public Sub FailedDirectoryChangeStillUploadsAndServiceErrorIsShown()
        ' No folder exists for 0009999, so CWD doesn't return 250 and Login returns False. The
        ' upload still goes ahead into the FTP root, and the service answers 404 because the
        ' archive isn't in that ID's Backup folder.
        Settings(1, "0009999")
        Assert.Contains("404", Run(DialogResult.OK))
        Assert.Empty(Captions)
        Assert.Single(Directory.GetFiles("ftproot", "*.lzh"))
    End Sub

    <Fact>
    Public Sub NoDatabaseSendsNothing()
        ' With the database folder gone, there is no .mdb to pack.
        Directory.Delete("C:\SARA2004", True)
        Settings(1, FtpMobileID)
        ' The form closes before any FTP step, so no error reaches the status line.
        Assert.Equal("", Run(DialogResult.OK))
        Assert.Empty(Directory.GetFiles("ftproot", "*", SearchOption.AllDirectories))
    End Sub
End Class
