Module ArduinoColors
  '----------------------------------------------------------------------------------
  'OpenTheFolderContainingTheFile_ThemeTXT
  '----------------------------------------------------------------------------------
  Friend Sub OpenTheFolderContainingTheFile_ThemeTXT()
    ' TestArduinoExePath sets ThemeFilePath, so it must run before ThemeFilePath is read.
    If Not SearchArduinoPaths.TestArduinoExePath() Then Exit Sub
    If System.IO.Directory.Exists(SearchArduinoPaths.ThemeFilePath) Then
      Process.Start(SearchArduinoPaths.ThemeFilePath)
    End If
  End Sub

  '----------------------------------------------------------------------------------
  'RestoreTheFile_ThemeTXT
  '----------------------------------------------------------------------------------
  Friend Sub RestoreTheFile_ThemeTXT()
    If Not SearchArduinoPaths.TestArduinoExePath() Then Exit Sub
    ' ThemeFilePath ends with a backslash, so file names are appended directly.
    Dim file As String = SearchArduinoPaths.ThemeFilePath + "theme.txt"
    Dim fileBackup As String = SearchArduinoPaths.ThemeFilePath + "theme_backup.txt"

    If IO.File.Exists(fileBackup) Then
      Try
        IO.File.Copy(fileBackup, file, True)
        Form1.Label1.Text = vbCrLf +
                            ">>> SUCCESS <<<" + vbCrLf +
                            "The ""theme.txt"" file has been restored" +
                            " from  ""theme_backup.txt"" file."
        Form1.Label1.BackColor = Color.FromArgb(210, 255, 210)
      Catch
        RestartArguments = "RestoreTheFile_ThemeTXT"
        If Not EnsureAdminPrivileges() Then Exit Sub
      End Try
    Else
      Form1.Label1.Text = "The ""theme_backup.txt"" file is not found."
      Form1.Label1.BackColor = Color.FromArgb(255, 240, 200)
    End If
  End Sub

  '----------------------------------------------------------------------------------
  'PatchTheFile_ThemeTXT
  '----------------------------------------------------------------------------------
  Friend Sub PatchTheFile_ThemeTXT()
    If Not SearchArduinoPaths.TestArduinoExePath() Then Exit Sub

    Dim file As String = SearchArduinoPaths.ThemeFilePath + "theme.txt"
    Dim fileBackup As String = SearchArduinoPaths.ThemeFilePath + "theme_backup.txt"

    If IO.File.Exists(file) Then
      Form1.Label1.Text = "The path is valid: " + vbCrLf + file
    Else
      Form1.Label1.Text = "Path not found: " + vbCrLf + file
      Form1.Label1.BackColor = Color.FromArgb(255, 240, 200)
      Exit Sub
    End If

    Dim str_orig As String
    Dim reader = New System.IO.StreamReader(file)
    str_orig = reader.ReadToEnd()
    reader.Close()

    ' The default black console color marks an unpatched file. After patching it is gone, so a
    ' second run reports the colors as already corrected.
    If str_orig.Contains(vbLf + "console.color = #000000") Then
      Try
        ' This overwrites on every run, but it runs only while the marker is present. The backup
        ' therefore always holds an unpatched copy.
        My.Computer.FileSystem.CopyFile(file, fileBackup, True)
        Form1.Label1.Text += vbCrLf + vbCrLf
        Form1.Label1.Text += "The file has been copied for backup as:"
        Form1.Label1.Text += vbCrLf + fileBackup
      Catch
        RestartArguments = "PatchTheFile_ThemeTXT"
        If Not EnsureAdminPrivileges() Then Exit Sub
      End Try

      ' Matches need the exact "key = value" spacing at a line start. Any other values are left
      ' untouched.
      Dim str_patched As String =
        str_orig.Replace(vbLf + "console.color = #000000", vbLf + "console.color = #FFFFFF")

      str_patched = str_patched.Replace(vbLf + "console.output.color = #eeeeee", vbLf + "console.output.color = #000000")
      str_patched = str_patched.Replace(vbLf + "console.error.color = #E34C00", vbLf + "console.error.color = #E00000")

      Dim writer = New System.IO.StreamWriter(file)
      writer.Write(str_patched)
      writer.Close()

      Form1.Label1.Text += vbCrLf + vbCrLf + ">>> SUCCESS <<<" + vbCrLf + "Arduino IDE colors are improved." + vbCrLf
      Form1.Label1.Text += "To see the new colors close and reopen the Arduino IDE."
      Form1.Label1.BackColor = Color.FromArgb(210, 255, 210)

    Else
      Form1.Label1.Text += vbCrLf + vbCrLf + "The line: ""console.color = #000000"" has not been found in the file." + vbCrLf + vbCrLf
      Form1.Label1.Text += "The colors have probably already been corrected."
      Form1.Label1.BackColor = Color.FromArgb(255, 240, 200)
    End If
  End Sub
End Module
