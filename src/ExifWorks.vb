Imports MetadataExtractor
Imports MetadataExtractor.Formats.Exif
Imports MetadataExtractor.Formats.Jpeg

''' <summary>
''' Reads a JPEG photo's EXIF values with MetadataExtractor. A value the photo does not hold is
''' Nothing (the Double? members) or the type's default.
''' </summary>
Public Class ExifWorks
    Implements IDisposable

    Public ReadOnly Property DateTimeOriginal As Date
    Public ReadOnly Property Aperture As Double
    Public ReadOnly Property ISO As Short
    Public ReadOnly Property Height As Integer
    Public ReadOnly Property Width As Integer
    Public ReadOnly Property FocalLength As Double
    Public ReadOnly Property equivalentFocalLength As Double
    ''' <summary>The exposure as text, such as "1/320".</summary>
    Public ReadOnly Property ExposureTime As String = String.Empty
    ''' <summary>The GPS image direction in degrees.</summary>
    Public ReadOnly Property direction As Double?
    ''' <summary>South is negative.</summary>
    Public ReadOnly Property Latitude As Double?
    ''' <summary>West is negative.</summary>
    Public ReadOnly Property Longitude As Double?
    ''' <summary>Metres; below sea level (altitude reference 1) is negative.</summary>
    Public ReadOnly Property elevation As Double?
    Public ReadOnly Property EquipmentMaker As String = String.Empty
    Public ReadOnly Property EquipmentModel As String = String.Empty

    ''' <summary>
    ''' Reads the metadata of fileName. Without fastMode the picture is also decoded for its size;
    ''' with it the size comes from the JPEG header.
    ''' </summary>
    Public Sub New(fileName As String, fastMode As Boolean)
        Dim directories = ImageMetadataReader.ReadMetadata(fileName)
        Dim rational As MetadataExtractor.Rational

        Dim ifd0 = directories.OfType(Of ExifIfd0Directory)().FirstOrDefault()
        If ifd0 IsNot Nothing Then
            EquipmentMaker = If(ifd0.GetString(ExifDirectoryBase.TagMake), String.Empty).Trim()
            EquipmentModel = If(ifd0.GetString(ExifDirectoryBase.TagModel), String.Empty).Trim()
        End If

        Dim subIfd = directories.OfType(Of ExifSubIfdDirectory)().FirstOrDefault()
        If subIfd IsNot Nothing Then
            subIfd.TryGetDateTime(ExifDirectoryBase.TagDateTimeOriginal, DateTimeOriginal)
            If subIfd.TryGetRational(ExifDirectoryBase.TagFNumber, rational) Then Aperture = rational.ToDouble()
            If subIfd.TryGetRational(ExifDirectoryBase.TagFocalLength, rational) Then FocalLength = rational.ToDouble()
            If subIfd.TryGetRational(ExifDirectoryBase.TagExposureTime, rational) Then ExposureTime = rational.ToSimpleString(True)
            Dim number As Integer
            If subIfd.TryGetInt32(ExifDirectoryBase.TagIsoEquivalent, number) Then ISO = number
            If subIfd.TryGetInt32(ExifDirectoryBase.Tag35MMFilmEquivFocalLength, number) Then equivalentFocalLength = number
        End If

        Dim gps = directories.OfType(Of GpsDirectory)().FirstOrDefault()
        If gps IsNot Nothing Then
            Dim location = gps.GetGeoLocation()
            If location IsNot Nothing Then
                Latitude = location.Latitude
                Longitude = location.Longitude
            End If
            If gps.TryGetRational(GpsDirectory.TagAltitude, rational) Then
                Dim reference As Integer
                elevation = If(gps.TryGetInt32(GpsDirectory.TagAltitudeRef, reference) AndAlso reference = 1, -rational.ToDouble(), rational.ToDouble())
            End If
            If gps.TryGetRational(GpsDirectory.TagImgDirection, rational) Then direction = rational.ToDouble()
        End If

        If fastMode Then
            Dim jpeg = directories.OfType(Of JpegDirectory)().FirstOrDefault()
            If jpeg IsNot Nothing Then
                Height = jpeg.GetImageHeight()
                Width = jpeg.GetImageWidth()
            End If
        Else
            Using picture = Image.FromFile(fileName)
                Height = picture.Height
                Width = picture.Width
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Nothing stays open: the metadata is read whole in the constructor.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class
