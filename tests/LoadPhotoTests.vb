Imports System.IO

Public Class LoadPhotoTests
    <Fact>
    Public Sub JpegDropShowsItsPositionAndMap()
        ' Without a command line the window starts empty. Drop then raises the form's drag-drop
        ' handler with a single file, as a real drop would.
        Using window As New MainWindow()
            Dim file = MainWindow.Photo("amsterdam.jpg")
            window.Drop(file)
            With window.Form
                Assert.Equal(file, .lblStatus.Text)
                ' Coordinates on the link labels carry nine decimals.
                Assert.Equal("52.370200000", .lnkLatitude.Text)
                Assert.Equal("4.895200000", .lnkLongitude.Text)
                Assert.Equal("12.5 m", .lnkElevation.Text)
                Assert.Contains("bgcolor=""" & .GetHtmlColorFromGroupBox(.GroupBox1) & """", .webviewer.Text)
                Assert.Contains("q=52.3702,4.8952&", .webviewer.Text)
                Assert.Equal("52.370200 4.895200", .mnuCopyDecimalDegrees_.Text)
                ' 0.3702° times 60 is 22.212', so 22' remains and 0.212 times 60 gives 12.72". The
                ' longitude works the same way: 0.8952° times 60 is 53.712', which gives 53' and
                ' 42.72".
                Assert.Equal("52°22'12.72"" N 4°53'42.72"" E", .mnuCopyDegreesMinutesSeconds_.Text)
                Assert.Equal("52°22.212' N 4°53.712' E", .mnuCopyDegreesDecimalMinutes_.Text)
                Assert.True(.cmdShowOnGoogleMaps.Enabled)
                Assert.True(.mnuCopy.Enabled)
            End With
            Assert.Empty(window.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub HeicDropShowsItsPositionWithoutElevation()
        Using window As New MainWindow()
            window.Drop(MainWindow.Photo("paris.heic"))
            With window.Form
                Assert.Equal("48.858400000", .lnkLatitude.Text)
                Assert.Equal("2.294500000", .lnkLongitude.Text)
                ' This HEIC photo holds no altitude, so the elevation label stays empty instead of
                ' showing " m".
                Assert.Equal("", .lnkElevation.Text)
                Assert.Contains("q=48.8584,2.2945&", .webviewer.Text)
                Assert.True(.cmdShowOnGoogleMaps.Enabled)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub FilesThatGiveNoPositionAreReported()
        ' An empty file with a .png extension is refused for its extension. The refusal comes
        ' before its content is ever read.
        Dim png = Path.ChangeExtension(Path.GetTempFileName(), ".png")
        File.WriteAllText(png, "")
        Using window As New MainWindow()
            window.Drop(MainWindow.Photo("missing.jpg"))
            window.Drop(png)
            ' Each refusal shows one message box. MainWindow's timer closes the boxes and keeps
            ' their texts in the order they appeared.
            Assert.Equal({"The file could not be found", "The specified file is not a .JPG file"}, window.Messages)

            window.Drop(MainWindow.Photo("amsterdam.jpg"))
            ' Dropping a photo without a position after one with a position shows that the earlier
            ' coordinates, elevation and map are cleared, not kept.
            window.Drop(MainWindow.Photo("nowhere.jpg"))
            With window.Form
                Assert.Equal("No valid GPS coordinates", .lblLatitude.Text)
                Assert.Equal("", .lnkLatitude.Text)
                Assert.Equal("", .lnkElevation.Text)
                Assert.Equal("<html><body bgcolor=""" & .GetHtmlColorFromGroupBox(.GroupBox1) & """></body></html>", .webviewer.Text)
                Assert.False(.cmdShowOnGoogleMaps.Enabled)
                Assert.False(.mnuCopy.Enabled)
            End With
            ' The successful drop and the drop without a position add no message box, so the count
            ' stays at the two refusals.
            Assert.Equal(2, window.Messages.Count)
        End Using
        File.Delete(png)
    End Sub
End Class
