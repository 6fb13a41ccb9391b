' Holds the EXIF-derived data of one photo (file, camera, exposure, position, elevation and
' heading) and tracks edits to the position fields. readFromFile builds an instance from an
' ExifWorks reader, gives it a fresh GUID and records the position, elevation and direction it
' read as a baseline. The *WasChanged checks compare the current properties against that baseline,
' restore copies it back, and updateOriginalValues replaces it. Equality between instances rests
' on the guid string alone. The formatting helpers turn coordinates into decimal,
' degrees-minutes-seconds or degrees-decimal-minutes text with a '.' decimal separator, and turn
' the direction into degrees or one of eight compass points.
Imports System.Globalization
Imports System.Text

Public Class PhotoInfo
    Private _FileName As String
    Private _guid As String
    Private _address As String
    Private _comment As String
    Private _height As Integer
    Private _width As Integer
    Private _exifHeight As Integer
    Private _exifWidth As Integer
    ''' <summary>
    ''' Nullable so that "no position" is distinct from 0; hasLocation needs both latitude and
    ''' longitude to have a value, and one alone counts as no location.
    ''' </summary>
    Private _latitude As Double?
    Private _longitude As Double?
    Private _elevation As Double?
    Private _direction As Double?
    ''' <summary>
    ''' The baseline: set from the values read in readFromFile or by updateOriginalValues. restore,
    ''' hasExifDirection and the *WasChanged checks compare against these fields rather than the
    ''' public properties.
    ''' </summary>
    Private _originalLatitude As Double?
    Private _originalLongitude As Double?
    Private _originalElevation As Double?
    Private _originalDirection As Double?
    Private _focalLength As Double
    Private _focalLength35 As Double
    Private _cameraManufacturer As String
    Private _cameraModel As String
    Private _aperture As Double
    Private _ISO As Short
    Private _exposure As String 'The exposure field can store values such as '1/320' (a fraction). You'll never be able to store 1/320 as a numeric data type.
    Private _exifDate As Date
    Private _fetchedVerticalFOV As Double = 0
    Private _fetchedHorizontalFOV As Double = 0
    Private _horizontal_FOV As Double
    Private _vertical_FOV As Double
    Private _FOV As Double
    Public Property invalidFovReason As String = String.Empty
    Private _hasFOV As Boolean


    Public Overloads Property FileName As String
        Get
            Return _FileName
        End Get
        Set(value As String)
            _FileName = value
        End Set
    End Property
    Public Overloads Property guid As String
        Get
            Return _guid
        End Get
        Set(value As String)
            _guid = value
        End Set
    End Property
    Public Overloads Property address As String
        Get
            Return _address
        End Get
        Set(value As String)
            _address = value
        End Set
    End Property
    Public Overloads Property comment As String
        Get
            Return _comment
        End Get
        Set(value As String)
            _comment = value
        End Set
    End Property

    Public Overloads Property height As Integer
        Get
            Return _height
        End Get
        Set(value As Integer)
            _height = value
        End Set
    End Property

    Public Overloads Property width As Integer
        Get
            Return _width
        End Get
        Set(value As Integer)
            _width = value
        End Set
    End Property

    Public Overloads Property exifHeight As Integer
        Get
            Return _exifHeight
        End Get
        Set(value As Integer)
            _exifHeight = value
        End Set
    End Property

    Public Overloads Property exifWidth As Integer
        Get
            Return _exifWidth
        End Get
        Set(value As Integer)
            _exifWidth = value
        End Set
    End Property

    Public Overloads Property latitude As Double?
        Get
            Return _latitude
        End Get
        Set(value As Double?)
            _latitude = value
        End Set
    End Property

    Public Overloads Property longitude As Double?
        Get
            Return _longitude
        End Get
        Set(value As Double?)
            _longitude = value
        End Set
    End Property

    Public Overloads Property elevation As Double?
        Get
            Return _elevation
        End Get
        Set(value As Double?)
            _elevation = value
        End Set
    End Property

    Public Overloads Property direction As Double?
        Get
            Return _direction
        End Get
        Set(value As Double?)
            _direction = value
        End Set
    End Property

#Region "Exposure"
    Public Property focalLength As Double
        Get
            Return _focalLength
        End Get
        Set(value As Double)
            _focalLength = value
        End Set
    End Property

    Public Property focalLength35 As Double
        Get
            Return _focalLength35
        End Get
        Set(value As Double)
            _focalLength35 = value
        End Set
    End Property
    Public Property cameraManufacturer As String
        Get
            Return _cameraManufacturer
        End Get
        Set(value As String)
            _cameraManufacturer = value
        End Set
    End Property
    Public Property cameraModel As String
        Get
            Return _cameraModel
        End Get
        Set(value As String)
            _cameraModel = value
        End Set
    End Property
    Public Property aperture As Double

        Get
            Return _aperture
        End Get
        Set(value As Double)

            _aperture = value
        End Set
    End Property


    Public Property ISO As Short
        Get
            Return _ISO
        End Get
        Set(value As Short)
            _ISO = value
        End Set
    End Property


    Public Property exposure As String
        Get
            Return _exposure
        End Get
        Set(value As String)
            _exposure = value
        End Set
    End Property


    Public Property exifDate As Date
        Get
            Return _exifDate
        End Get
        Set(value As Date)
            _exifDate = value
        End Set
    End Property


#End Region

#Region "Field of View"
    Public Enum FOV_CALCULATION
        FROM_EXIF = 0
        FROM_DATABASE = 1
        FROM_CROPFACTOR = 2
    End Enum


    Public Property horizontal_FOV As Double
        Get
            Return _horizontal_FOV
        End Get
        Set(value As Double)
            _horizontal_FOV = value
        End Set
    End Property

    Public Property vertical_FOV As Double
        Get
            Return _vertical_FOV
        End Get
        Set(value As Double)
            _vertical_FOV = value
        End Set
    End Property
    ''' <summary>
    ''' Shortcut to the calculated field of view, (usually) depending on the direction of the photo. 
    ''' </summary>
    ''' <returns></returns>
    Public Property FOV As Double
        Get
            Return _FOV
        End Get
        Set(value As Double)
            _FOV = value
        End Set
    End Property
    Public Property hasFOV As Boolean
        Get
            Return _hasFOV
        End Get
        Set(value As Boolean)
            _hasFOV = value
        End Set
    End Property

    ''' <summary>
    ''' -1 means no custom value. hasCustomFov treats any value of 0 or more as set, so
    ''' setCustomFOV(0) counts as a custom FOV.
    ''' </summary>
    Private customFov As Double = -1

#Region "camera temperature"
    ''' <summary>
    ''' _temperature keeps its last value after clearTemperature; only _temperatureSet decides
    ''' whether it is meaningful, so check hasTemperature before getTempereature. Before any set it
    ''' holds Double.MinValue.
    ''' </summary>
    Private _temperature As Double = Double.MinValue
    Private _temperatureSet As Boolean = False

    Public Sub clearTemperature()
        _temperatureSet = False
    End Sub

    ''' <summary>
    ''' Sets the temperature and enables the temperature setting. 
    ''' </summary>
    ''' <param name="temperature"></param>
    Public Sub setTemperature(temperature As Double)
        _temperature = temperature
        _temperatureSet = True
    End Sub

    Public Function getTempereature() As Double
        Return _temperature
    End Function
    Public Function hasTemperature() As Boolean
        Return _temperatureSet
    End Function

#End Region


    ''' <summary>
    ''' Falls back to (0, 0) when either coordinate is missing, so a caller cannot tell that apart
    ''' from a real position at 0, 0 without checking hasLocation. readFromFile already turns a 0, 0
    ''' reading into no location.
    ''' </summary>
    Function getLocation() As coordinate

        If hasLocation Then
            Return New coordinate(latitude, longitude)
        Else
            Return New coordinate(0, 0)
        End If
    End Function

    ''' <summary>
    ''' Looks at the baseline, not the current direction: it reports whether a heading was present
    ''' when read or at the last updateOriginalValues, even if direction has since been set or
    ''' cleared.
    ''' </summary>
    Function hasExifDirection() As Boolean
        Return _originalDirection.HasValue
    End Function

#End Region

#Region "camera"
    Private _camera As String
    Public Overloads Property camera As String
        Get
            Return _camera
        End Get
        Set(value As String)
            _camera = value
        End Set
    End Property
#End Region


#Region "exif Original values and whatnot"
    ''' <summary>
    ''' Undoes edits to the four position fields by copying the baseline back through the public
    ''' properties; address, comment and the other fields are not touched. Afterwards
    ''' photoWasChanged returns False.
    ''' </summary>
    Public Sub restore()
        latitude = _originalLatitude
        longitude = _originalLongitude
        elevation = _originalElevation
        direction = _originalDirection
    End Sub

    Function hasCustomFov()
        Return customFov >= 0
    End Function
    Public Sub clearCustomFov()
        customFov = -1
    End Sub
    Public Function getCustomFov() As Double
        Return customFov
    End Function
    Public Sub setCustomFOV(FOV As Double)
        customFov = FOV
    End Sub

    Function hasRealDirection() As Boolean
        Return direction.HasValue
    End Function
    Function hasDirection() As Boolean
        If direction.HasValue Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' With no direction, Return Nothing yields the Double default 0, so a missing heading reads
    ''' the same as north; use hasDirection to tell them apart.
    ''' </summary>
    Function getDirection() As Double

        If direction.HasValue Then
            Return direction.Value
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Compares two values; returns true if both are equal or both are null, false if only one of them is null. 
    ''' </summary>
    ''' <param name="value1"></param>
    ''' <param name="value2"></param>
    ''' <returns></returns>
    Private Function equalValues(value1 As Double?, value2 As Double?)

        ' e.g. (Nothing, 12.5) gives False, (Nothing, Nothing) gives True and (12.5, 12.5) gives
        ' True. Values are compared exactly, so 12.5 against 12.500001 counts as a change.
        If Not value1.HasValue Then
            Return Not value2.HasValue
        ElseIf Not value2.HasValue Then
            Return Not value1.HasValue
        Else
            Return value1 = value2
        End If
    End Function

    ''' <summary>
    ''' Returns true if any of the settings were changed. 
    ''' </summary>
    ''' <returns></returns>
    Public Function photoWasChanged() As Boolean
        ' Uses Or rather than OrElse, so all three checks always run; none of them has side
        ' effects.
        Return locationWasChanged() Or elevationWasChanged() Or directionWasChanged()
    End Function


    Public Function locationWasChanged() As Boolean
        ' Counts as changed when either coordinate differs from its baseline, including a value
        ' being added or removed.
        Return Not ((equalValues(_originalLatitude, latitude)) And (equalValues(_originalLongitude, longitude)))
    End Function
    Public Function elevationWasChanged() As Boolean
        Return Not equalValues(_originalElevation, elevation)
    End Function
    Public Function directionWasChanged() As Boolean
        Return Not equalValues(_originalDirection, direction)
    End Function

    ''' <summary>
    ''' Makes the current position, direction and elevation the new baseline. Afterwards every
    ''' *WasChanged check returns False until a property is edited again, and restore returns to
    ''' these values.
    ''' </summary>
    Public Sub updateOriginalValues()
        _originalLatitude = latitude
        _originalLongitude = longitude
        _originalDirection = direction
        _originalElevation = elevation


    End Sub
#End Region


    Function calculate_customFOV(focalLength As Double)
        ' Scales the stored FOV linearly by the ratio of the photo's own focal length to the given
        ' one: FOV 60 at 24 mm asked for 48 mm gives 60 * 24 / 48 = 30. The parameter shadows the
        ' property, hence Me.focalLength for the stored value. A zero argument gives an infinite
        ' or NaN result from Double division.
        Return FOV * (Me.focalLength / focalLength)
    End Function


    Private Function calculate_fovAngle(sensorSize As Double, focalLength As Double)
        ' Angle of view in degrees from 2·atan(sensor / (2·focal)), converted from radians. For a
        ' 36 mm sensor side at 50 mm this is 2·atan(0.36) ≈ 39.6°. Sensor size and focal length
        ' must be in the same unit.
        Return 2 * Math.Atan(sensorSize / (2 * focalLength)) * (180 / Math.PI)

    End Function

    ''' <summary>
    ''' Null-safe form of hasLocation for callers holding a photo that may be missing.
    ''' </summary>
    Shared Function hasValidLocation(p As PhotoInfo) As Boolean
        If p Is Nothing Then Return False
        Return p.hasLocation
    End Function


    ''' <summary>
    ''' Returns an empty string for Nothing, so callers can compare GUIDs without their own null
    ''' check.
    ''' </summary>
    Shared Function getGUID(photo As PhotoInfo) As String
        If photo Is Nothing Then
            Return String.Empty
        Else
            Return photo.guid
        End If
    End Function

    Function distanceTo(ref As PhotoInfo) As Double?
        ' Returns Nothing unless both photos have a full position. ref must not be Nothing,
        ' because the check reads its coordinates. The distance comes from coordinate.distanceTo
        ' as a Decimal and is widened to Double.
        If latitude.HasValue And longitude.HasValue And ref.latitude.HasValue And ref.longitude.HasValue Then
            Dim source As New coordinate(latitude, longitude)
            Dim target As New coordinate(ref.latitude, ref.longitude)
            Dim distance As Decimal = source.distanceTo(target)
            Return Convert.ToDouble(distance)

        End If
        Return Nothing

    End Function

    Shared Overloads Function Equals(objA As Object, objB As Object) As Boolean

        ' Both arguments must be non-null PhotoInfo instances, so two Nothing values give False
        ' here. Otherwise Object.Equals ends up calling the Equals override below, which compares
        ' guid.
        If Not objA Is Nothing And Not objB Is Nothing AndAlso (TypeOf objA Is PhotoInfo) And (TypeOf objB Is PhotoInfo) Then
            Return Object.Equals(CType(objA, PhotoInfo), CType(objB, PhotoInfo))
        Else
            Return False
        End If
    End Function
    Shared Overloads Function Equals(objA As PhotoInfo, objB As PhotoInfo) As Boolean
        ' Identity is the guid string alone. String.Equals is ordinal and case-sensitive, and two
        ' Nothing guids count as equal.
        If Not objA Is Nothing And Not objB Is Nothing Then
            Return (String.Equals(objA.guid, objB.guid))
        Else
            Return False
        End If

    End Function
    Overrides Function Equals(m As Object) As Boolean
        ' VB's = on strings treats Nothing and an empty string as equal. Because readFromFile
        ' gives every read a new GUID, reading the same file twice produces instances that are not
        ' equal.
        If Not TypeOf m Is PhotoInfo Then
            Return False
        Else
            Return (CType(m, PhotoInfo).guid = guid)
        End If

    End Function

    Function getShortFilename() As String
        ' Strips the directory from FileName; Path.GetFileName returns Nothing for Nothing.
        Return IO.Path.GetFileName(FileName)
    End Function

    ''' <summary>
    ''' Clones all exif information to a new photoInfo object. 
    ''' </summary>
    ''' <returns></returns>
    Public Function clone() As PhotoInfo
        ' The copy keeps the same guid, so it Equals the original. It also carries the baseline
        ' fields, so the *WasChanged checks give the same answers on both. FOV values, the custom
        ' FOV, hasFOV and temperature are not copied and start at their defaults in the copy.
        Return New PhotoInfo With {.latitude = latitude, .longitude = longitude, .elevation = elevation, .direction = direction,
            .FileName = FileName,
            .guid = guid,
            .address = address,
            .height = height,
            .width = width,
            .focalLength = focalLength,
            .aperture = aperture,
            .ISO = ISO,
            .exifHeight = exifHeight,
            .exifWidth = exifWidth,
            .exposure = exposure,
            .exifDate = exifDate,
            .comment = comment,
            .cameraManufacturer = cameraManufacturer,
            .cameraModel = cameraModel,
            .focalLength35 = focalLength35,
            .camera = camera,
            ._originalLatitude = _originalLatitude,
            ._originalLongitude = _originalLongitude,
            ._originalElevation = _originalElevation,
            ._originalDirection = _originalDirection}
    End Function


    Function hasValidCoordinates() As Boolean
        ' Stricter than hasLocation: a position of exactly 0, 0 is also rejected.
        If Not hasLocation Then Return False
        If latitude = 0 And longitude = 0 Then Return False
        Return True

    End Function

    Public ReadOnly Property hasLocation As Boolean
        Get
            ' And on two Booleans gives the same result as AndAlso here; both coordinates must
            ' have a value.
            Return latitude.HasValue And longitude.HasValue
        End Get

    End Property

    Public ReadOnly Property hasElevation As Boolean
        Get
            Return elevation.HasValue
        End Get
    End Property

    Private DegreeSymbol As String = "°"
    Private MinutesSymbol As String = "’"
    Private secondsSymbol As String = """"

    ''' <summary>
    ''' Format provider for the GPS text below, so coordinates print with '.' as the decimal
    ''' separator whatever the current culture.
    ''' </summary>
    Private GPSdecSeparator As New NumberFormatInfo
    Private cvsDecSeparator As New NumberFormatInfo
    Sub New()
        ' Sets the separator before any formatting call can use it; object initializers such as
        ' the one in clone run after this constructor.
        GPSdecSeparator.NumberDecimalSeparator = "."
    End Sub

    Function internalLatitude() As String
        ' Culture-independent text of latitude; a missing value formats as an empty string.
        Return String.Format(GPSdecSeparator, "{0}", latitude)

    End Function
    Function internalLongitude() As String
        Return String.Format(GPSdecSeparator, "{0}", longitude)
    End Function


    Function hasValidDate() As Boolean
        ' Date.MinValue is the Date default, so this is False when exifDate was never set or was
        ' set to that value.
        Return (exifDate > Date.MinValue)
    End Function

    Private Shared Function getInt16(makernote As Byte(), startAddress As Integer) As Short
        ' Reads two bytes at startAddress in the platform byte order used by BitConverter. Returns
        ' 0 when fewer than two bytes remain, so reads past the end of a short array yield 0
        ' instead of throwing.
        If makernote.Length >= (startAddress + 2) Then
            Return BitConverter.ToInt16(makernote, startAddress)
        End If
        Return 0
    End Function
    Private Shared Function getInt32(makernote As Byte(), startAddress As Integer) As Integer
        ' Same guard as getInt16 and getSingle: four bytes must remain at startAddress, otherwise
        ' 0.
        If makernote.Length >= startAddress + 4 Then

            Return BitConverter.ToInt32(makernote, startAddress)
        End If
        Return 0
    End Function

    Private Shared Function getSingle(makernote As Byte(), startAddress As Integer) As Single
        If makernote.Length >= startAddress + 4 Then

            Return BitConverter.ToSingle(makernote, startAddress)
        End If
        Return 0
    End Function

    Private Shared Function getDroneDirection(makernote As Byte()) As Double
        Try

            ' The maker note is read as a table: a 2-byte entry count at offset 0, then 12-byte
            ' entries from offset 2. Each entry holds a 2-byte tag number, a 2-byte type, a 4-byte
            ' component count and a 4-byte value. Entry i starts at 2 + 12·i; e.g. entry 3 begins
            ' at byte 38, its type is at 40, its count at 42 and its value at 46.
            Dim start As Integer = 2

            Dim numOfTags As Integer = getInt16(makernote, 0)

            Dim djiFound = False
            Dim yaw As Double = 0
            Dim found As Boolean = False

            For i = 0 To numOfTags - 1
                Dim tagNumber As Short = getInt16(makernote, start + (i * 12))
                Dim tagType As Short = getInt16(makernote, start + (i * 12 + 2))
                Dim numberOfComponents As Integer = getInt32(makernote, start + (i * 12 + 4))
                ' Only entries with at most four components are examined; their value is read
                ' directly from the entry's last four bytes.
                If numberOfComponents <= 4 Then
                    Dim offset As Integer = getInt32(makernote, start + (i * 12 + 8))

                    If tagType = 2 AndAlso tagNumber = 1 Then
                        'Manufacturer. 
                        Dim bytes As Byte() = getBytes(makernote, start + (i * 12 + 8), 4, True)
                        ' The manufacturer entry must read DJI after null bytes are removed. Any
                        ' other text ends the scan, so no heading is returned.
                        If Not (Encoding.ASCII.GetString(bytes).Replace(vbNullChar, String.Empty) = "DJI") Then Exit For
                        djiFound = True
                    End If

                    If tagType = 11 AndAlso tagNumber = 7 Then
                        'Orientation
                        yaw = getSingle(makernote, start + (i * 12 + 8))
                        ' Yaw is read as a Single and folded into the 0–360 range: -90 becomes
                        ' (270) Mod 360 = 270, and 10 stays 10.
                        yaw = (yaw + 360) Mod 360
                        found = True
                    End If

                End If


            Next

            ' A heading is returned only when the manufacturer check passed and a yaw entry was
            ' seen. Otherwise Return Nothing gives 0, as does any exception, so 0 also means "not
            ' found".
            If djiFound AndAlso found Then

                Return yaw
            End If
            Return Nothing

        Catch ex As Exception
            Return Nothing
        End Try

    End Function
    Private Shared Function getBytes(makerNote As Byte(), offset As Integer, numberOfBytes As Integer, usesMotorola As Boolean) As Byte()
        ' Copies numberOfBytes bytes from offset, in order when usesMotorola is True and reversed
        ' otherwise, so bytes A B come back as B A in the second mode. If the range runs past the
        ' end, it returns a one-byte array holding 0.
        Dim bytes(numberOfBytes - 1) As Byte
        Dim currentByte As Integer
        If usesMotorola Then
            currentByte = 0
        Else
            currentByte = numberOfBytes - 1
        End If

        If offset + numberOfBytes - 1 < makerNote.Length Then
            For i = offset To offset + numberOfBytes - 1
                bytes(currentByte) = makerNote(i)
                If usesMotorola Then
                    currentByte += 1
                Else
                    currentByte -= 1
                End If
            Next
            Return bytes

        End If
        Return New Byte(0) {}
    End Function
    Shared Function readFromFile(fileToRead As String, Optional fastMode As Boolean = False) As PhotoInfo
        ' Returns Nothing if opening or reading the file throws anything, so callers must check
        ' the result. fastMode is passed straight to ExifWorks. height/width and
        ' exifHeight/exifWidth both start from the reader's dimensions, and camera and cameraModel
        ' both get the equipment model.
        Dim photo As New PhotoInfo()

        Try
            Using p As New ExifWorks(fileToRead, fastMode)


                With photo
                    ' A fresh GUID per read gives each result a distinct identity for Equals, even
                    ' for the same file.
                    .guid = System.Guid.NewGuid.ToString()
                    .FileName = fileToRead
                    .exifDate = p.DateTimeOriginal

                    .aperture = p.Aperture
                    .ISO = p.ISO
                    .exifHeight = p.Height
                    .exifWidth = p.Width
                    .focalLength = p.FocalLength
                    .exposure = p.ExposureTime
                    .direction = p.direction

                    'Location info
                    .latitude = p.Latitude
                    .longitude = p.Longitude
                    .elevation = p.elevation
                    .height = p.Height
                    .width = p.Width
                    .cameraManufacturer = p.EquipmentMaker
                    .cameraModel = p.EquipmentModel
                    .focalLength35 = p.equivalentFocalLength


                    .camera = p.EquipmentModel
                    ' A position of exactly 0, 0 is treated as no position, and both coordinates
                    ' are cleared.
                    If .latitude.HasValue And .longitude.HasValue AndAlso (.latitude = 0 And .longitude = 0) Then
                        .latitude = Nothing
                        .longitude = Nothing
                    End If

                    ' The originals are captured last, after a 0,0 position is cleared, so restore()
                    ' and the *WasChanged checks compare against the values as read.
                    ._originalLatitude = .latitude
                    ._originalLongitude = .longitude
                    ._originalElevation = .elevation
                    ._originalDirection = .direction

                End With
            End Using
            Return photo
        Catch ex As Exception
            Return Nothing
        End Try

    End Function
    Public Overrides Function ToString() As String
        Return getFormattedLatitude(-1) & " " & getFormattedLongitude(-1)
    End Function

    Function getIntepretedFocalLength() As String
        ' These numeric getters return N/A for 0 and otherwise convert the number to String using
        ' the current culture.
        If focalLength = 0 Then
            Return "N/A"
        Else
            Return focalLength
        End If
    End Function
    Function getIntepretedaperture() As String
        If aperture = 0 Then
            Return "N/A"
        Else
            Return aperture
        End If
    End Function
    Function getIntepretedISO() As String
        If ISO = 0 Then
            Return "N/A"
        Else
            Return ISO
        End If
    End Function
    Function getIntepretedexifHeight() As String
        If exifHeight = 0 Then
            Return "N/A"
        Else
            Return exifHeight
        End If
    End Function
    Function getIntepretedexifWidth() As String
        If exifWidth = 0 Then
            Return "N/A"
        Else
            Return exifWidth
        End If
    End Function
    Function getIntepretedexposure() As String
        ' In VB, Nothing = String.Empty is True, so an unset exposure also yields N/A.
        If exposure = "0" Or exposure = String.Empty Then
            Return "N/A"
        Else
            Return exposure
        End If


    End Function
    Function getIntepretedexifDate() As String
        ' Zero ticks is Date.MinValue, the same test that hasValidDate uses.
        If exifDate.Ticks = 0 Then
            Return "N/A"
        Else
            Return exifDate
        End If
    End Function

    Public Function getFormattedLatitude(selectedFormat As Integer, Optional HD As Boolean = False) As String
        ' selectedFormat 0 gives decimal degrees: six places with '.', or with HD the current
        ' culture's default formatting at full precision. Format 1 gives degrees-minutes-seconds
        ' and 2 gives degrees and decimal minutes. Other values and a missing position give an
        ' empty string. The hemisphere is carried by the N/S letter, since the DMS and DDM helpers
        ' drop the sign.
        If hasLocation Then
            Dim directionSymbol, ReturnValue As String
            If latitude < 0 Then
                directionSymbol = "S"
            Else
                directionSymbol = "N"
            End If

            Select Case selectedFormat

                Case Is = 0 'Decimal
                    If HD Then
                        Return String.Format("{0}", latitude)
                    End If

                    Return String.Format(GPSdecSeparator, "{0:0.000000}", latitude)

                Case Is = 1 ' DMS
                    ReturnValue = String.Format("{0} {1}", degreesToDegreesMinutesSeconds(latitude), directionSymbol)
                Case Is = 2 ' DDM
                    ReturnValue = String.Format(GPSdecSeparator, "{0} {1}", degreesToDegreesDecimalMinutes(latitude), directionSymbol)


                Case Else
                    Return String.Empty
            End Select

            Return ReturnValue
        End If

        Return String.Empty
    End Function
    Public Function getFormattedLongitude(selectedFormat As Integer, Optional HD As Boolean = False) As String
        ' Same formats as getFormattedLatitude, with W or E chosen by the sign; -4.9 in DDM
        ' becomes 4°54.000’ W.
        If hasLocation Then

            Dim directionSymbol, ReturnValue As String
            If longitude < 0 Then
                directionSymbol = "W"
            Else
                directionSymbol = "E"
            End If

            Select Case selectedFormat

                Case Is = 0 'Decimal
                    If HD Then
                        Return String.Format("{0}", longitude)
                    End If

                    Return String.Format(GPSdecSeparator, "{0:0.000000}", longitude)

                Case Is = 1 ' DMS
                    ReturnValue = String.Format("{0} {1}", degreesToDegreesMinutesSeconds(longitude), directionSymbol)
                Case Is = 2 ' DDM
                    ReturnValue = String.Format("{0} {1}", degreesToDegreesDecimalMinutes(longitude), directionSymbol)


                Case Else
                    Return String.Empty
            End Select

            Return ReturnValue
        End If

        Return String.Empty
    End Function
    Function getFormattedDirection(selectedFormat As Integer, Optional degreeSign As Boolean = True) As String

        ' Format 1 prints whole degrees, so 123.6 becomes 124°. Any other value gives a compass
        ' point. With no direction the result is empty.
        If hasDirection() Then
            Select Case selectedFormat

                Case Is = 1 'degrees
                    If degreeSign Then
                        Return String.Format("{0:0}°", getDirection())
                    Else
                        Return String.Format("{0:0}", getDirection())
                    End If


                Case Else ' cardinals

                    Return cardinalDegrees(getDirection())
            End Select
        End If
        Return String.Empty


    End Function

    Function degreesToDegreesMinutesSeconds(DecimalDegrees As Decimal) As String
        ' Works on the absolute value in Decimal. For 52.3676 this gives 52 degrees, then 0.3676 *
        ' 60 = 22.056 minutes, so 22 whole minutes and 0.056 * 60 = 3.36 seconds, formatted as
        ' 52°22’3.36".
        Dim degrees As Decimal = Math.Abs(DecimalDegrees)
        Dim wholePart As Decimal = Math.Truncate(degrees)
        Dim fractionalPart As Decimal = degrees - Math.Truncate(degrees)
        Dim decimalMinutes As Decimal = fractionalPart * 60
        Dim minuteFraction As Decimal = decimalMinutes - Math.Truncate(decimalMinutes)
        Dim wholeMinutes As Decimal = Math.Truncate(decimalMinutes)

        Return String.Format(GPSdecSeparator, "{0}{1}{2}{3}{4:0.00}{5}", wholePart, DegreeSymbol, wholeMinutes, MinutesSymbol, minuteFraction * 60, secondsSymbol)
    End Function
    Function degreesToDegreesDecimalMinutes(DecimalDegrees As Decimal) As String
        ' Same split without seconds: 52.3676 gives 52 degrees and 0.3676 * 60 = 22.056 minutes,
        ' formatted as 52°22.056’.
        Dim degrees As Decimal = Math.Abs(DecimalDegrees)
        Dim wholePart As Decimal = Math.Truncate(degrees)
        Dim fractionalPart As Decimal = degrees - Math.Truncate(degrees)
        Dim minutes As Decimal = fractionalPart * 60
        Return String.Format(GPSdecSeparator, "{0}{1}{2:0.000}{3}", wholePart, DegreeSymbol, minutes, MinutesSymbol)
    End Function

    ''' <summary>
    ''' Uses eight 45° sectors centred on each direction, e.g. 100 gives floor(122.5 / 45) = 2,
    ''' which is "E". Negative angles are turned into their positive equivalent, so -90 is "W".
    ''' </summary>
    Private Function cardinalDegrees(degrees As Double) As String

        Try
            ' VB Mod keeps the sign of the dividend, so -450 becomes -90 + 360 = 270, which maps
            ' to W.
            If degrees < 0 Then degrees = degrees Mod 360 + 360
            Dim cardinalDirections As String() = {"N", "NE", "E", "SE", "S", "SW", "W", "NW"}

            ' Adding 22.5 centres each sector on its direction: 350 gives 372.5 Mod 360 = 12.5,
            ' then 12.5 / 45 floors to index 0, which is N.
            Return cardinalDirections(CInt(Math.Floor(((degrees + 22.5) Mod 360) / 45)))
        Catch ex As Exception
            Return String.Empty
        End Try


    End Function

End Class
