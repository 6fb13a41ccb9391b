' Adds and removes a per-user Explorer context-menu verb for a list of file extensions. The
' constructor fixes the verb's key name, and the extensions property reads or replaces the list as
' one pipe-joined string. The enable and disable loops resolve each extension to a ProgId through
' getProgIdForExtension, then write or delete HKCU\Software\Classes\<ProgId>\shell\<verb> and its
' command subkey. Failures are caught for each extension and reported only through the private
' Boolean results, which the public loops discard.
Imports Microsoft.Win32
Imports System.Text

''' <summary>
''' Shell Extension Integration
''' </summary>
Public Class ShellIntegration
    ''' <summary>
    ''' Unique string for this application used to identify this application's
    ''' registry entries
    ''' </summary>
    Dim SHELL_VERB As String

    'List of extensions this application supports
    Dim lstExtensions() As String = {".jpg"}

    Public Property extensions As String
        Get
            Return encodeExtensions()
        End Get
        Set(ByVal strExtensions As String)
            decodeExtensions(strExtensions)
        End Set
    End Property

    Private Sub decodeExtensions(ByVal strExtensions As String)
        ' For example, ".jpg|.png" becomes two entries; an empty string gives one empty entry, so
        ' the list never ends up with zero items.
        lstExtensions = strExtensions.Split("|"c)

    End Sub

    Private Function encodeExtensions() As String
        Dim strExt As New StringBuilder
        For Each strLoop As String In lstExtensions
            strExt.Append(strLoop)
            strExt.Append("|")
        Next
        ' This drops the "|" appended after the last item, so {".jpg", ".png"} encodes as
        ' ".jpg|.png"; because Split always yields at least one element, Length is at least 1
        ' here.
        strExt.Remove(strExt.Length - 1, 1)
        Return strExt.ToString

    End Function

    Public Sub New(ByVal verb As String)
        SHELL_VERB = verb
    End Sub

    ''' <summary>
    ''' Returns the current full path to this application
    ''' </summary>
    Private Function getApplicationPath()
        Dim strTemp As String
        strTemp = Application.ExecutablePath
        ' The quotes keep a path containing spaces as a single token in both the icon value and
        ' the command line.
        Return """" & strTemp & """"
    End Function

    Private Function getApplicationCallingPath()
        ' Explorer substitutes %1 with the clicked item's path, giving a command such as
        ' "C:\App\app.exe" "C:\pics\a.jpg".
        Return getApplicationPath() & " " & Chr(34) & "%1" & Chr(34)
    End Function

    Public Sub enableAllShellExtensions()
        For Each strLoop As String In lstExtensions
            enableShellIntegration(strLoop)
        Next
    End Sub

    Public Sub disableAllShellExtensions()
        For Each strLoop As String In lstExtensions
            disableShellIntegration(strLoop)
        Next
    End Sub

    Private Function enableShellIntegration(ByVal extension As String)
        Dim strProgId As String = getProgIdForExtension(extension)

        ' The word folder, in any case, skips the extension lookup and targets the Folder class,
        ' so the verb also appears on directories.
        If extension.ToUpper = "FOLDER" Then strProgId = "Folder"

        ' Nothing means no ProgId was found, so nothing is written and the result is False.
        If Not strProgId Is Nothing Then
            Try
                Dim reg As Microsoft.Win32.RegistryKey
                reg = My.Computer.Registry.CurrentUser
                ' CreateSubKey opens the key if it exists or creates the whole path, so enabling
                ' again just overwrites the values.
                Using applicationKey As RegistryKey = _
                           reg.CreateSubKey( _
                               String.Format("Software\Classes\{0}\shell\{1}", strProgId, SHELL_VERB))
                    ' The default value is the menu text shown in Explorer, and "icon" shows the
                    ' executable's own icon beside it.
                    applicationKey.SetValue(String.Empty, "Show GPS Location In Browser")
                    applicationKey.SetValue("icon", getApplicationPath())
                End Using

                Using commandKey As RegistryKey = reg.CreateSubKey( _
                    String.Format("Software\Classes\{0}\shell\{1}\command", strProgId, SHELL_VERB))
                    ' The command key's default value is the command line Explorer runs when the
                    ' verb is chosen.
                    commandKey.SetValue(String.Empty, getApplicationCallingPath())
                End Using

            Catch ex As Exception
                Return False
            End Try
        Else
            Return False
        End If
        Return True
    End Function

    Private Function disableShellIntegration(ByVal extension As String) As Boolean
        Dim strProgId As String = getProgIdForExtension(extension)
        If extension.ToUpper = "FOLDER" Then strProgId = "Folder"
        If Not strProgId Is Nothing Then
            Try
                Using verbKey As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(String.Format( _
                "Software\Classes\{0}\shell\{1}", strProgId, SHELL_VERB))
                    ' A missing verb key counts as already removed; returning here also keeps
                    ' DeleteSubKeyTree from being called on a missing key, which would throw.
                    If verbKey Is Nothing Then
                        Return True
                    End If
                End Using

                Dim reg As Microsoft.Win32.RegistryKey
                reg = My.Computer.Registry.CurrentUser
                ' This removes the verb key together with its command subkey.
                reg.DeleteSubKeyTree( _
                    String.Format("Software\Classes\{0}\shell\{1}", strProgId, SHELL_VERB))

                Return True
            Catch ex As Exception

                Return False
            End Try
        End If

        ' It's possible that the ProgId no longer exists. In that case, 
        ' consider the key removed successfully.
        Return True
    End Function

    ''' <summary>
    ''' Returns Nothing when neither key exists, when the HKCR key has no default value, or when any
    ''' exception occurs; the UserChoice ProgId takes precedence.
    ''' </summary>
    Private Function getProgIdForExtension(ByVal extension As String) As String
        ' There's a few different places this info might come from. In order of
        ' usefulness (best ranked at the top):
        '   HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Explorer\FileExts\.ext\UserChoice
        '   HKEY_CLASSES_ROOT\.ext

        Try
            Using explorerFileExtKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey(String.Format( _
               "Software\Microsoft\Windows\CurrentVersion\Explorer\FileExts\{0}\userchoice", extension))

                If explorerFileExtKey Is Nothing Then
                    ' No key. Try the standard one.
                    Using extensionKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.ClassesRoot.OpenSubKey(extension)
                        If extensionKey Is Nothing Then
                            Return Nothing ' Extension doesn't even exist!
                        End If
                        Return extensionKey.GetValue(String.Empty)
                    End Using
                Else
                    ' Registry key names are case-insensitive, so the lowercase "userchoice" still
                    ' matches UserChoice.
                    Return explorerFileExtKey.GetValue("ProgId")
                End If
            End Using

        Catch ex As Exception
            Return Nothing
        End Try
    End Function
End Class
