' Lets the user open a JPG or HEIC photo, read the GPS position stored in it, show that position
' on an embedded map page, and copy or open it in an external map. A photo arrives from the open
' dialog, a drop on the form or the command line, and every path goes through loadFile. loadFile
' fills the template page, the labels and the copy menus, and stores the position in
' currentCoordinate. The copy, paste and map commands all read that field. A position can also be
' pasted from the clipboard, either as KML XML or as plain text, which sets the same field without
' a photo. The command-line file is handled only after the WebView2 viewer reports that it has
' started.
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Xml

Public Class frmMain
    'class wide variables
    Private Property currentCoordinate As coordinate = Nothing
    Private Property programVersion As Date = New Date(2023, 12, 29)

    ''' <summary>
    ''' Template for the external map link; {LAT} and {LON} are replaced with the current position
    ''' in getStaticMapURL, and tryReadCustomUrlFile can replace the whole template at startup.
    ''' </summary>
    Private Property defaultURL As String = "https://maps.google.com/maps?z=1&t=m&q=loc:{LAT}+{LON}"

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' This call is not awaited. CoreWebView2InitializationCompleted sets the blank page on
        ' success, then handles the command-line file.
        webviewer.EnsureCoreWebView2Async(Nothing)

        ' These steps run while the viewer is still starting, so labels, menu states and any
        ' custom URL are in place before the completion handler loads a command-line file.
        setLabels()
        initializeProgram()
        tryReadCustomUrlFile()
    End Sub

    ''' <summary>
    ''' Shows the copy cursor only when the dragged data is a file list; any other data is refused.
    ''' </summary>
    Private Sub WebView_DragEnter(sender As Object, e As DragEventArgs)
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub WebView_DragOver(sender As Object, e As DragEventArgs)
    End Sub

    Private Sub WebView_DragDrop(sender As Object, e As DragEventArgs)
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim files As String() = CType(e.Data.GetData(DataFormats.FileDrop), String())

            ' Only a single dropped file is loaded; dropping several files does nothing and shows
            ' no message.
            If files.Count = 1 Then
                loadFile(files(0), My.Settings.autoLoad)
            End If
        End If
    End Sub

    Private Sub ProcessDroppedFiles(files As String())
        For Each file As String In files
        Next
    End Sub


    Public Function GetHtmlColorFromGroupBox(groupBox As GroupBox) As String
        Dim backColor As Color = groupBox.BackColor

        ' Convert the background color to HTML color code
        Dim htmlColor As String = $"#{backColor.R:X2}{backColor.G:X2}{backColor.B:X2}"

        Return htmlColor
    End Function

    ''' <summary>
    ''' Shows an empty page whose background matches GroupBox1, so the viewer blends into the form
    ''' when no map is shown.
    ''' </summary>
    Private Sub setToBlankPage()
        Dim html As String
        Dim color As String = GetHtmlColorFromGroupBox(GroupBox1)
        html = "<html><body bgcolor=""" & color & """></body></html>"

        webviewer.NavigateToString(html)
    End Sub

    Public Function getAppPath() As String
        ' The trailing separator is trimmed and then added back, so the result always ends with
        ' exactly one separator and a file name can be appended directly.
        Return Path.GetDirectoryName(Application.ExecutablePath).TrimEnd(Path.DirectorySeparatorChar) + Path.DirectorySeparatorChar
    End Function


    ''' <summary>
    ''' Returns the text unchanged when find does not occur, otherwise with every occurrence
    ''' replaced.
    ''' </summary>
    Private Function replaceText(text As String, find As String, replaceBy As String) As String
        If text.Contains(find) Then
            text = text.Replace(find, replaceBy)
        End If

        Return text
    End Function

    ''' <summary>
    ''' Builds the map page from template.htm next to the executable, one line at a time, and shows
    ''' it in the viewer without writing any file.
    ''' </summary>
    Private Sub generateMapFile(coordinates As coordinate)
        Try
            ' A dot is forced as the decimal separator, so a latitude of 52.5 is written as 52.5
            ' and not as 52,5 under a locale that uses a comma, which would break the page.
            Dim culture As New NumberFormatInfo()
            culture.NumberDecimalSeparator = "."
            Dim templateLocation As String = getAppPath() & "template.htm"
            Dim line As String
            Dim sb As New StringBuilder()
            Dim color As String = GetHtmlColorFromGroupBox(GroupBox1)

            ' Check if the file exists before opening
            If File.Exists(templateLocation) Then
                ' Open the file to read from.
                Using sr As StreamReader = New StreamReader(templateLocation)
                    ' Each line of the template gets {LAT}, {LON} and {COLOR} replaced, so a
                    ' placeholder works on any line but must not be split across two lines.
                    Do While Not sr.EndOfStream
                        line = sr.ReadLine()
                        line = replaceText(line, "{LAT}", String.Format(culture, "{0}", coordinates.latitude))
                        line = replaceText(line, "{LON}", String.Format(culture, "{0}", coordinates.longitude))
                        line = replaceText(line, "{COLOR}", color)

                        sb.AppendLine(line)
                    Loop
                End Using
            End If

            ' When template.htm is missing, the builder is still empty and the viewer navigates to
            ' an empty page instead of raising an error.
            webviewer.NavigateToString(sb.ToString())
        Catch ex As Exception
            Tools.showMessage("An error occured: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' If mapLocation.txt exists in the program folder, its whole content becomes the URL template
    ''' and must itself contain {LAT} and {LON}; if reading fails, the built-in template stays.
    ''' </summary>
    Private Sub tryReadCustomUrlFile()
        Dim txtFile As String = "mapLocation.txt"
        Dim fullPath As String = Tools.getAppPath() & txtFile
        If File.Exists(fullPath) Then
            Try
                defaultURL = File.ReadAllText(fullPath)
            Catch ex As Exception
                Tools.showMessage("An error occured while reading the mapLocation.txt file:\n" & ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The Google Maps button and the copy menu stay disabled until a position is known; loadFile
    ''' and enableButtonsForCoordinate turn them on.
    ''' </summary>
    Private Sub initializeProgram()
        cmdShowOnGoogleMaps.Enabled = False
        Me.AllowDrop = True

        mnuCopy.Enabled = False
        mnuUseAutoLoad.Checked = My.Settings.autoLoad
        mnuUseShellExtension.Checked = My.Settings.useShellExtensions
    End Sub

    Private Sub setLabels()
        lblLongitude.Text = String.Empty
        lblElevation.Text = String.Empty
        lblStatus.Text = "no file loaded"
        lblLatitude.Text = "Open a file or drag/drop a photo over this window."
        lnkElevation.Text = String.Empty
        lnkLongitude.Text = String.Empty
        lnkLatitude.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Runs from the viewer's completion handler, because loadFile needs the viewer to show the map
    ''' page.
    ''' </summary>
    Private Sub checkCommandLineParameter()
        ' getCommandLine joins the arguments with spaces, so a path with spaces that arrives as
        ' several arguments is put back together; the leading space it adds is removed here.
        Dim filename As String = getCommandLine().Trim()
        ' Auto-load is forced for a command-line file, and the process exits as soon as the file
        ' loads. The window then only shows while the viewer starts.
        If filename.Length > 0 AndAlso loadFile(filename, True) Then
            'success: close app
            Environment.Exit(0)
        End If
    End Sub

    Private Sub mnuExit_Click(sender As Object, e As EventArgs) Handles mnuExit.Click
        Application.Exit()
    End Sub

    Private Sub mnuLoadPhoto_Click(sender As Object, e As EventArgs) Handles mnuLoadPhoto.Click
        With dlgOpenFile
            .Title = "Select a JPG file to view the location"
            .Filter = "(.JPG Files)|*.JPG|(.HEIC Files)|*.HEIC"
            .FileName = "*.jpg"
            If .ShowDialog() = DialogResult.OK Then
                loadFile(.FileName, My.Settings.autoLoad)
            End If
        End With
    End Sub


    ''' <summary>
    ''' checks if the given filename has a valid JPG extension
    ''' </summary>
    ''' <param name="filename"></param>
    ''' <returns></returns>
    Private Function isJpegExtension(filename As String) As Boolean
        ' The comparison ignores case, so photo.JPG and photo.jpg are both accepted; .jpeg is not.
        Dim extension As String = Path.GetExtension(filename).ToLower()

        Return (extension = ".jpg")
    End Function

    Private Function isHeicExtension(filename As String) As Boolean
        Dim extension As String = Path.GetExtension(filename).ToLower()

        Return (extension = ".heic")
    End Function


    ''' <summary>
    ''' Check if the given file is a valid .JPG file and of so, extract the GPS coordinates -> show them in GoogleMaps
    ''' </summary>
    ''' <param name="filename"></param>
    ''' <returns>TRUE if file was a valid photo and had a valid location, otherwise FALSE</returns>
    ''' <remarks></remarks>
    Private Function loadFile(filename As String, useAutoLoad As Boolean) As Boolean
        ' Returns True only when the file exists, has a .jpg or .heic extension and holds valid
        ' coordinates; every other case, including an exception, ends at the final Return False.
        Try
            If File.Exists(filename) Then
                If isJpegExtension(filename) OrElse isHeicExtension(filename) Then
                    Dim curPhotoInfo As PhotoInfo = Nothing
                    If isJpegExtension(filename) Then
                        curPhotoInfo = PhotoInfo.readFromFile(filename, True)
                    Else
                        ' HEIC files go through test.tryReadHeic, which is expected to fill
                        ' curPhotoInfo by reference; if it leaves it Nothing, the no-coordinates
                        ' branch below runs.
                        test.tryReadHeic(filename, curPhotoInfo)
                    End If

                    ' The file name is shown even when the photo has no position, so the user can
                    ' see which file was read.
                    lblStatus.Text = filename

                    If (curPhotoInfo IsNot Nothing AndAlso curPhotoInfo.hasValidCoordinates()) Then
                        generateMapFile(curPhotoInfo.getLocation())
                        updateLinkLabels(curPhotoInfo)
                        cmdShowOnGoogleMaps.Enabled = True
                        ' currentCoordinate is set here and in updateLinkLabels; it must be set
                        ' before loadGoogleMaps, which reads it.
                        currentCoordinate = curPhotoInfo.getLocation()
                        mnuCopy.Enabled = True

                        If useAutoLoad Then
                            loadGoogleMaps()
                        End If

                        Return True
                    Else
                        ' Without coordinates the previous map and values are cleared and the
                        ' commands disabled, so nothing from an earlier photo stays on screen.
                        setToBlankPage()
                        cmdShowOnGoogleMaps.Enabled = False
                        mnuCopy.Enabled = False
                        lblLatitude.Text = "No valid GPS coordinates"
                        lnkLatitude.Text = String.Empty
                        lnkLongitude.Text = String.Empty
                        lnkElevation.Text = String.Empty
                        lblLongitude.Text = String.Empty
                        lblElevation.Text = String.Empty
                    End If
                Else
                    Tools.showMessage("The specified file is not a .JPG file")
                End If
            Else
                Tools.showMessage("The file could not be found")
            End If
        Catch ex As Exception
            Tools.showMessage("An error occured while reading the file: " & ex.Message)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Opens the filled URL template in the default browser; an empty URL means getStaticMapURL
    ''' already failed and showed its own message.
    ''' </summary>
    Private Sub showCoordinatesInGoogleMaps(location As coordinate)
        Dim url As String = getStaticMapURL(location)

        If url.Length > 0 Then
            openWithDefaultProgram(url, False)
        Else
            showMessage("Error: the configured Google Maps URL could not be found")
        End If
    End Sub

    Public Function getStaticMapURL(location As coordinate) As String
        Dim resultURL As String
        Try
            ' Same dot-separator rule as the map page, so a position of 52.5, 4.9 fills the
            ' template as 52.5 and 4.9.
            Dim culture As New NumberFormatInfo()
            culture.NumberDecimalSeparator = "."
            'set the GoogleMaps URL for a location with the given coordinates
            resultURL = defaultURL.Replace("{LAT}", String.Format(culture, "{0}", location.latitude)).Replace("{LON}", String.Format(culture, "{0}", location.longitude))
        Catch ex As Exception
            Tools.showMessage("Invalid static URL found:\n" & ex.Message)
            ' On failure an empty string is returned, which showCoordinatesInGoogleMaps checks
            ' for.
            resultURL = ""
        End Try

        Return resultURL
    End Function

    ''' <summary>
    ''' Open the given file in its default program
    ''' </summary>
    ''' <param name="file"></param>
    Public Shared Sub openWithDefaultProgram(file As String, Optional askConfirmation As Boolean = False)
        ' Starts as Yes, so without a confirmation the file or URL is opened at once.
        Dim result As MsgBoxResult = MsgBoxResult.Yes

        If askConfirmation Then
            ' DefaultButton3 makes Cancel the default, so pressing Enter opens nothing.
            result = MsgBox("Do you want to open the created file with its default program?", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton3, "Open file?")
        End If

        ' Only Yes opens anything; No and Cancel both skip the launch.
        If result = MsgBoxResult.Yes Then
            'open with standard program
            Try
                Process.Start(file)
            Catch ex As Exception
                MsgBox("Unable to read file: " & ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Error while opening file")
            End Try
        End If
    End Sub

    Public Shared Sub showMessage(message As String)
        ' Visual Basic string literals have no escape sequences, so callers write the two
        ' characters backslash and n, and they are turned into a real line break here.
        message = message.Replace("\n", vbCrLf)
        MessageBox.Show(message, "Quick Photo GPS Extract", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub mnuUseAutoLoad_Click(sender As Object, e As EventArgs) Handles mnuUseAutoLoad.Click
        mnuUseAutoLoad.Checked = Not mnuUseAutoLoad.Checked

        ' The setting is saved at once, so the choice survives a restart and is also used for
        ' dropped and opened files in this session.
        My.Settings.autoLoad = mnuUseAutoLoad.Checked
        My.Settings.Save()
    End Sub

    Private Sub mnuUseShellExtension_Click(sender As Object, e As EventArgs) Handles mnuUseShellExtension.Click
        mnuUseShellExtension.Checked = Not mnuUseShellExtension.Checked

        My.Settings.useShellExtensions = mnuUseShellExtension.Checked
        My.Settings.Save()

        ' The setting is saved before the shell registration runs, so a failure in
        ' ShellIntegration still leaves the stored choice changed.
        Dim si As New ShellIntegration("PgeLite")
        If mnuUseShellExtension.Checked Then
            si.enableAllShellExtensions()
        Else
            si.disableAllShellExtensions()
        End If
    End Sub


    Private Sub frmMain_DragEnter(sender As Object, e As DragEventArgs) Handles Me.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' When the data is not a file list, the effect keeps its default and the drop is
            ' refused.
            e.Effect = DragDropEffects.All
        End If
    End Sub

    Private Sub frmMain_DragDrop(sender As Object, e As DragEventArgs) Handles Me.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then

            Dim files() As String = CType(e.Data.GetData(
                DataFormats.FileDrop), String())

            ' As with the viewer drop, only a single file is loaded and several files are ignored.
            If files.Count = 1 Then
                loadFile(files(0), My.Settings.autoLoad)
            End If
        End If
    End Sub

    Private Function getCommandLine() As String
        Dim command As String = String.Empty
        For Each s As String In My.Application.CommandLineArgs
            ' Each argument is prefixed with a space, so the result starts with a space and runs
            ' of spaces inside the original path become one space.
            command &= " " & s
        Next

        Return command
    End Function

    ''' <summary>
    ''' Escape closes the window, Ctrl+C copies the full position and Ctrl+V pastes one from the
    ''' clipboard.
    ''' </summary>
    Private Sub frmMain_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                Me.Close()
            Case Keys.C
                If e.Control Then copyCompleteCoordinates()
            Case Keys.V
                If e.Control Then runPasteCoordinatesCommand()
        End Select
    End Sub

    Private Sub cmdShowOnGoogleMaps_Click(sender As Object, e As EventArgs) Handles cmdShowOnGoogleMaps.Click
        loadGoogleMaps()
    End Sub

    ''' <summary>
    ''' Does nothing until a position is known, so the auto-load setting and the button cannot open
    ''' an empty location.
    ''' </summary>
    Private Sub loadGoogleMaps()
        If currentCoordinate IsNot Nothing Then
            showCoordinatesInGoogleMaps(currentCoordinate)
        End If
    End Sub

    Private Sub mnuAbout_Click(sender As Object, e As EventArgs) Handles mnuAbout.Click
        Dim sb As New StringBuilder()
        sb.AppendLine("Quick Photo GPS Extract")
        sb.AppendLine("Release: " & programVersion.ToShortDateString())
        ' getVersionCode packs the major and minor numbers into one integer, so dividing by 10
        ' turns a code of 13 back into 1.3.
        sb.AppendLine("Version: " & getVersionCode() / 10)
        sb.AppendLine()
        sb.AppendLine("Copyright © 2021-2024  Sam Rivers")
        sb.AppendLine("https://pge.example")

        showMessage(sb.ToString())
    End Sub

    ''' <summary>
    ''' Fills the labels and copy menus for a loaded photo; currentCoordinate is assigned first
    ''' because the three getCurrent functions below read it.
    ''' </summary>
    Private Sub updateLinkLabels(curPhotoInfo As PhotoInfo)
        Dim culture As New NumberFormatInfo()
        culture.NumberDecimalSeparator = "."

        currentCoordinate = curPhotoInfo.getLocation()

        lblLatitude.Text = "Latitude"
        lblLongitude.Text = "Longitude"

        ' Latitude and longitude are shown with nine decimals and a dot separator, for example
        ' 52.500000000.
        lnkLatitude.Text = String.Format(culture, "{0:0.000000000}", curPhotoInfo.getLocation().latitude)
        lnkLongitude.Text = String.Format(culture, "{0:0.000000000}", curPhotoInfo.getLocation().longitude)

        mnuCopy.Enabled = True
        mnuCopyDecimalDegrees_.Text = getCurrentDecimalDegrees()
        mnuCopyDegreesMinutesSeconds_.Text = getCurrentDegreesMinutesSeconds()
        mnuCopyDegreesDecimalMinutes_.Text = getCurrentDegreesDecimalMinutes()

        ' Elevation is shown with one decimal and a metre unit, for example 12.3 m, and is blanked
        ' when the photo has none, so a value from an earlier photo never stays.
        If (curPhotoInfo.hasElevation) Then
            lblElevation.Text = "Elevation"
            lnkElevation.Text = String.Format(culture, "{0:0.0} m", curPhotoInfo.elevation)
        Else
            lblElevation.Text = String.Empty
            lnkElevation.Text = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Each of these three functions asks the coordinate for one format code (0, 1 or 2) and joins
    ''' latitude and longitude with one space; with no position they return an empty string, which
    ''' the copy handler treats as nothing to copy.
    ''' </summary>
    Private Function getCurrentDecimalDegrees() As String
        If currentCoordinate IsNot Nothing Then
            Return currentCoordinate.getFormattedLatitude(0, False) & " " & currentCoordinate.getFormattedLongitude(0, False)
        Else
            Return String.Empty
        End If
    End Function

    Private Function getCurrentDegreesMinutesSeconds() As String
        If currentCoordinate IsNot Nothing Then
            Return currentCoordinate.getFormattedLatitude(1, False) & " " & currentCoordinate.getFormattedLongitude(1, False)
        Else
            Return String.Empty
        End If
    End Function

    Private Function getCurrentDegreesDecimalMinutes() As String
        If currentCoordinate IsNot Nothing Then
            Return currentCoordinate.getFormattedLatitude(2, False) & " " & currentCoordinate.getFormattedLongitude(2, False)
        Else
            Return String.Empty
        End If
    End Function

    Private Sub lnk_MouseDown(sender As Object, e As MouseEventArgs) Handles lnkLatitude.MouseDown, lnkLongitude.MouseDown, lnkElevation.MouseDown
        ' The clicked link label is kept in the menu's Tag, so mnuCopyValue_Click later copies the
        ' text of that label and not of another one.
        conCopyOptions.Tag = sender

        mnuCopyDecimalDegrees.Text = getCurrentDecimalDegrees()
        mnuCopyDegreesMinutesSeconds.Text = getCurrentDegreesMinutesSeconds()
        mnuCopyDegreesDecimalMinutes.Text = getCurrentDegreesDecimalMinutes()

        ' The menu texts are rebuilt just before showing, so they always match the current
        ' position.
        conCopyOptions.Show(sender, e.Location)
    End Sub

    Private Sub copyCompleteCoordinates()
        If currentCoordinate IsNot Nothing Then
            Tools.copyToClipboard(currentCoordinate.ToString())
        End If
    End Sub

    Private Sub mnuCopyCompleteCoordinates_Click(sender As Object, e As EventArgs) Handles mnuCopyCompleteCoordinates.Click
        copyCompleteCoordinates()
    End Sub

    Private Sub mnuCopyValue_Click(sender As Object, e As EventArgs) Handles mnuCopyValue.Click
        ' Relies on lnk_MouseDown having stored a LinkLabel in the Tag; this menu item is only
        ' reached after that handler opens the menu.
        Tools.copyToClipboard(CType(conCopyOptions.Tag, LinkLabel).Text)
    End Sub

    Private Function getVersionCode() As Integer
        ' Packs the version as 10 times Major plus Minor, so 1.3 gives 13; the code reads back
        ' correctly only while Minor stays between 0 and 9.
        Return 10 * Assembly.GetExecutingAssembly().GetName().Version.Major + Assembly.GetExecutingAssembly().GetName().Version.Minor
    End Function

    Private Sub mnuCheckUpdates_Click(sender As Object, e As EventArgs) Handles mnuCheckUpdates.Click
        Dim vCode As Integer = getVersionCode()

        ' The update page receives the packed code, for example 13 for version 1.3.
        openWithDefaultProgram(String.Format("https://pge.example/interface/quickPGEupdates.php?version={0}", vCode), False)
    End Sub

    ''' <summary>
    ''' Updates the screen for a pasted position; callers always assign currentCoordinate first, and
    ''' that field is what gets formatted.
    ''' </summary>
    Private Sub enableButtonsForCoordinate(desiredCoordinate As coordinate)
        'update interface with current coordinate's information
        Dim culture As New NumberFormatInfo()
        culture.NumberDecimalSeparator = "."

        lblLatitude.Text = "Latitude"
        lblLongitude.Text = "Longitude"

        ' Pasted positions are shown with eight decimals and a dot separator.
        lnkLatitude.Text = String.Format(culture, "{0:0.00000000}", currentCoordinate.latitude)
        lnkLongitude.Text = String.Format(culture, "{0:0.00000000}", currentCoordinate.longitude)

        ' A pasted position carries no height, so any elevation left from a photo is cleared.
        lblElevation.Text = ""
        lnkElevation.Text = ""

        'set the copy options in menu
        mnuCopy.Enabled = True
        mnuCopyDecimalDegrees_.Text = getCurrentDecimalDegrees()
        mnuCopyDegreesMinutesSeconds_.Text = getCurrentDegreesMinutesSeconds()
        mnuCopyDegreesDecimalMinutes_.Text = getCurrentDegreesDecimalMinutes()

        cmdShowOnGoogleMaps.Enabled = True
    End Sub

    ''' <summary>
    ''' Tries the clipboard text first as KML XML and then as a plain coordinate pair; only when
    ''' both fail is the user told that nothing was found.
    ''' </summary>
    Private Sub runPasteCoordinatesCommand()
        Dim latitude As Decimal
        Dim longitude As Decimal
        Try
            If Clipboard.ContainsText() Then
                Dim str As String = Clipboard.GetText()

                ' currentCoordinate is passed by reference, and tryParseCoordinatesFromString only
                ' assigns it on success, so a failed attempt leaves the current position
                ' unchanged.
                If tryParseCoordinatesFromString(str, currentCoordinate) Then
                    enableButtonsForCoordinate(currentCoordinate)
                ElseIf coordinate.tryConverseDual(str, latitude, longitude) Then
                    currentCoordinate = New coordinate(latitude, longitude)
                    enableButtonsForCoordinate(currentCoordinate)
                Else
                    Tools.showMessage("The program didn't detect any valid coordinates on the Windows clipboard.")
                End If
            Else
                Tools.showMessage("The clipboard doesn't contain any text")
            End If
        Catch ex As Exception
            Tools.showMessage("An error occured while reading the clipboard: " & ex.Message)
        End Try
    End Sub

    Private Sub PasteCoordinatesFromClipboardToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles mnuPasteCoordinates.Click
        runPasteCoordinatesCommand()
    End Sub

    ''' <summary>
    ''' Accepts only text that begins exactly with an XML declaration and is shorter than 10000
    ''' characters, and returns True only when exactly one coordinates element holds a valid point.
    ''' </summary>
    Private Function tryParseCoordinatesFromString(xml As String, ByRef result As coordinate) As Boolean
        If Not String.IsNullOrEmpty(xml) AndAlso xml.Length < 10000 AndAlso xml.IndexOf("<?xml") = 0 Then
            xml = xml.Trim()

            ' Parse the XML string
            Try
                Dim doc As New XmlDocument()
                ' With no resolver, external DTDs and entities named in the pasted text are not
                ' fetched while parsing.
                doc.XmlResolver = Nothing
                doc.LoadXml(xml)

                ' Create a namespace manager for XPath queries
                Dim nsManager As New XmlNamespaceManager(doc.NameTable)
                ' All three prefixes are bound to the root element's namespace, so kml:coordinates
                ' matches coordinates elements that share the root's namespace.
                nsManager.AddNamespace("gx", doc.DocumentElement.NamespaceURI)
                nsManager.AddNamespace("kml", doc.DocumentElement.NamespaceURI)
                nsManager.AddNamespace("atom", doc.DocumentElement.NamespaceURI)

                Dim found As Integer = 0
                Dim coord As coordinate = Nothing
                ' Run your XPath query
                For Each node As XmlNode In doc.SelectNodes("//kml:coordinates", nsManager)
                    ' KML writes a point as longitude,latitude,altitude, so index 1 (latitude) is
                    ' passed before index 0 (longitude) below.
                    Dim locationDetails As String() = node.InnerXml.Split(",")
                    ' An element must split into exactly three parts; a line string such as
                    ' 4.9,52.5,0 5.0,52.6,0 splits into five parts and is skipped.
                    If locationDetails.Count = 3 AndAlso coordinate.tryParse(locationDetails(1), locationDetails(0), coord) Then
                        'update geo coordinates
                        found += 1
                    End If
                Next

                ' Two valid points, for example from two placemarks, give found = 2, and the
                ' result is then left untouched.
                If found = 1 Then
                    'only return result if exactly one location can be found in the string
                    result = coord
                End If

                Return (found = 1)
            Catch ex As Exception
                ' Handle XML parsing errors, if any
            End Try
        End If

        ' Reached for text that is empty, too long, not starting with an XML declaration or not
        ' parseable, because parse errors are caught above.
        Return False
    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs)
        Dim xml As String = Clipboard.GetText()

        Dim doc As New XmlDocument()
        doc.XmlResolver = Nothing
        Try
            doc.LoadXml(xml)

            ' Create a namespace manager for XPath queries
            Dim nsManager As New XmlNamespaceManager(doc.NameTable)
            nsManager.AddNamespace("gx", doc.DocumentElement.NamespaceURI)
            nsManager.AddNamespace("kml", doc.DocumentElement.NamespaceURI)
            nsManager.AddNamespace("atom", doc.DocumentElement.NamespaceURI)

            Dim count As Integer = 0

            ' Run your XPath query
            For Each node As XmlNode In doc.SelectNodes("//kml:coordinates", nsManager)
                ' Process the selected nodes
                Dim locationDetails As String() = node.InnerXml.Split(",")

                If locationDetails.Count = 3 Then
                    'update geo coordinates
                    Dim loc As coordinate = Nothing
                    If coordinate.tryParse(locationDetails(1), locationDetails(0), loc) Then
                        MsgBox("ok")
                    End If
                End If

                count += 1
            Next
        Catch ex As Exception
            MsgBox("xml error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' One handler serves the three copy-format items in both menus; the menu's own text is what
    ''' gets copied.
    ''' </summary>
    Private Sub mnuCopyDecimalDegrees_Click(sender As Object, e As EventArgs) Handles mnuCopyDegreesMinutesSeconds.Click, mnuCopyDegreesDecimalMinutes_.Click, mnuCopyDegreesMinutesSeconds_.Click, mnuCopyDegreesDecimalMinutes.Click, mnuCopyDecimalDegrees.Click, mnuCopyDecimalDegrees_.Click
        Dim menuItem As ToolStripMenuItem = sender
        ' An empty text means no position is set, since the getCurrent functions return an empty
        ' string in that case.
        If menuItem.Text.Length > 0 Then
            Dim txt As String = menuItem.Text
            ' Holding Ctrl replaces every space with a comma, so a text A B is copied as A,B.
            If My.Computer.Keyboard.CtrlKeyDown Then
                txt = txt.Replace(" ", ",")
            End If
            Tools.copyToClipboard(txt)
        End If
    End Sub

    Private Sub ToolStripSeparator3_Click(sender As Object, e As EventArgs) Handles ToolStripSeparator3.Click

    End Sub

    Private Sub frmMain_Shown(sender As Object, e As EventArgs) Handles Me.Shown
    End Sub

    ''' <summary>
    ''' Runs on the UI thread once the viewer has started or failed to start, after the Load handler
    ''' has returned.
    ''' </summary>
    Private Sub webviewer_CoreWebView2InitializationCompleted(sender As Object, e As Microsoft.Web.WebView2.Core.CoreWebView2InitializationCompletedEventArgs) Handles webviewer.CoreWebView2InitializationCompleted
        If e.IsSuccess Then
            setToBlankPage()
        End If
        ' The viewer cannot navigate before it has started, so the file is loaded only now.
        checkCommandLineParameter()
    End Sub
End Class
