''' <summary>
''' Reading a photo stores original values next to the current ones. Edits are tracked per part:
''' location, elevation and direction. Calling restore brings back the originals, such as elevation
''' 12.5, and updateOriginalValues makes the current values the new baseline. PhotoInfo's formats
''' use a typographic apostrophe, unlike coordinate's plain one. A clone carries the fields and
''' originals, so it is equal and unchanged. A fresh read differs from the edited photo. A missing
''' file gives Nothing, while a photo without a position still loads.
''' </summary>
Public Class PhotoInfoTests
    <Fact>
    Public Sub ChangesAreTrackedAndRestored()
        Dim photo = PhotoInfo.readFromFile(MainWindow.Photo("amsterdam.jpg"))
        Assert.False(photo.photoWasChanged())

        photo.latitude = 1
        photo.elevation = Nothing
        Assert.True(photo.locationWasChanged())
        Assert.True(photo.elevationWasChanged())
        Assert.False(photo.directionWasChanged())

        photo.restore()
        Assert.False(photo.photoWasChanged())
        Assert.Equal(12.5, photo.elevation)

        photo.latitude = 1
        photo.updateOriginalValues()
        Assert.False(photo.photoWasChanged())
    End Sub

    <Fact>
    Public Sub FormattingCloneAndEquality()
        Dim photo = PhotoInfo.readFromFile(MainWindow.Photo("amsterdam.jpg"))
        Assert.Equal("52°22’12.72"" N", photo.getFormattedLatitude(1))
        Assert.Equal("4°53.712’ E", photo.getFormattedLongitude(2))
        Assert.Equal("", New PhotoInfo().getFormattedLatitude(0))

        photo.camera = "E-M5"
        photo.focalLength35 = 24
        Dim copy = photo.clone()
        Assert.True(copy.Equals(photo))
        Assert.Equal(photo.latitude, copy.latitude)
        Assert.Equal("E-M5", copy.camera)
        Assert.Equal(24, copy.focalLength35)
        Assert.False(copy.photoWasChanged())
        copy.restore()
        Assert.Equal(photo.latitude, copy.latitude)
        Assert.False(PhotoInfo.readFromFile(MainWindow.Photo("amsterdam.jpg")).Equals(photo))
        Assert.Null(PhotoInfo.readFromFile(MainWindow.Photo("missing.jpg")))
        Assert.False(PhotoInfo.readFromFile(MainWindow.Photo("nowhere.jpg")).hasValidCoordinates())
    End Sub
End Class
