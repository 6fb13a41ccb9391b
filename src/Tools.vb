' Shared helpers for the form: an information box that turns literal "\n" sequences into line
' breaks, a clipboard copy that shows a warning instead of throwing, and the executable's folder
' path.
Imports System.IO

Public Class Tools
    Public Shared Sub showMessage(ByVal message As String)
        ' Replace "\n" with line breaks and show message
        message = message.Replace("\n", vbCrLf)
        MessageBox.Show(message, "Photo GPS Extract", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Public Shared Sub copyToClipboard(ByVal text As String)
        Try
            ' A failure here is reported to the user, and the caller is not told.
            Clipboard.SetText(text)
        Catch ex As Exception
            MessageBox.Show("An error occured while setting the clipboard: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Public Shared Function getAppPath() As String
        ' Trimming before appending leaves exactly one trailing separator, even for a root folder
        ' such as "C:\".
        Return Path.GetDirectoryName(Application.ExecutablePath).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
    End Function
End Class
