''' <summary>
''' A window opened without a command line shows placeholder texts and disabled map and copy
''' commands. Its page is blank in the group box's colour, and no message box appears.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub MainWindowOpensWithNoFileLoaded()
        Using window As New MainWindow()
            With window.Form
                Assert.Equal("no file loaded", .lblStatus.Text)
                Assert.Equal("Open a file or drag/drop a photo over this window.", .lblLatitude.Text)
                Assert.False(.cmdShowOnGoogleMaps.Enabled)
                Assert.False(.mnuCopy.Enabled)
                Assert.Equal("<html><body bgcolor=""" & .GetHtmlColorFromGroupBox(.GroupBox1) & """></body></html>", .webviewer.Text)
            End With
            Assert.Empty(window.Messages)
        End Using
    End Sub
End Class
