' Main window that routes button clicks and command-line arguments to the theme and platform patch
' modules. A named mutex checked at load ends a second instance at once. Loading reads the INI
' settings with EventsAreEnabled off, so LocationChanged skips position limiting until it is on
' again. DecodeCommandLine then runs any operation named in the first argument, and closing saves
' the INI settings and ends the process.
Partial Friend Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Created with the form and held in this field for its lifetime; the first instance to take it
    ''' in AlreadyRunning keeps ownership until its process ends.
    ''' </summary>
    Dim m As New System.Threading.Mutex(False, "IxdeRexMutex")

    ' ------------------------------------------------------------------------------------------------
    ' Prevent more than one instance
    ' ------------------------------------------------------------------------------------------------
    Private Function AlreadyRunning() As Boolean
        ' A zero timeout tests ownership without waiting; False means another process holds the
        ' named mutex.
        If m.WaitOne(0, False) = False Then
            Return True
        End If
        Return False
    End Function

    ' --------------------------------------------------------------------------------------------------
    ' On Load
    ' --------------------------------------------------------------------------------------------------
    Private Sub Form_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' End stops the process at once, before the INI is loaded or anything is saved.
        If AlreadyRunning() Then End

        ' Initialize colors and controls
        Module_SaveLoad.EventsAreEnabled = False                                ' Disable events during load
        Load_INI()                                                              ' Load the INI file
        Me.Text = AppTitleAndVersion("")                                        ' Update Window text
        EventsAreEnabled = True                                                 ' Enable events
        Me.Refresh()
        Me.Opacity = 1                                                          ' Form invisible until it is positioned

        Label1.Text = vbCrLf + "This application improves the Arduino IDE versions 1.xxx" + vbCrLf + vbCrLf _
                     + "Use the green button to modify the Arduino IDE colors" + vbCrLf + vbCrLf
        Label1.Text += "The patched file is:" + vbCrLf + "  C:\Program Files (x86)\Arduino\lib\theme\theme.txt"

        ' Runs last, after the settings are loaded and the label text is set.
        DecodeCommandLine()

    End Sub

    ' --------------------------------------------------------------------------------------------------
    ' On Closing
    ' --------------------------------------------------------------------------------------------------
    Private Sub Form_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        CloseProgram()
    End Sub
    ''' <summary>
    ''' End terminates the process right after the save, so nothing runs after it.
    ''' </summary>
    Private Sub CloseProgram()

        ' Save the INI file
        Save_INI()
        End
    End Sub

    ' --------------------------------------------------------------------------------------------------
    ' On Location Change
    ' --------------------------------------------------------------------------------------------------
    Private Sub Form_LocationChanged(sender As Object, e As EventArgs) Handles Me.LocationChanged
        ' Position changes made while settings are loading are not clamped.
        If EventsAreEnabled = False Then Return
        LimitFormPosition(Me)        ' Limit Position to screen area
    End Sub

    ' --------------------------------------------------------------------------------------------------
    ' Command line
    ' --------------------------------------------------------------------------------------------------
    Private Sub DecodeCommandLine()
        ' args(0) is the program path, so only the first real argument is examined; the names are
        ' the strings the patch and restore methods store in RestartArguments.
        Dim args As String() = Environment.GetCommandLineArgs()
        If args.Length > 1 Then

            ' The window is shown before the operation runs so its Label1 messages are visible.
            ShowMainWindow()

            ' An unknown argument matches no case and nothing runs.
            Select Case args(1)
                Case "RestoreTheFile_ThemeTXT" : ArduinoColors.RestoreTheFile_ThemeTXT()
                Case "PatchTheFile_ThemeTXT" : ArduinoColors.PatchTheFile_ThemeTXT()
                Case "RestoreTheFile_PlatformTxt" : ArduinoPostBuild.RestoreTheFile_PlatformTxt()
                Case "PatchTheFile_PlatformTxt" : ArduinoPostBuild.PatchTheFile_PlatformTxt()
            End Select
        End If
    End Sub

    ' --------------------------------------------------------------------------------------------------
    ' Show Main Window
    ' --------------------------------------------------------------------------------------------------
    Private Sub ShowMainWindow()
        Me.Opacity = 0      ' to avoid the flash of the form position
        Me.Show()
        Me.WindowState = FormWindowState.Normal
        Me.Refresh()
        Me.Focus()
        Me.Opacity = 1
    End Sub

    ' --------------------------------------------------------------------------------------------------
    ' Button Click - Restore the original file theme.txt
    ' --------------------------------------------------------------------------------------------------
    Private Sub btn_RestoreThemeTxt_Click(sender As Object, e As EventArgs) Handles btn_RestoreThemeTxt.Click
        ' Each button goes to the ArduinoColors or ArduinoPostBuild module, not to their
        ' _ProgramFiles counterparts.
        ArduinoColors.RestoreTheFile_ThemeTXT()
    End Sub

    ' --------------------------------------------------------------------------------------------------
    ' Button Click - Open the folder containing the file theme.txt
    ' --------------------------------------------------------------------------------------------------
    Private Sub btn_OpenThemeFolder_Click(sender As Object, e As EventArgs) Handles btn_OpenThemeFolder.Click
        ArduinoColors.OpenTheFolderContainingTheFile_ThemeTXT()
    End Sub

    ' --------------------------------------------------------------------------------------------------
    ' Button Click - Change the Arduino IDE colors
    ' --------------------------------------------------------------------------------------------------
    Private Sub btn_ChangeColors_Click(sender As Object, e As EventArgs) Handles btn_ChangeColors.Click
        ArduinoColors.PatchTheFile_ThemeTXT()
    End Sub

    ' --------------------------------------------------------------------------------------------------
    ' Button Click - Restore the original platform.txt
    ' --------------------------------------------------------------------------------------------------
    Private Sub btn_RestoreOriginalPlatformTxt_Click(sender As Object, e As EventArgs) Handles btn_RestoreOriginalPlatformTxt.Click
        ArduinoPostBuild.RestoreTheFile_PlatformTxt()
    End Sub

    ' --------------------------------------------------------------------------------------------------
    ' Button Click - Open the folder containing the platform.txt file
    ' --------------------------------------------------------------------------------------------------
    Private Sub btn_OpenPlatformFolder_Click(sender As Object, e As EventArgs) Handles btn_OpenPlatformFolder.Click
        ArduinoPostBuild.OpenTheFolderContainingTheFile_PlatformTXT()
    End Sub

    ' --------------------------------------------------------------------------------------------------
    ' Button Click - Disconnect ArduHAL
    ' --------------------------------------------------------------------------------------------------
    Private Sub btn_AddDisconnectArduHAL_Click(sender As Object, e As EventArgs) Handles btn_AddDisconnectArduHAL.Click
        ArduinoPostBuild.PatchTheFile_PlatformTxt()
    End Sub

End Class
