Imports System.IO

Public Class MapUrlTests
    <Fact>
    Public Sub MapUrlIsTheDefaultOrTheTemplateInMapLocationTxt()
        ' The negative longitude shows that the minus sign is kept in the generated link.
        Dim place As New coordinate(52.3702D, -4.8952D)
        Using window As New MainWindow()
            Assert.Equal("https://maps.google.com/maps?z=1&t=m&q=loc:52.3702+-4.8952", window.Form.getStaticMapURL(place))
        End Using

        ' The template's {LAT} and {LON} markers are replaced with the coordinate's decimal
        ' values.
        Dim template = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "mapLocation.txt")
        File.WriteAllText(template, "https://www.openstreetmap.org/?mlat={LAT}&mlon={LON}")
        Try
            Using window As New MainWindow()
                Assert.Equal("https://www.openstreetmap.org/?mlat=52.3702&mlon=-4.8952", window.Form.getStaticMapURL(place))
            End Using
        Finally
            ' The template is deleted in Finally, so later tests get the default link even when an
            ' assert fails.
            File.Delete(template)
        End Try
    End Sub
End Class
