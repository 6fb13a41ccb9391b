''' <summary>
''' Drives the main form through MainWindow, putting text on the system clipboard and clicking menu
''' items or pressing keys. Paste accepts plain notation and KML, where the coordinates element
''' lists longitude before latitude. Failures show message boxes, which are kept in order.
''' Control.ModifierKeys reads the real keyboard state, so Ctrl is held down with xdotool through X.
''' The loops then pump messages until X reports the change, bounded by deadlines. A right
''' mouse-down on the longitude link opens its context menu, where the value item copies that link's
''' own text. Escape disposes the form.
''' </summary>
Public Class PasteCopyTests
    Private Const kml As String = "<?xml version=""1.0"" encoding=""UTF-8""?><kml xmlns=""http://www.opengis.net/kml/2.2""><Placemark><Point><coordinates>4.8952,52.3702,0</coordinates></Point></Placemark></kml>"

    <Theory>
    <InlineData("49°13'9.12""N 13°22'29.64""E", "49.21920000", "13.37490000", "49.219200 13.374900")>
    <InlineData(kml, "52.37020000", "4.89520000", "52.370200 4.895200")>
    Public Sub PasteReadsCoordinatesFromTheClipboard(text As String, latitude As String, longitude As String, decimalDegrees As String)
        Using window As New MainWindow()
            Clipboard.SetText(text)
            window.Form.mnuPasteCoordinates.PerformClick()
            With window.Form
                Assert.Equal(latitude, .lnkLatitude.Text)
                Assert.Equal(longitude, .lnkLongitude.Text)
                Assert.Equal(decimalDegrees, .mnuCopyDecimalDegrees_.Text)
                Assert.True(.cmdShowOnGoogleMaps.Enabled)
                Assert.True(.mnuCopy.Enabled)
            End With
            Assert.Empty(window.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub PasteReportsClipboardWithoutCoordinates()
        Using window As New MainWindow()
            Clipboard.SetText("no place here")
            window.Press(Keys.Control Or Keys.V)
            Clipboard.Clear()
            window.Press(Keys.Control Or Keys.V)
            Assert.Equal({"The program didn't detect any valid coordinates on the Windows clipboard.", "The clipboard doesn't contain any text"}, window.Messages)
            Assert.False(window.Form.cmdShowOnGoogleMaps.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub CopyPutsEachNotationOnTheClipboard()
        Using window As New MainWindow()
            window.Drop(MainWindow.Photo("amsterdam.jpg"))
            With window.Form
                .mnuCopyDegreesMinutesSeconds_.PerformClick()
                Assert.Equal("52°22'12.72"" N 4°53'42.72"" E", Clipboard.GetText())

                ' With Ctrl held down (a real key press, through X) spaces become commas.
                .Activate()
                System.Diagnostics.Process.Start("xdotool", "keydown ctrl").WaitForExit()
                Dim until = Date.Now.AddSeconds(5)
                While (Control.ModifierKeys And Keys.Control) = 0 AndAlso Date.Now < until
                    Application.DoEvents()
                End While
                .mnuCopyDecimalDegrees_.PerformClick()
                System.Diagnostics.Process.Start("xdotool", "keyup ctrl").WaitForExit()
                Assert.Equal("52.370200,4.895200", Clipboard.GetText())
                While (Control.ModifierKeys And Keys.Control) <> 0 AndAlso Date.Now < until.AddSeconds(5)
                    Application.DoEvents()
                End While

                window.Press(Keys.Control Or Keys.C)
                Assert.Equal("52.3702,4.8952", Clipboard.GetText())

                ' The link label's context menu
                MainWindow.Raise(.lnkLongitude, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
                .mnuCopyValue.PerformClick()
                Assert.Equal("4.895200000", Clipboard.GetText())
                .mnuCopyDegreesDecimalMinutes.PerformClick()
                Assert.Equal("52°22.212' N 4°53.712' E", Clipboard.GetText())
                .mnuCopyCompleteCoordinates.PerformClick()
                Assert.Equal("52.3702,4.8952", Clipboard.GetText())
                .conCopyOptions.Close()
            End With
            Assert.Empty(window.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub EscapeClosesTheWindow()
        Using window As New MainWindow()
            window.Press(Keys.Escape)
            Assert.True(window.Form.IsDisposed)
        End Using
    End Sub
End Class
