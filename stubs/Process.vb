' Stand-in for the shell's open (Process.Start of a URL), compiled on builds outside Windows: Mono
' cannot shell-open a URL here, so the target is handed to xdg-open, found on PATH.
Public Class Process
    Public Shared Function Start(fileName As String) As System.Diagnostics.Process
        Return System.Diagnostics.Process.Start("xdg-open", """" & fileName & """")
    End Function
End Class
