Imports Microsoft.Win32

Public Class OptionsHelpTests
    ''' <summary>
    ''' This is the program's shared settings object. Calling Reload re-reads the stored values, so
    ''' the asserts check what was saved, not only what is in memory.
    ''' </summary>
    Private ReadOnly settings As Global.quickPGE.My.MySettings = Global.quickPGE.My.MySettings.Default

    <Fact>
    Public Sub AutoLoadUrlIsToggledAndSaved()
        Using window As New MainWindow()
            ' Each click flips the option, and the new state is saved right away.
            window.Form.mnuUseAutoLoad.PerformClick()
            Assert.True(window.Form.mnuUseAutoLoad.Checked)
            settings.Reload()
            Assert.True(settings.autoLoad)

            window.Form.mnuUseAutoLoad.PerformClick()
            settings.Reload()
            Assert.False(settings.autoLoad)
        End Using
    End Sub

    <Fact>
    Public Sub ShellIntegrationWritesAndRemovesTheVerbUnderTheProgIdOfJpg()
        Const userChoice As String = "Software\Microsoft\Windows\CurrentVersion\Explorer\FileExts\.jpg\userchoice"
        Const verb As String = "Software\Classes\quickPGE.TestJpeg\shell\PgeLite"
        Using window As New MainWindow()
            ' No ProgId: nothing is written
            window.Form.mnuUseShellExtension.PerformClick()
            ' The setting is switched on even though no ProgId was found to write under.
            Assert.True(settings.useShellExtensions)
            Assert.Null(Registry.CurrentUser.OpenSubKey(verb))
            window.Form.mnuUseShellExtension.PerformClick()

            ' A made-up ProgId is set under the current user's .jpg UserChoice key. The verb is
            ' then expected under Software\Classes, below that ProgId's shell key.
            Registry.CurrentUser.CreateSubKey(userChoice).SetValue("ProgId", "quickPGE.TestJpeg")
            Try
                window.Form.mnuUseShellExtension.PerformClick()
                Using key = Registry.CurrentUser.OpenSubKey(verb)
                    Assert.Equal("Show GPS Location In Browser", key.GetValue(""))
                    ' The executable and %1 are each quoted, so paths with spaces arrive as single
                    ' arguments.
                    Assert.Equal("""" & Application.ExecutablePath & """ ""%1""", key.OpenSubKey("command").GetValue(""))
                End Using

                window.Form.mnuUseShellExtension.PerformClick()
                Assert.False(settings.useShellExtensions)
                Assert.Null(Registry.CurrentUser.OpenSubKey(verb))
            Finally
                ' The cleanup runs even after a failed assert. The False argument stops the second
                ' delete from throwing when the key is already gone.
                Registry.CurrentUser.DeleteSubKeyTree("Software\Microsoft\Windows\CurrentVersion\Explorer\FileExts\.jpg")
                Registry.CurrentUser.DeleteSubKeyTree("Software\Classes\quickPGE.TestJpeg", False)
            End Try
            Assert.Empty(window.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub AboutShowsReleaseVersionAndCopyright()
        Using window As New MainWindow()
            window.Form.mnuAbout.PerformClick()
            ' About shows exactly one message box, and MainWindow keeps its text.
            Dim about = Assert.Single(window.Messages)
            ' The release date is formatted with the current culture's short date pattern, so the
            ' expectation follows the machine's locale.
            Assert.Contains("Release: " & New Date(2023, 12, 29).ToShortDateString(), about)
            Assert.Contains("Version: 1", about)
            Assert.Contains("Copyright © 2021-2024", about)
        End Using
    End Sub
End Class
