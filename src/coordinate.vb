' Holds a geographic point in decimal degrees, with an optional name and timestamp, and supplies
' great-circle math, text formatting and text parsing for it. distanceTo returns kilometres and is
' the base that speedTo, isOverlap and calc_horizontal_movement build on. getFormattedLatitude and
' getFormattedLongitude pass values to the DMS and DMM helpers, which work on absolute values and
' leave the sign to a hemisphere letter. Parsing enters through tryConverseDual, which tries nine
' regex extractors in a fixed order. Each extractor cleans its own copy of the input, converts the
' matched parts with range checks, and applies N/S/E/W letters only after those checks pass.
Imports System.Globalization
Imports System.Math
Imports System.Text.RegularExpressions

''' <summary>
''' The properties are plain mutable values, and no range is enforced on assignment. Only the
''' parsing paths check the -90..90 and -180..180 ranges.
''' </summary>
Public Class coordinate
    Public Property latitude As Decimal

    Public Property longitude As Decimal

    ''' <summary>
    ''' When no timestamp is given, this keeps the default Date of zero ticks, and hasValidTimestamp
    ''' treats that as unset.
    ''' </summary>
    Public Property timestamp As Date

    Public Property name As String

    ''' <summary>
    ''' Negates the latitude and shifts the longitude by 180 degrees toward the other side, so the
    ''' result stays within -180..180. For example, (49, 13) becomes (-49, -167), and longitude 0
    ''' falls to the Else branch and becomes 180. The result has no name or timestamp.
    ''' </summary>
    Public Function getAntipode() As coordinate
        Dim antipodeLongitude As Decimal = If(longitude > 0, longitude - 180, longitude + 180)
        Return New coordinate With {.latitude = -latitude, .longitude = antipodeLongitude}
    End Function

    ''' <summary>
    ''' Creates a cordinate from string latitude and longitude. Succeeds if points and numbers parse to coordinates, otherwise fails.
    ''' </summary>
    ''' <param name="latitude">Desired point latitude.</param>
    ''' <param name="longitude">Desired point longitude.</param>
    ''' <param name="location">The coordinate to create.</param>
    ''' <returns>If creates a coordinate.</returns>
    Public Overloads Shared Function tryParse(latitude As String, longitude As String, ByRef location As coordinate) As Boolean
        ' The decimal separator is fixed to "." so that parsing does not depend on the current
        ' culture.
        Dim numbFormat As NumberFormatInfo = New NumberFormatInfo() With {.NumberDecimalSeparator = "."}
        Dim lat As Double
        Dim lon As Double
        Dim success As Boolean
        If Double.TryParse(latitude, NumberStyles.Number, numbFormat, lat) AndAlso Double.TryParse(longitude, NumberStyles.Number, numbFormat, lon) Then
            ' The bounds are inclusive, so 90 and -180 are accepted. If the range or parse check
            ' fails, location is left untouched and the result is False.
            If lat >= -90.0 AndAlso lat <= 90.0 AndAlso lon >= -180 AndAlso lon <= 180 Then
                location = New coordinate(lat, lon)
                success = True
            End If
        End If
        Return success
    End Function

    ''' <summary>
    ''' The three-argument forms set only the fields they take. The parameterless constructor is the
    ''' one used by the object initializers in getAntipode, clone and fromString.
    ''' </summary>
    Public Sub New(latitude As Decimal, longitude As Decimal, timestamp As Date)
        Me.latitude = latitude
        Me.longitude = longitude
        Me.timestamp = timestamp
    End Sub

    Public Sub New(latitude As Decimal, longitude As Decimal)
        Me.latitude = latitude
        Me.longitude = longitude
    End Sub

    Public Sub New(name As String, latitude As Decimal, longitude As Decimal)
        Me.name = name
        Me.latitude = latitude
        Me.longitude = longitude
    End Sub

    Public Sub New()
    End Sub

    Public Function hasValidTimestamp() As Boolean
        ' Date's default value has zero ticks, so a coordinate built without a timestamp reports
        ' False here.
        Return timestamp.Ticks > 0
    End Function

    ''' <summary>
    ''' Returns metres per second. The time gap is taken as an absolute value, so argument order
    ''' does not matter. For example, points 1 km apart with timestamps 10 s apart give 1000 / 10 =
    ''' 100.
    ''' </summary>
    Public Function speedTo(coo As coordinate) As Decimal
        Dim timeDifference As TimeSpan
        If timestamp > coo.timestamp Then
            timeDifference = timestamp - coo.timestamp
        Else
            timeDifference = coo.timestamp - timestamp
        End If

        ' distanceTo returns kilometres, so multiplying by 1000 gives metres.
        Dim convertedDistance As Decimal = distanceTo(coo) * 1000
        ' Identical timestamps, including two unset ones, return 0 instead of dividing by zero.
        If timeDifference.TotalMilliseconds = 0 Then Return 0
        Dim speed As Decimal = Convert.ToDecimal(convertedDistance / (timeDifference.TotalMilliseconds / 1000))
        Return speed
    End Function

    ''' <summary>
    ''' Assumes that points are at least size of minimal distance apart,
    ''' Checks to find if any pair of points are too close to each other,
    ''' If points are closer to each other than their minimal distance, it signifies an overlap
    ''' </summary>
    ''' <param name="points">List of points to validate</param>
    ''' <param name="radius">Minimal distance between points</param>
    ''' <returns>True if an overlap is found, otherwise False</returns>
    Public Overloads Shared Function isOverlap(ByVal points As List(Of coordinate), ByVal radius As Decimal) As Boolean
        ' Every ordered pair is compared, so each unordered pair is checked twice, and no early
        ' exit is taken. The threshold is radius * 2: two circles of that radius touch at that
        ' spacing. For example, with radius 0.5 km, points 0.8 km apart give 0.8 < 1.0, which is
        ' an overlap. An empty list or a single point returns False. The same location at two
        ' indices has distance 0, which counts as an overlap whenever radius is positive.
        Dim retVal As Boolean = False
        For PointIndexA As Integer = 0 To points.Count - 1
            For PointIndexB As Integer = 0 To points.Count - 1
                If PointIndexA <> PointIndexB Then
                    If points(PointIndexA).distanceTo(points(PointIndexB)) < radius * 2 AndAlso (PointIndexA <> 0 Or PointIndexB <> 0) Then
                        retVal = True
                    End If
                End If
            Next
        Next
        Return retVal
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        Dim retVal As Boolean = False
        If TypeOf obj Is coordinate Then
            Dim locc As coordinate = DirectCast(obj, coordinate)
            ' All four fields must match, including timestamp and name. VB's string = treats
            ' Nothing and "" as equal.
            retVal = locc.latitude = latitude And locc.longitude = longitude And locc.timestamp.Equals(timestamp) And locc.name = name
        End If
        Return retVal
    End Function

    ''' <summary>
    ''' Copies all four fields into a new instance, so later property changes on either object do
    ''' not affect the other.
    ''' </summary>
    Public Function clone() As coordinate
        Return New coordinate With {.latitude = Me.latitude, .longitude = Me.longitude, .timestamp = Me.timestamp, .name = Me.name}
    End Function

    Public Function getXYstring() As String
        ' No format provider is passed, so the decimal separator follows the current culture. The
        ' ";" between the two values is fixed.
        Return String.Format("{0:0.00000000};{1:0.00000000}", Me.latitude, Me.longitude)
    End Function

    ''' <summary>
    ''' Computes the initial great-circle bearing in degrees from this point toward coo. Atan2
    ''' yields a value in -180..180, and adding 360 then taking Mod 360 maps it to 0..&lt;360, so
    ''' -90 becomes 270. For example, from (0,0) to (0,1), y = sin(1°) and x = 0, so Atan2 gives 90,
    ''' which means due east.
    ''' </summary>
    Function calcBearingWith(coo As coordinate) As Decimal
        Dim dLat As Double = Convert.ToDouble(Me.latitude) * (Math.PI / 180)
        Dim dLon As Double = Convert.ToDouble(Me.longitude) * (Math.PI / 180)
        Dim dLat2 As Double = Convert.ToDouble(coo.latitude) * (Math.PI / 180)
        Dim dLon2 As Double = Convert.ToDouble(coo.longitude) * (Math.PI / 180)

        Dim y As Double = Sin(dLon2 - dLon) * Cos(dLat2)
        Dim x As Double = Cos(dLat) * Sin(dLat2) - Sin(dLat) * Cos(dLat2) * Cos(dLon2 - dLon)

        Dim result As Double = Math.Atan2(y, x) * 180 / Math.PI
        Dim Bearing As Double = (result + 360) Mod 360
        Return Bearing
    End Function

    ''' <summary>
    ''' Uses the haversine formula with radius R in kilometres. The radian intermediates are held as
    ''' Decimal and converted back to Double for the trig calls. For example, (0,0) to (0,1) gives a
    ''' haversine of sin²(0.5°) ≈ 7.615e-5 and an angle of about 0.017453 rad, so the distance is
    ''' about 111.29 km. A Nothing argument returns 0.
    ''' </summary>
    Public Function distanceTo(locc As coordinate) As Decimal
        If locc Is Nothing Then
            Return 0
        Else
            Dim R As Decimal = 6376.5D
            Dim dLat As Decimal = Convert.ToDouble(Me.latitude) * (Math.PI / 180)
            Dim dLon As Decimal = Convert.ToDouble(Me.longitude) * (Math.PI / 180)
            Dim dLat2 As Decimal = Convert.ToDouble(locc.latitude) * (Math.PI / 180)
            Dim dLon2 As Decimal = Convert.ToDouble(locc.longitude) * (Math.PI / 180)

            Dim LonDif As Decimal = dLon2 - dLon

            Dim dLatDif As Decimal

            dLatDif = dLat2 - dLat

            ' This is the haversine term: sin² of half the latitude difference, plus the product
            ' of both cosines times sin² of half the longitude difference.
            Dim haversine As Decimal = (Pow(Sin(Convert.ToDouble(dLatDif) / 2), 2)) + (Cos(dLat) * Cos(dLat2) * (Pow(Sin(Convert.ToDouble(LonDif) / 2), 2)))
            ' Converts the haversine value back to a central angle in radians. Multiplying that
            ' angle by R gives the arc length.
            Dim angularDistance As Decimal = 2 * Asin(Sqrt(Convert.ToDouble(haversine)))
            Return R * angularDistance
        End If
    End Function

    ''' <summary>
    ''' Returns a coordinate point from string values
    ''' </summary>
    ''' <param name="latitude">Point latitude to convert</param>
    ''' <param name="longitude">Point longitude to convert</param>
    ''' <returns>Coordinate point, returns null on failure</returns>
    Public Overloads Shared Function fromString(ByVal latitude As String, ByVal longitude As String) As coordinate
        ' Double.TryParse is called without a provider here, so the current culture's separator
        ' applies, unlike tryParse. No range check is made. And evaluates both parses even when
        ' the first fails.
        Dim lat As Double
        Dim lon As Double
        Dim locc As coordinate
        If Double.TryParse(latitude, lat) And Double.TryParse(longitude, lon) Then
            locc = New coordinate() With {.latitude = lat, .longitude = lon}
            Return locc
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Converts a distance in kilometres into degrees of longitude at this point's latitude. It
    ''' measures the length of one degree east along the same latitude and divides by it. At the
    ''' equator that degree is about 111.29 km, so 11.129 km gives 0.1.
    ''' </summary>
    Public Function calc_horizontal_movement(ByVal distance As Decimal) As Decimal
        Dim pt1 As New coordinate(Me.latitude, Me.longitude + 1)
        Dim degreeLength As Decimal = pt1.distanceTo(Me)
        Return distance / degreeLength
    End Function

    Public Function calc_vertical_movement(ByVal desiredDistance As Decimal) As Decimal
        ' Uses a fixed 111 km per degree of latitude, so 55.5 km gives 0.5 degrees.
        Dim movy As Decimal = desiredDistance / 111
        Return movy
    End Function

#Region "DD,DMS,DMM"
    ''' <summary>
    ''' Returns a string representation of a coordinate in a DDMMSS format
    ''' </summary>
    ''' <returns>String representation of coordinate object.</returns>
    Public Function degreesToDegreesMinutesSeconds(ByVal DecimalDegrees As Decimal) As String
        Dim numbFormat As NumberFormatInfo = New NumberFormatInfo()
        numbFormat.NumberDecimalSeparator = "."
        Dim degreesSymbol As String = "°"
        Dim minutesSymbol As String = "'"
        Dim secondsSymbol As String = """"
        Dim Degrees As Decimal = Truncate(Abs(DecimalDegrees))
        Dim decimalMinutes As Decimal = (Abs(DecimalDegrees) - Degrees) * 60
        Dim Minutes As Decimal = Truncate(decimalMinutes)
        Dim Seconds As Decimal = (decimalMinutes - Minutes) * 60
        Return String.Format(numbFormat, "{0}{1}{2}{3}{4:0.00}{5}", Degrees, degreesSymbol, Minutes, minutesSymbol, Seconds, secondsSymbol)
    End Function

    ''' <summary>
    ''' Returns a string representation of a coordinate in a DDMMM format
    ''' </summary>
    ''' <returns>String representation of coordinate object.</returns>
    Public Function degreesToDegreesDecimalMinutes(ByVal DecimalDegrees As Decimal) As String
        Dim numbFormat As NumberFormatInfo = New NumberFormatInfo()
        numbFormat.NumberDecimalSeparator = "."
        Dim degreesSymbol As String = "°"
        Dim minutesSymbol As String = "'"
        Dim Degrees As Decimal = Truncate(Abs(DecimalDegrees))
        Dim decimalMinutes As Decimal = (Abs(DecimalDegrees) - Truncate(Abs(DecimalDegrees))) * 60
        Return String.Format(numbFormat, "{0}{1}{2:0.000}{3}", Degrees, degreesSymbol, decimalMinutes, minutesSymbol)
    End Function
#End Region

#Region "getFormattedLatitude, getFormattedLongitude"

    ''' <summary>
    ''' Gets the formatted string representation of the latitude.
    ''' </summary>
    ''' <param name="selectedFormat">Format to return, 0 = HD, 1 = DMS, 2 = DMM</param>
    ''' <returns>String representation of the latitude in a specific format.</returns>
    Function getFormattedLatitude(ByVal selectedFormat As Integer, Optional ByVal HD As Boolean = False) As String
        Dim numbFormat As NumberFormatInfo = New NumberFormatInfo()
        numbFormat.NumberDecimalSeparator = "."
        Dim letter As String
        If latitude < 0 Then letter = "S" Else letter = "N"
        Select Case selectedFormat
            Case 0
                If HD Then
                    Return String.Format("{0}", Me.latitude)
                ElseIf HD Then
                    Return String.Format(numbFormat, "{0:0.00000000000000}", Me.latitude)
                Else
                    Return String.Format(numbFormat, "{0:0.000000}", Me.latitude)
                End If
            Case 1
                Return String.Format("{0} {1}", degreesToDegreesMinutesSeconds(latitude), letter)
            Case 2
                Return String.Format(numbFormat, "{0} {1}", degreesToDegreesDecimalMinutes(latitude), letter)
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Gets the formatted string representation of the longitude.
    ''' </summary>
    ''' <param name="selectedFormat">Format to return, 0 = HD, 1 = DMS, 2 = DMM</param>
    ''' <returns>String representation of the longitude in a specific format.</returns>
    Function getFormattedLongitude(ByVal selectedFormat As Integer, Optional ByVal HD As Boolean = False) As String
        Dim numbFormat As NumberFormatInfo = New NumberFormatInfo()
        numbFormat.NumberDecimalSeparator = "."
        Dim letter As String
        If longitude < 0 Then letter = "W" Else letter = "E"
        Select Case selectedFormat
            Case 0
                If HD Then
                    Return String.Format("{0}", Me.longitude)
                ElseIf HD Then
                    Return String.Format(numbFormat, "{0:0.00000000000000}", Me.longitude)
                Else
                    Return String.Format(numbFormat, "{0:0.000000}", Me.longitude)
                End If
            Case 1
                Return String.Format("{0} {1}", degreesToDegreesMinutesSeconds(longitude), letter)
            Case 2
                Return String.Format("{0} {1}", degreesToDegreesDecimalMinutes(longitude), letter)
            Case Else
                Return String.Empty
        End Select
    End Function
#End Region

    Public Overrides Function ToString() As String
        ' Produces "lat,lon" with a "." decimal separator, for example "49.228023,13.375227". The
        ' comma between the values is safe only because the decimal separator is fixed.
        Return String.Format(New NumberFormatInfo() With {.NumberDecimalSeparator = "."}, "{0},{1}", Me.latitude, Me.longitude)
    End Function

    ''' <summary>
    ''' Accepts a letter before each part, for example N49°13'9.12" E13°22'29.64". The degree,
    ''' minute and second symbols are all optional. The digits are unsigned, so the sign comes only
    ''' from the letter. The input 49°13'9.12" N-first example converts to 49 + 13/60 + 9.12/3600 =
    ''' 49.2192.
    ''' </summary>
    Private Shared Function tryExtractHourMinutesSecondsLettersBefore(ByVal value As String, ByRef latitude As Decimal, ByRef longitude As Decimal) As Boolean
        ' value is passed ByVal, so this cleaning changes only the local copy, and each extractor
        ' in tryConverseDual cleans the original again. Uppercasing lets lowercase n/s/e/w match
        ' the letter groups.
        cleanValueReference(value)
        'N49°13'9.12" E13°22'29.64"
        Dim hourMinutesSecondsLetterRegex As New Regex("^(?<latLetter>[NS])[ ]*(?<latitudeDegrees>[0-9]+)[ ]*[°]?[ ]*(?<latitudeMinutes>[0-9]+)[ ]*[\']?[ ]*(?<latitudeSeconds>[0-9]+(\.[0-9]+)?)[ ]*[""]?[ ]*[ ]*[;\,]?[ ]*(?<lonLetter>[EW])[ ]*(?<longitudeDegrees>[0-9]+)[ ]*[°]?[ ]*(?<longitudeMinutes>[0-9]+)[ ]*[\']?[ ]*(?<longitudeSeconds>[0-9]+(\.[0-9]+)?)[ ]*[""]?[ ]*$")
        Dim hms As Match = hourMinutesSecondsLetterRegex.Match(value)
        If hms.Success Then
            Dim latitudeDegrees As String = hms.Groups("latitudeDegrees").ToString
            Dim latitudeMinutes As String = hms.Groups("latitudeMinutes").ToString
            Dim latitudeSeconds As String = hms.Groups("latitudeSeconds").ToString
            Dim longitudeDegrees As String = hms.Groups("longitudeDegrees").ToString
            Dim longitudeMinutes As String = hms.Groups("longitudeMinutes").ToString
            Dim longitudeSeconds As String = hms.Groups("longitudeSeconds").ToString
            Dim latitudeLetter As String = hms.Groups("latLetter").ToString
            Dim longitudeLetter As String = hms.Groups("lonLetter").ToString
            If tryConvertLatitudeDegreesMinutesSeconds(latitudeDegrees, latitudeMinutes, latitudeSeconds, latitude) AndAlso tryConvertLongitudeDegreesMinutesSeconds(longitudeDegrees, longitudeMinutes, longitudeSeconds, longitude) Then
                ' The letters are applied only after both parts pass the range checks on their
                ' unsigned values. An S or W then negates the result.
                correctLatitudeLetter(latitudeLetter, latitude)
                correctLongitudeLetter(longitudeLetter, longitude)
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Same as the letters-before form, but each hemisphere letter follows its seconds value.
    ''' </summary>
    Private Shared Function tryExtractHourMinutesSecondsLettersAfter(ByVal value As String, ByRef latitude As Decimal, ByRef longitude As Decimal) As Boolean
        cleanValueReference(value)
        '49°13'9.12"N 13°22'29.64"E
        Dim hourMinutesSecondsLetterRegex As New Regex("^(?<latitudeDegrees>[0-9]+)[ ]*[°]?[ ]*(?<latitudeMinutes>[0-9]+)[ ]*[\']?[ ]*(?<latitudeSeconds>[0-9]+(\.[0-9]+)?)[ ]*[""]?[ ]*(?<latLetter>[NS])[ ]*[;\,]?[ ]*(?<longitudeDegrees>[0-9]+)[ ]*[°]?[ ]*(?<longitudeMinutes>[0-9]+)[ ]*[\']?[ ]*(?<longitudeSeconds>[0-9]+(\.[0-9]+)?)[ ]*[""]?[ ]*(?<lonLetter>[EW])[ ]*$")
        Dim hms As Match = hourMinutesSecondsLetterRegex.Match(value)
        If hms.Success Then
            Dim latitudeDegrees As String = hms.Groups("latitudeDegrees").ToString
            Dim latitudeMinutes As String = hms.Groups("latitudeMinutes").ToString
            Dim latitudeSeconds As String = hms.Groups("latitudeSeconds").ToString
            Dim longitudeDegrees As String = hms.Groups("longitudeDegrees").ToString
            Dim longitudeMinutes As String = hms.Groups("longitudeMinutes").ToString
            Dim longitudeSeconds As String = hms.Groups("longitudeSeconds").ToString
            Dim latitudeLetter As String = hms.Groups("latLetter").ToString
            Dim longitudeLetter As String = hms.Groups("lonLetter").ToString
            If tryConvertLatitudeDegreesMinutesSeconds(latitudeDegrees, latitudeMinutes, latitudeSeconds, latitude) AndAlso tryConvertLongitudeDegreesMinutesSeconds(longitudeDegrees, longitudeMinutes, longitudeSeconds, longitude) Then
                correctLatitudeLetter(latitudeLetter, latitude)
                correctLongitudeLetter(longitudeLetter, longitude)
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Has no letters; instead the degree groups accept a leading "-". The space or ";" between
    ''' latitude and longitude is optional.
    ''' </summary>
    Private Shared Function tryExtractHourMinutesSeconds(ByVal value As String, ByRef latitude As Decimal, ByRef longitude As Decimal) As Boolean
        cleanValueReference(value)
        '49°13'9.12" 13°22'29.64"
        Dim hourMinutesSecondsRegex As New Regex("^(?<latitudeDegrees>[\-]?[0-9]+)[ ]*[°]?[ ]*(?<latitudeMinutes>[0-9]+)[ ]*[\']?[ ]*(?<latitudeSeconds>[0-9]+(\.[0-9]+)?)[ ]*[""]?[ ]*[ ]*[;\,]?[ ]*(?<longitudeDegrees>[\-]?[0-9]+)[ ]*[°]?[ ]*(?<longitudeMinutes>[0-9]+)[ ]*[\']?[ ]*(?<longitudeSeconds>[0-9]+(\.[0-9]+)?)[ ]*[""]?[ ]*$")
        Dim hms As Match = hourMinutesSecondsRegex.Match(value)
        If hms.Success Then
            Dim latitudeDegrees As String = hms.Groups("latitudeDegrees").ToString
            Dim latitudeMinutes As String = hms.Groups("latitudeMinutes").ToString
            Dim latitudeSeconds As String = hms.Groups("latitudeSeconds").ToString
            Dim longitudeDegrees As String = hms.Groups("longitudeDegrees").ToString
            Dim longitudeMinutes As String = hms.Groups("longitudeMinutes").ToString
            Dim longitudeSeconds As String = hms.Groups("longitudeSeconds").ToString
            If tryConvertLatitudeDegreesMinutesSeconds(latitudeDegrees, latitudeMinutes, latitudeSeconds, latitude) AndAlso tryConvertLongitudeDegreesMinutesSeconds(longitudeDegrees, longitudeMinutes, longitudeSeconds, longitude) Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Degrees and decimal minutes with no seconds. At least one space must separate degrees from
    ''' minutes. For example, 49° 13.456 gives 49 + 13.456/60 ≈ 49.224267.
    ''' </summary>
    Private Shared Function tryExtractHourMinutes(ByVal value As String, ByRef latitude As Decimal, ByRef longitude As Decimal) As Boolean
        cleanValueReference(value)
        '49° 13.456 13° 22.123
        Dim hourMinutesRegex As New Regex("^(?<latitudeDegrees>[\-]?[0-9]+)[°]?[ ]+(?<latitudeMinutes>[0-9]+(\.[0-9]+)?)[ ]*[']?[ ]*[;\,]?[ ]*(?<longitudeDegrees>[\-]?[0-9]+)[°]?[ ]+(?<longitudeMinutes>[0-9]+(\.[0-9]+)?)[ ]*[']?$")
        Dim hm As Match = hourMinutesRegex.Match(value)
        If hm.Success Then
            Dim latitudeDegrees As String = hm.Groups("latitudeDegrees").ToString
            Dim latitudeMinutes As String = hm.Groups("latitudeMinutes").ToString
            Dim longitudeDegrees As String = hm.Groups("longitudeDegrees").ToString
            Dim longitudeMinutes As String = hm.Groups("longitudeMinutes").ToString
            ' The literal 0 is passed to a String parameter and converts to "0", which parses to
            ' zero seconds.
            If tryConvertLatitudeDegreesMinutesSeconds(latitudeDegrees, latitudeMinutes, 0, latitude) AndAlso tryConvertLongitudeDegreesMinutesSeconds(longitudeDegrees, longitudeMinutes, 0, longitude) Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Degrees-and-minutes form with leading letters. It still requires a space between degrees and
    ''' minutes, and allows leading zeros such as E013.
    ''' </summary>
    Private Shared Function tryExtractHourMinutesLettersBefore(ByVal value As String, ByRef latitude As Decimal, ByRef longitude As Decimal) As Boolean
        cleanValueReference(value)
        'N49° 13.456 E013° 22.123
        Dim hourMinutesLetterRegex As New Regex("^(?<latLetter>[NS])[ ]*(?<latitudeDegrees>[\-]?[0-9]+)[°]?[ ]+(?<latitudeMinutes>[0-9]+(\.[0-9]+)?)[ ]*[']?[ ]*[;\,]?[ ]*(?<lonLetter>[EW])[ ]*(?<longitudeDegrees>[\-]?[0-9]+)[°]?[ ]+(?<longitudeMinutes>[0-9]+(\.[0-9]+)?)[ ]*[']?$")
        Dim hm As Match = hourMinutesLetterRegex.Match(value)
        If hm.Success Then
            Dim latitudeDegrees As String = hm.Groups("latitudeDegrees").ToString
            Dim latitudeMinutes As String = hm.Groups("latitudeMinutes").ToString
            Dim longitudeDegrees As String = hm.Groups("longitudeDegrees").ToString
            Dim longitudeMinutes As String = hm.Groups("longitudeMinutes").ToString
            Dim latitudeLetter As String = hm.Groups("latLetter").ToString
            Dim longitudeLetter As String = hm.Groups("lonLetter").ToString
            If tryConvertLatitudeDegreesMinutesSeconds(latitudeDegrees, latitudeMinutes, 0, latitude) AndAlso tryConvertLongitudeDegreesMinutesSeconds(longitudeDegrees, longitudeMinutes, 0, longitude) Then
                correctLatitudeLetter(latitudeLetter, latitude)
                correctLongitudeLetter(longitudeLetter, longitude)
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Degrees-and-minutes form with trailing letters. Unlike the other two DM patterns, the space
    ''' between degrees and minutes is optional here.
    ''' </summary>
    Private Shared Function tryExtractHourMinutesLettersAfter(ByVal value As String, ByRef latitude As Decimal, ByRef longitude As Decimal) As Boolean
        cleanValueReference(value)
        '49°13.456N 013°22.123E
        Dim hourMinutesLetterRegex As New Regex("^(?<latitudeDegrees>[\-]?[0-9]+)[°]?[ ]*(?<latitudeMinutes>[0-9]+(\.[0-9]+)?)[ ]*[']?[ ]*[;\,]?[ ]*(?<latLetter>[NS])[ ]*(?<longitudeDegrees>[\-]?[0-9]+)[°]?[ ]*(?<longitudeMinutes>[0-9]+(\.[0-9]+)?)[ ]*[']?[ ]*(?<lonLetter>[EW])[ ]*$")
        Dim hm As Match = hourMinutesLetterRegex.Match(value)
        If hm.Success Then
            Dim latitudeDegrees As String = hm.Groups("latitudeDegrees").ToString
            Dim latitudeMinutes As String = hm.Groups("latitudeMinutes").ToString
            Dim longitudeDegrees As String = hm.Groups("longitudeDegrees").ToString
            Dim longitudeMinutes As String = hm.Groups("longitudeMinutes").ToString
            Dim latitudeLetter As String = hm.Groups("latLetter").ToString
            Dim longitudeLetter As String = hm.Groups("lonLetter").ToString
            If tryConvertLatitudeDegreesMinutesSeconds(latitudeDegrees, latitudeMinutes, 0, latitude) AndAlso tryConvertLongitudeDegreesMinutesSeconds(longitudeDegrees, longitudeMinutes, 0, longitude) Then
                correctLatitudeLetter(latitudeLetter, latitude)
                correctLongitudeLetter(longitudeLetter, longitude)
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Parses the three text parts, then folds them into decimal degrees. It succeeds only if every
    ''' part parses, minutes are below 60, and the result lies within -90..90. On failure, latitude
    ''' may already hold a converted value.
    ''' </summary>
    Private Shared Function tryConvertLatitudeDegreesMinutesSeconds(ByVal latitudeDegrees As String, ByVal latitudeMinutes As String, ByVal latitudeSeconds As String, ByRef latitude As Decimal) As Boolean
        Dim latDeg, latMin, latSec As Decimal
        Dim isValid As Boolean
        If tryParseDecimalDP(latitudeDegrees, latDeg) AndAlso tryParseDecimalDP(latitudeMinutes, latMin) AndAlso tryParseDecimalDP(latitudeSeconds, latSec) Then
            latitude = convertDegreesMinutesSeconds(latDeg, latMin, latSec, isValid)
            ' A parsed -0 loses its sign, so the minus is taken from the text.
            If latitudeDegrees.StartsWith("-") Then latitude = -Math.Abs(latitude)
            Return isValid AndAlso isValidLatitude(latitude)
        End If
        Return False
    End Function
    ''' <summary>
    ''' Longitude counterpart of the latitude converter. It keeps the same sign rule and checks
    ''' -180..180.
    ''' </summary>
    Private Shared Function tryConvertLongitudeDegreesMinutesSeconds(ByVal longitudeDegrees As String, ByVal longitudeMinutes As String, ByVal longitudeSeconds As String, ByRef longitude As Decimal) As Boolean
        Dim lonDeg, lonMin, lonSec As Decimal
        Dim isValid As Boolean
        If tryParseDecimalDP(longitudeDegrees, lonDeg) AndAlso tryParseDecimalDP(longitudeMinutes, lonMin) AndAlso tryParseDecimalDP(longitudeSeconds, lonSec) Then
            longitude = convertDegreesMinutesSeconds(lonDeg, lonMin, lonSec, isValid)
            If longitudeDegrees.StartsWith("-") Then longitude = -Math.Abs(longitude)
            Return isValid AndAlso isValidLongitude(longitude)
        End If
        Return False
    End Function


    ''' <summary>
    ''' ByRef rewrites the caller's variable. In tryParseDecimalDP that variable is its own ByVal
    ''' copy.
    ''' </summary>
    Private Shared Sub alwaysDecimalPoint(ByRef sValue As String)
        sValue = sValue.Replace(",", ".")
    End Sub
    ''' <summary>
    ''' Accepts either "," or "." as the decimal mark by normalising to "." before parsing with a
    ''' fixed "." format. NumberStyles.Number also allows a leading sign and surrounding whitespace.
    ''' </summary>
    Private Shared Function tryParseDecimalDP(ByVal sValue As String, ByRef value As Decimal) As Boolean
        Dim numbFormat As NumberFormatInfo = New NumberFormatInfo()
        numbFormat.NumberDecimalSeparator = "."
        alwaysDecimalPoint(sValue)
        Return Decimal.TryParse(sValue, NumberStyles.Number, numbFormat, value)
    End Function
    ''' <summary>
    ''' AndAlso runs the range check only after a successful parse. On False, latitude may hold an
    ''' out-of-range parsed value.
    ''' </summary>
    Private Shared Function tryParseLatitude(ByVal sLatitude As String, ByRef latitude As Decimal) As Boolean
        Return tryParseDecimalDP(sLatitude, latitude) AndAlso isValidLatitude(latitude)
    End Function
    Private Shared Function tryParseLongitude(ByVal sLongitude As String, ByRef longitude As Decimal) As Boolean
        Return tryParseDecimalDP(sLongitude, longitude) AndAlso isValidLongitude(longitude)
    End Function

    ''' <summary>
    ''' Replacing "," with "." means the regexes see only dots, both in numbers and where a comma
    ''' separator was typed. Tabs become spaces so that the "[ ]" parts of the patterns match them.
    ''' </summary>
    Private Shared Sub cleanValueReference(ByRef value As String)
        value = value.Trim.ToUpper()
        value = value.Replace(",", ".")
        value = value.Replace(vbTab, " ")
    End Sub

#Region "tryExtractDefaultCoordinates"
    ''' <summary>
    ''' Plain signed decimal degrees, with an optional degree sign and a space or ";" separator. An
    ''' optional trailing ";number" field is matched and ignored. Each value is range-checked
    ''' separately.
    ''' </summary>
    Private Shared Function TryExtractDefaultCoordinates(ByVal value As String, ByRef latitude As Decimal, ByRef longitude As Decimal) As Boolean
        cleanValueReference(value)
        'Default Scheme 49.228023; 13.375227;10
        Dim defaultRegex As New Regex("^(?<latitude>[\-]?[0-9]+(\.[0-9]+)?)[ ]*[°]?[ ]*[;\,]?[ ]*(?<longitude>[\-]?[0-9]+(\.[0-9]+)?)[ ]*[°]?(;\-?[0-9]+(\.[0-9]+)?)?$")
        Dim pgm As Match = defaultRegex.Match(value)
        If pgm.Success Then
            Dim strLatitude As String = pgm.Groups("latitude").ToString()
            Dim strLongitude As String = pgm.Groups("longitude").ToString()
            Return tryParseLatitude(strLatitude, latitude) AndAlso tryParseLongitude(strLongitude, longitude)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Decimal degrees with a leading N/S and E/W. The range is checked on the parsed value before
    ''' the letter sets the sign.
    ''' </summary>
    Private Shared Function TryExtractDefaultCoordinatesLettersBefore(ByVal value As String, ByRef latitude As Decimal, ByRef longitude As Decimal) As Boolean
        cleanValueReference(value)
        Dim latitudeLongitudeLetters As New Regex("^(?<latLetter>[NS])[ ]*(?<latitude>[[0-9]+(\.[0-9]+)?)[ ]*[°]?[ ]*[;\,]?[ ]*(?<lonLetter>[EW])[ ]*(?<longitude>[\-]?[0-9]+(\.[0-9]+)?)[ ]*[°]?$")
        Dim pgm As Match = latitudeLongitudeLetters.Match(value)
        If pgm.Success Then
            Dim latString As String = pgm.Groups("latitude").ToString
            Dim lonString As String = pgm.Groups("longitude").ToString
            Dim latLetter As String = pgm.Groups("latLetter").ToString
            Dim lonLetter As String = pgm.Groups("lonLetter").ToString
            If tryParseLatitude(latString, latitude) AndAlso tryParseLongitude(lonString, longitude) Then
                correctLatitudeLetter(latLetter, latitude)
                correctLongitudeLetter(lonLetter, longitude)
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Only "S" negates. Any other letter, including N, leaves the value as parsed. The input is
    ''' already uppercased by cleanValueReference.
    ''' </summary>
    Private Shared Sub correctLatitudeLetter(ByVal letter As String, ByRef latitude As Decimal)
        If letter = "S" Then
            latitude = -latitude
        End If
    End Sub
    Private Shared Sub correctLongitudeLetter(ByVal letter As String, ByRef longitude As Decimal)
        If letter = "W" Then
            longitude = -longitude
        End If
    End Sub
    ''' <summary>
    ''' Decimal degrees with trailing letters. Spaces and a degree sign may sit between each number
    ''' and its letter.
    ''' </summary>
    Private Shared Function TryExtractDefaultCoordinatesLettersAfter(ByVal value As String, ByRef latitude As Decimal, ByRef longitude As Decimal) As Boolean
        cleanValueReference(value)
        Dim latitudeLongitudeLetters As New Regex("^(?<latitude>[[0-9]+(\.[0-9]+)?)[ ]*[°]?(?<latLetter>[NS])[ ]*[ ]*[;\,]?[ ]*(?<longitude>[\-]?[0-9]+(\.[0-9]+)?)[ ]*[°]?[ ]*(?<lonLetter>[EW])$")
        Dim pgm As Match = latitudeLongitudeLetters.Match(value)
        If pgm.Success Then
            Dim latString As String = pgm.Groups("latitude").ToString
            Dim lonString As String = pgm.Groups("longitude").ToString
            Dim latLetter As String = pgm.Groups("latLetter").ToString
            Dim lonLetter As String = pgm.Groups("lonLetter").ToString
            If tryParseLatitude(latString, latitude) AndAlso tryParseLongitude(lonString, longitude) Then
                correctLatitudeLetter(latLetter, latitude)
                correctLongitudeLetter(lonLetter, longitude)
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Both bounds are inclusive.
    ''' </summary>
    Private Shared Function isValidLatitude(ByVal latitude As Decimal) As Boolean
        Return (latitude >= -90 AndAlso latitude <= 90)
    End Function
    Private Shared Function isValidLongitude(ByVal longitude As Decimal) As Boolean
        Return (longitude >= -180 AndAlso longitude <= 180)
    End Function

#End Region

    ''' <summary>
    ''' Tries the extractors in a fixed order, and OrElse stops at the first match. Decimal forms
    ''' are tried first, then degrees-minutes, then degrees-minutes-seconds. For example,
    ''' "49.228023; 13.375227" is taken by the first extractor, while 49°13.456N 013°22.123E reaches
    ''' the sixth. Failed extractors may already have written into latitude and longitude, so the
    ''' outputs are meaningful only when this returns True.
    ''' </summary>
    Public Shared Function tryConverseDual(value As String, ByRef latitude As Decimal, ByRef longitude As Decimal) As Boolean
        Return TryExtractDefaultCoordinates(value, latitude, longitude) _
        OrElse TryExtractDefaultCoordinatesLettersBefore(value, latitude, longitude) _
        OrElse TryExtractDefaultCoordinatesLettersAfter(value, latitude, longitude) _
        OrElse tryExtractHourMinutes(value, latitude, longitude) _
        OrElse tryExtractHourMinutesLettersBefore(value, latitude, longitude) _
        OrElse tryExtractHourMinutesLettersAfter(value, latitude, longitude) _
        OrElse tryExtractHourMinutesSeconds(value, latitude, longitude) _
        OrElse tryExtractHourMinutesSecondsLettersBefore(value, latitude, longitude) _
        OrElse tryExtractHourMinutesSecondsLettersAfter(value, latitude, longitude)
    End Function

    ''' <summary>
    ''' The magnitude is built from |degrees| and then negated if degrees is negative. For example,
    ''' (-49, 30, 0) gives -(49 + 0.5) = -49.5. isValid reflects only whether minutes &lt; 60.
    ''' </summary>
    Public Shared Function convertDegreesMinutesSeconds(ByVal degrees As Decimal, ByVal minutes As Decimal, ByVal seconds As Decimal, ByRef isValid As Boolean) As Decimal
        Dim decimalDegrees As Decimal = Math.Abs(degrees) + (minutes / 60) + (seconds / 3600)
        If degrees < 0 Then decimalDegrees = -decimalDegrees
        isValid = minutes < 60
        Return decimalDegrees
    End Function

    ''' <summary>
    ''' Produces "lat lon" with eight decimals and ".", for example "49.22802300 13.37522700". This
    ''' space-separated form matches the first pattern tried by tryConverseDual.
    ''' </summary>
    Public Function getSystemLocation()
        Dim numbFormat As NumberFormatInfo = New NumberFormatInfo() With {.NumberDecimalSeparator = "."}
        Return String.Format(numbFormat, "{0:0.00000000} {1:0.00000000}", Me.latitude, Me.longitude)
    End Function
End Class
