Imports System.IO
Imports System.Drawing.Imaging
Imports MetadataExtractor
Imports System.Runtime.InteropServices.ComTypes

Module Module1

    Public Function GetImageCoordinates(imageFilePath As String) As Tuple(Of Double, Double)
        ' Initialize result coordinates
        Dim latitude As Double = 0.0
        Dim longitude As Double = 0.0

        Using imageStream = New FileStream(imageFilePath, FileMode.Open, FileAccess.Read)
            Using img = System.Drawing.Image.FromStream(imageStream)
            End Using
        End Using
        Return New Tuple(Of Double, Double)(latitude, longitude)
    End Function


    Private Function GetRationalArray(bytes As Byte(), count As Integer) As Rational()
        ' Each Rational is composed of two Integers (8 bytes)
        Dim numberOfRationals As Integer = count \ 8 ' Integer division to determine how many rationals are stored.
        ' With count below 8 this is an empty array, and bytes past the last full 8-byte group
        ' are dropped, e.g. count 20 gives 2 rationals.
        Dim rationals(numberOfRationals - 1) As Rational

        ' Copy relevant portion of byte array to a new array for easy processing
        Dim relevantBytes(numberOfRationals * 8 - 1) As Byte
        Array.Copy(bytes, relevantBytes, numberOfRationals * 8)


        For i As Integer = 0 To numberOfRationals - 1
            ' Numerator comes first, then denominator, each a signed 32-bit value read in the
            ' machine's byte order.
            Dim numerator As Integer = BitConverter.ToInt32(relevantBytes, i * 8)
            Dim denominator As Integer = BitConverter.ToInt32(relevantBytes, i * 8 + 4)
            rationals(i) = New Rational(numerator, denominator)
        Next

        Return rationals
    End Function

    ''' <summary>
    ''' Needs at least three components or indexing throws; a zero denominator gives Infinity or
    ''' NaN rather than an exception.
    ''' </summary>
    Private Function ConvertToDegrees(components As Rational()) As Double
        ' Each component array is expected to have 3 rationals: degrees, minutes, and seconds.
        Dim degrees As Double = components(0).Numerator / components(0).Denominator
        Dim minutes As Double = components(1).Numerator / components(1).Denominator
        Dim seconds As Double = components(2).Numerator / components(2).Denominator

        ' For example 40/1, 26/1 and 4600/100 give 40 + 26/60 + 46/3600 ≈ 40.4461.
        Return degrees + (minutes / 60) + (seconds / 3600)
    End Function

    Structure Rational
        Public Numerator As Integer
        Public Denominator As Integer

        Public Sub New(numerator As Integer, denominator As Integer)
            Me.Numerator = numerator
            Me.Denominator = denominator
        End Sub
    End Structure
End Module
