Imports System.IO

''' <summary>
''' Runs the built program under mono with the photo path as its only argument. Standard output is
''' redirected so the map link that the program prints can be read back.
''' </summary>
Public Class CommandLineTests
    <Fact>
    Public Sub PhotoWithPositionOpensItsMapAndExits()
        Dim start As New ProcessStartInfo("mono", $"""{Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "quickPGE.exe")}"" ""{MainWindow.Photo("amsterdam.jpg")}""") With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        Using program = System.Diagnostics.Process.Start(start)
            ' The test waits a minute at most. A program that hangs is killed so that it does not
            ' outlive the test.
            Dim exited = program.WaitForExit(60000)
            If Not exited Then program.Kill()
            Assert.True(exited)
            Dim output = program.StandardOutput.ReadToEnd()
            Assert.Equal(0, program.ExitCode)
            Assert.Equal("https://maps.google.com/maps?z=1&t=m&q=loc:52.3702+4.8952", output.Trim())
        End Using
    End Sub

    <Fact>
    Public Sub PhotoWithoutPositionLeavesTheWindowOpen()
        ' A photo without a position does not make the program exit. The window stays open, and
        ' the label explains why.
        Using window As New MainWindow(MainWindow.Photo("nowhere.jpg"))
            Assert.True(window.Form.Visible)
            Assert.Equal("No valid GPS coordinates", window.Form.lblLatitude.Text)
            Assert.Empty(window.Messages)
        End Using
    End Sub
End Class
