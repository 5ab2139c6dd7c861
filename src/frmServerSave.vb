' Sends a backup archive to a server when the form loads. It first checks a registry flag, then
' fills the credentials and mobile ID from decrypted registry values. It names a local .lzh
' archive after the current time, compresses to that path, and uploads the file by FTP into a
' folder for that mobile ID. Finally it asks a web service to decompress the upload. The text
' boxes and label filled in FormInit carry every value CompressSend uses, so FormInit must run
' first.
Imports System.IO
Imports System.Net
Imports System.Text

Public Class frmServerSave

    Private Shared CompressedFiles As CompressedMdb

    Public Sub New()
        MyBase.New()
        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        'InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub

    ''' <summary>
    ''' Returns True when settings could not be read or decrypted, after showing the message, and
    ''' False otherwise. Fields are blanked first, so any value not yet reached when an exception
    ''' occurs stays empty.
    ''' </summary>
    Private Function FormInit() As Boolean
        FormInit = False
        Me.txtAccount.Text = ""
        Me.txtFileName.Text = ""
        Me.txtMobileID.Text = ""
        Me.txtPassword.Text = ""
        Me.txtServerName.Text = ""
        Me.lblLzhName.Text = ""
        Try
            Me.txtAccount.Text = clsConversionCode.DecryptString(CheckRegistFTP("eternal"))
            Me.txtMobileID.Text = clsConversionCode.DecryptString(CheckRegistFTP("nishibu"))
            Me.txtPassword.Text = clsConversionCode.DecryptString(CheckRegistFTP("heaven"))
            Me.txtServerName.Text = clsConversionCode.DecryptString(CheckRegistFTP("possible"))

            ' Parts are not zero-padded, so month 1 with day 12 and month 11 with day 2 both give
            ' the digits 112.
            lblLzhName.Text = CStr(Now.Year) & CStr(Now.Month) & CStr(Now.Day) & CStr(Now.Hour) & CStr(Now.Minute) & ".lzh"
            ' This one full path is used both as the compression target and as the file to upload.
            Me.txtFileName.Text = "C:\SARA2004\SaraFTP\" & lblLzhName.Text

        Catch ex As Exception
            MessageBox.Show("設定が不正です。サンプル社までお問い合わせ下さい。", "沙羅ケータイ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            FormInit = True
        End Try


    End Function

    Private Sub frmServerSave_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A zero flag means the option is not subscribed. The form closes whether or not the user
        ' opens the sign-up page.
        If CheckRegistFTP("WebSaveFG") = "0" Then
            If MessageBox.Show("サラケータイが申し込まれていません。申し込みますか？", "沙羅携帯オプション", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                System.Diagnostics.Process.Start("http://www.vendor.example/sara/m_toiawase.html")
            End If
            Me.Close()
            Exit Sub

        End If
        If FormInit() = True Then
            Me.Close()
            Exit Sub
        End If
        ' With no mobile ID, only the message is shown and nothing is compressed or sent.
        If Me.txtMobileID.Text = "" Then
            MessageBox.Show("ユーザー設定のモバイルID欄に記入されていません。サンプル社から連絡されたモバイルIDを入力後行って下さい。", "モバイルID未入力エラー", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' CompressSend resets this range to 1–10 before any Value is set.
            Me.pbar.Maximum = 50000000
            CompressSend()
        End If
    End Sub

    Private Sub CompressSend()


        Dim objFtp As clsFTP
        ' A True result ends the work and closes the form before any connection is made.
        If CompressedMdb.Compressed_MdbFile(Me.txtFileName.Text) = True Then
            Me.Close()
            Exit Sub
        End If
        pbar.Minimum = 1
        pbar.Maximum = 10
        Try
            objFtp = New clsFTP(txtServerName.Text, "/", txtAccount.Text, txtPassword.Text, 80)
            Cursor.Current = Cursors.WaitCursor

            lblStatus.Text = ""
            pbar.Value = 1

            If objFtp.Login() Then
                pbar.Value = 2
                ' A failed directory change only clears the status, and the upload still goes to
                ' the current remote directory.
                If objFtp.ChangeDirectory("Sara/0001/" & txtMobileID.Text & "/Backup") Then
                    lblStatus.Text = "フォルダに移動しました。"
                    lblStatus.Update()
                Else
                    lblStatus.Text = ""
                    lblStatus.Update()
                End If
                pbar.Value = 4
                objFtp.SetBinaryMode(True)
                pbar.Value = 5

                lblStatus.Text = "ファイルを送信中です。。。。"
                lblStatus.Update()

                objFtp.UploadFile(txtFileName.Text)
                pbar.Value = 9
                ' Moving up one level serves as the post-upload check. If it fails, the form
                ' closes before the decompression request is sent.
                If objFtp.ChangeDirectory("..") Then
                    pbar.Value = 10
                    lblStatus.Text = ""
                    lblStatus.Update()
                    pbar.Visible = False

                Else
                    lblStatus.Text = "失敗しました。"
                    lblStatus.Update()
                    pbar.Visible = False
                    MyBase.Close()
                    Exit Sub
                End If

                ' The request names the upload by mobile ID and the bare archive name, not the
                ' local path.
                Dim myWebRequest As HttpWebRequest = CType(WebRequest.Create("http://www.service.example/sara/SaraFtpUploaded.asmx/Decompress?UI=" & Me.txtMobileID.Text & "&FN=" & Me.lblLzhName.Text), HttpWebRequest)

                Using myWebResponse As HttpWebResponse = CType(myWebRequest.GetResponse(), HttpWebResponse)
                    Dim responseEncode As Encoding = System.Text.Encoding.GetEncoding("euc-jp")
                    Dim recvStream As Stream = myWebResponse.GetResponseStream()
                    Dim streamReader As StreamReader = New StreamReader(recvStream, responseEncode)
                    ' The body is read as EUC-JP but never examined. Reading it without an
                    ' exception is enough to report completion.
                    Dim html As String = streamReader.ReadToEnd()


                    MessageBox.Show("終了しました。", "Webへ保存", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    streamReader.Close()
                End Using
                Cursor.Current = Cursors.Default
                pbar.Visible = False
                MyBase.Close()
            End If


        Catch exFailure As Exception
            ' The message is set just before the form closes, so it is visible only briefly.
            lblStatus.Text = exFailure.Message
            lblStatus.Update()
            MyBase.Close()
        Finally
            ' Closes the FTP connection on both the success and the exception path whenever it is
            ' still open.
            If objFtp.Connected = True Then
                objFtp.CloseConnection()
                Cursor.Current = Cursors.Default
                MyBase.Close()
            End If
        End Try
        ' Reached whenever Login returns False, so the form closes then too.
        MyBase.Close()
    End Sub

End Class
