' Reads an image file's metadata and uses the first GPS directory found to get its decimal
' latitude and longitude. tryReadHeic writes them into a new PhotoInfo through its ByRef argument
' and returns True or False. ExtractGpsCoordinatesFromHeic follows the same lookup but returns one
' string. That string holds either the coordinates or a message. Both functions catch every
' exception themselves.
Imports MetadataExtractor
Imports MetadataExtractor.Formats.Exif

Public Module test

    Public Function tryReadHeic(filename As String, ByRef coordinates As PhotoInfo) As Boolean
        Try
            Dim gpsDirectory = ImageMetadataReader.ReadMetadata(filename) _
                .OfType(Of GpsDirectory)() _
                .FirstOrDefault()

            ' With no GPS directory, execution reaches End Function, so Visual Basic returns the
            ' default Boolean value, False.
            If gpsDirectory IsNot Nothing Then
                ' Any exception thrown while reading the location is caught below and turned into
                ' False.
                Dim latitude = gpsDirectory.GetGeoLocation().Latitude
                Dim longitude = gpsDirectory.GetGeoLocation().Longitude

                Dim latitudeText = gpsDirectory.GetDescription(GpsDirectory.TagLatitude)
                gpsDirectory.GetDescription(GpsDirectory.TagLongitudeRef)
                Dim longitudeText = gpsDirectory.GetDescription(GpsDirectory.TagLongitude)

                ' Not sure as to the need for this check here
                If String.IsNullOrEmpty(latitudeText) OrElse String.IsNullOrEmpty(longitudeText) Then
                    Return False
                End If

                ' fill coordinates struct with data
                coordinates = New PhotoInfo()
                coordinates.FileName = filename
                coordinates.latitude = latitude
                coordinates.longitude = longitude

                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function ExtractGpsCoordinatesFromHeic(filePath As String) As String
        Try
            Dim gpsDirectory = ImageMetadataReader.ReadMetadata(filePath) _
                .OfType(Of GpsDirectory)() _
                .FirstOrDefault()

            If gpsDirectory IsNot Nothing Then
                ' Parse GPS latitude and longitude
                Dim latitude = gpsDirectory.GetGeoLocation().Latitude
                Dim longitude = gpsDirectory.GetGeoLocation().Longitude

                Dim latitudeText = gpsDirectory.GetDescription(GpsDirectory.TagLatitude)
                gpsDirectory.GetDescription(GpsDirectory.TagLongitudeRef)
                Dim longitudeText = gpsDirectory.GetDescription(GpsDirectory.TagLongitude)

                If String.IsNullOrEmpty(latitudeText) OrElse String.IsNullOrEmpty(longitudeText) Then
                    Return "GPS coordinates not found"
                End If

                ' The doubles are turned into text with the current culture, so 51.5 and -0.12
                ' give "51.5 -0.12", or "51,5 -0,12" where a comma is the decimal separator.
                Return latitude & " " & longitude
            Else
                Return "No GPS data found"
            End If
        Catch ex As Exception
            ' Errors come back as text too, so callers can only tell them apart from coordinates
            ' by this "Error:" prefix.
            Return $"Error: {ex.Message}"
        End Try
    End Function

End Module
