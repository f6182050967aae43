''' <summary>
''' Gates start-up on a licence dialog and a per-user registry key. Main returns True at once if
''' HKCU\SOFTWARE\ELRALIX exists; otherwise it shows Dialog1 and, only on OK, creates the key with
''' FirstRead set True and CurrentMap set False. The other methods reopen that key writable on each
''' call and close it afterwards.
''' </summary>
Public Class RegistryHandler
    Public Function Accept()
        Dim ans As Integer = Dialog1.ShowDialog()
        Accept = False
        If ans = DialogResult.OK Then
            Accept = True
            Return True 'Return True if OK is selected(LICENSE accepted)
        End If
    End Function

    Public Function Main()
        Main = False
        If Not DoesKeyExist() Then  'Determines whether Key exists
            Main = Accept()
            If Main = True Then
                ' The key must exist before CreateSubKey runs, because OpenSubKey returns Nothing
                ' for a missing key.
                CreateKey("ELRALIX")
                CreateSubKey("FirstRead", True)
                CreateSubKey("CurrentMap", False)
            End If
        Else
            Main = True
        End If
    End Function

    Public Sub CreateKey(ByRef KeyName As String)
        Dim RegKey As Microsoft.Win32.RegistryKey
        Dim RegSubKey As Microsoft.Win32.RegistryKey
        RegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE", True)
        RegSubKey = RegKey.CreateSubKey(KeyName)
        RegKey.Close()
    End Sub


    Public Sub CreateSubKey(ByRef SubKeyName As String, ByVal Boolval As Boolean)
        Dim RegKey As Microsoft.Win32.RegistryKey
        ' Registry key names ignore case, so this is the same key that CreateKey made under
        ' SOFTWARE.
        RegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\ELRALIX", True)
        RegKey.SetValue(SubKeyName, Boolval)
        RegKey.Close()
    End Sub

    Public Function ReadSubKey(ByRef SubKeyName As String)
        Dim bBoolval As Boolean
        Dim RegKey As Microsoft.Win32.RegistryKey
        RegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\ELRALIX", True)
        ' A missing value comes back as Nothing, which converts to False.
        bBoolval = RegKey.GetValue(SubKeyName)
        RegKey.Close()
        Return bBoolval
    End Function

    Public Function WriteSubKey(ByRef SubKeyName As String, ByVal boolval As Boolean)
        Dim bBoolval As Boolean
        Dim RegKey As Microsoft.Win32.RegistryKey
        RegKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\ELRALIX", True)
        RegKey.SetValue(SubKeyName, boolval)
        RegKey.Close()
        Return bBoolval
    End Function

    Public Function DoesKeyExist()
        Dim RBRKey As Microsoft.Win32.RegistryKey
        RBRKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\ELRALIX", True)
        ' Existence is judged only by whether the open succeeded.
        If RBRKey Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function
End Class
