' Starts the program by running the server-save form, and provides a helper that reads one named
' value from a fixed key under the current user's registry hive.
Option Strict Off
Option Explicit On
Imports Microsoft.Win32

Module Module1
    Sub Main()
        Application.Run(New frmServerSave)
    End Sub

    Declare Auto Function GetPrivateProfileString Lib "kernel32" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As UInt32, ByVal lpFileName As String) As UInt32

    ''' <summary>
    ''' Returns an Integer for WebSaveFG and a String for any other name. If the key is absent,
    ''' OpenSubKey yields Nothing and the GetValue call throws. That exception is swallowed, so the
    ''' function returns Nothing.
    ''' </summary>
    Public Function CheckRegistFTP(ByVal ValueName As String) As Object
        Try
            Using CurrentKey As RegistryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\Rhizome\Sara\DRO", False)
                Select Case ValueName
                    Case "WebSaveFG"
                        CheckRegistFTP = CInt(CurrentKey.GetValue(ValueName))
                    Case Else

                        CheckRegistFTP = CStr(CurrentKey.GetValue(ValueName))
                End Select
            End Using
        Catch ex As Exception

        End Try


    End Function
End Module
