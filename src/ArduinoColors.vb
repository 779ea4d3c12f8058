''' <summary>
''' Patches, restores and opens the IDE's theme.txt colour file, in two modules that each offer the
''' same three operations. ArduinoColors_ProgramFiles looks for theme.txt at two fixed install paths
''' and keeps the first original as theme_bak.txt. It rebuilds theme.txt line by line from that
''' backup with fixed colour values, after UacElevation returns True. ArduinoColors takes its folder
''' from SearchArduinoPaths, keeps a theme_backup.txt copy, replaces three console colour lines in
''' place and reports on Form1.Label1. When a copy throws, it stores its own method name in
''' RestartArguments and calls EnsureAdminPrivileges, and Form1's command-line handling dispatches
''' on those same names.
''' </summary>
Module ArduinoColors_ProgramFiles

    ''' <summary>
    ''' Candidate theme.txt locations, checked in this order: FilePath returns the folder of the
    ''' first file that exists, and PatchTheFile_ThemeTXT patches only the first candidate whose
    ''' folder exists.
    ''' </summary>
    Private m_files As String() = {
                                   "C:\Program Files\Arduino\lib\theme\theme.txt",
                                   "C:\Program Files (x86)\Arduino\lib\theme\theme.txt"
                                  }

    ' --------------------------------------------------------------------------------------------------
    ' Helper
    ' --------------------------------------------------------------------------------------------------
    Private Function FilePath() As String
        ' Cutting the file name leaves the folder with its trailing backslash, e.g. C:\Program
        ' Files\Arduino\lib\theme\theme.txt gives C:\Program Files\Arduino\lib\theme\, so callers
        ' append file names directly.
        For Each f In m_files
            If IO.File.Exists(f) Then Return f.Replace("theme.txt", "")
        Next
        ' An empty string means neither candidate file exists; each caller tests for it with
        ' Length.
        Return ""
    End Function

    ' --------------------------------------------------------------------------------------------------
    ' Open the folder containing the patched theme.txt
    ' --------------------------------------------------------------------------------------------------
    Public Sub OpenTheFolderContainingTheFile_ThemeTXT()
        Dim path = FilePath()
        If path.Length = 0 Then
            MessageBox.Show("The patch to Arduino was not yet applied." + vbCrLf + "Use first the green button", "IxdeRex", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' The /select switch opens the folder with theme.txt highlighted; the quotes keep the
            ' spaced path as one argument.
            Process.Start("explorer.exe", "/select,""" + path + "theme.txt" + """")
        End If
    End Sub

    ' --------------------------------------------------------------------------------------------------
    ' Restore the file theme.txt
    ' --------------------------------------------------------------------------------------------------
    Public Sub RestoreTheFile_ThemeTXT()

        Dim path = FilePath()
        If path.Length = 0 Then
            MessageBox.Show("The patch to Arduino was not applied. Nothing to restore.", "IxdeRex", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else

            Dim res = MessageBox.Show("The file theme.txt will be overwritten with the default theme" + vbCrLf + "The patch will be lost." + vbCrLf + vbCrLf + "If you have a backup copy you can overwrite it now" + vbCrLf + "or answer no and copy it later." + vbCrLf + vbCrLf + "Do you want to restore theme.txt ?", "IxdeRex", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If res <> DialogResult.Yes Then Return

            'Unlock and open the folder containing this theme.txt
            If UacElevation("RestoreTheFile_ThemeTXT") Then

                Try

                    ' With the overwrite flag theme.txt is replaced only once the backup is found.
                    IO.File.Copy(path + "theme_bak.txt", path + "theme.txt", True)

                    ' Removing \theme turns C:\Program Files\Arduino\lib\theme\ into C:\Program
                    ' Files\Arduino\lib\, so the explorer window opens on the parent folder.
                    path = path.Replace("\theme", "")
                    Process.Start("explorer.exe", path)

                Catch ex As Exception
                    ' A missing theme_bak.txt throws before anything is written, so theme.txt is
                    ' left as it was.
                    MessageBox.Show("ERROR when overwriting the file theme.txt" + vbCrLf + ex.ToString, "IxdeRex", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Try

            End If
        End If
    End Sub

    ' --------------------------------------------------------------------------------------------------
    ' Patch the file theme.txt
    ' --------------------------------------------------------------------------------------------------
    Public Sub PatchTheFile_ThemeTXT()

        Dim p = FilePath()
        ' A theme_bak.txt beside the theme.txt found by FilePath marks an earlier patch, so the
        ' user must confirm before it runs again.
        If p.Length <> 0 AndAlso IO.File.Exists(p + "theme_bak.txt") Then
            Dim res = MessageBox.Show("The patch to the Arduino Colors was already applied." + vbCrLf + "The patch will be re-applied." + vbCrLf + vbCrLf + "Do you want to continue ?", "IxdeRex", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If res <> DialogResult.Yes Then Return
        End If

        ' Nothing below runs unless UacElevation, given this method's name, returns True.
        If UacElevation("PatchTheFile_ThemeTXT") Then

            Dim path As String
            For Each f In m_files
                path = f.Replace("theme.txt", "")
                ' A missing install folder moves on to the next candidate; an existing folder
                ' without theme.txt stops the method at the check below instead.
                If Not IO.Directory.Exists(path) Then Continue For

                Try

                    If IO.File.Exists(f) = False Then
                        MessageBox.Show("File theme.txt does not exist", "IxdeRex", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    ' The backup is made only once, so it keeps the unpatched theme.txt and every
                    ' patch starts from it.
                    If Not IO.File.Exists(path + "theme_bak.txt") Then IO.File.Copy(f, path + "theme_bak.txt")
                    ' From here theme.txt is rebuilt by appending, so it holds only what the loop
                    ' below has written so far.
                    IO.File.Delete(f)

                    ' Each backup line is copied unchanged unless it contains one of the keys
                    ' below anywhere in it; then the whole line becomes that key with a fixed
                    ' colour, and only the first matching branch applies.
                    For Each l In IO.File.ReadAllLines(path + "theme_bak.txt")

                        If l.IndexOf("editor.bgcolor") >= 0 Then
                            l = "editor.bgcolor=#FFFFFF"

                        ElseIf l.IndexOf("editor.fgcolor") >= 0 Then
                            l = "editor.fgcolor=#000088"

                        ElseIf l.IndexOf("editor.linenumber.bgcolor") >= 0 Then
                            l = "editor.linenumber.bgcolor=#D2D2D2"

                        ElseIf l.IndexOf("editor.linenumber.fgcolor") >= 0 Then
                            l = "editor.linenumber.fgcolor=#000000"

                        ElseIf l.IndexOf("console.bgcolor") >= 0 Then
                            l = "console.bgcolor=#FFCC99"

                        ElseIf l.IndexOf("console.error.fgcolor") >= 0 Then
                            l = "console.error.fgcolor=#990000"

                        ElseIf l.IndexOf("console.fgcolor") >= 0 Then
                            l = "console.fgcolor=#000000"

                        ElseIf l.IndexOf("editor.caret.color") >= 0 Then
                            l = "editor.caret.color=#FF0000"

                        ElseIf l.IndexOf("editor.linehighlight.color") >= 0 Then
                            l = "editor.linehighlight.color=#B2D7FF"

                        ElseIf l.IndexOf("editor.selection.color") >= 0 Then
                            l = "editor.selection.color=#C4C4C4"
                        End If

                        ' Every line is written with CRLF whatever endings the backup used, each
                        ' call reopening the file to append.
                        IO.File.AppendAllText(path + "theme.txt", l + vbCrLf)

                    Next

                    ' Exit Sub after the first patched folder leaves the second candidate
                    ' untouched.
                    Process.Start("explorer.exe", path)
                    Exit Sub

                Catch ex As Exception
                    ' An exception ends the method without trying the other candidate folder.
                    MessageBox.Show("ERROR" + vbCrLf + ex.ToString, "IxdeRex", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End Try
            Next

            ' The loop falls through only when no candidate folder exists, and path then still
            ' holds the last candidate's folder, so this test holds and the warning is shown.
            If path = "C:\Program Files (x86)\Arduino\lib\theme\" Then
                MessageBox.Show("File theme.txt does not exist" + vbCrLf + "neither in 'Program Files(x86)' and neither in 'Program Files'", "IxdeRex", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If
    End Sub

End Module

Module ArduinoColors
  '----------------------------------------------------------------------------------
  'OpenTheFolderContainingTheFile_ThemeTXT
  '----------------------------------------------------------------------------------
  Friend Sub OpenTheFolderContainingTheFile_ThemeTXT()
    ' Each operation in this module needs TestArduinoExePath to return True, then uses
    ' SearchArduinoPaths.ThemeFilePath as a folder to which file names are appended directly.
    If Not SearchArduinoPaths.TestArduinoExePath() Then Exit Sub
    If System.IO.Directory.Exists(SearchArduinoPaths.ThemeFilePath) Then
      ' Process.Start on a folder path opens it in the shell's file browser.
      Process.Start(SearchArduinoPaths.ThemeFilePath)
    End If
  End Sub

  '----------------------------------------------------------------------------------
  'RestoreTheFile_ThemeTXT
  '----------------------------------------------------------------------------------
  Friend Sub RestoreTheFile_ThemeTXT()
    If Not SearchArduinoPaths.TestArduinoExePath() Then Exit Sub
    Dim file As String = SearchArduinoPaths.ThemeFilePath + "theme.txt"
    Dim fileBackup As String = SearchArduinoPaths.ThemeFilePath + "theme_backup.txt"

    If IO.File.Exists(fileBackup) Then
      Try
        ' Overwrite is allowed and the backup itself is kept, so a restore can be repeated.
        IO.File.Copy(fileBackup, file, True)
        Form1.Label1.Text = vbCrLf +
                            ">>> SUCCESS <<<" + vbCrLf +
                            "The ""theme.txt"" file has been restored" +
                            " from  ""theme_backup.txt"" file."
        ' Pale green marks success here; the pale amber below marks a warning or nothing done.
        Form1.Label1.BackColor = Color.FromArgb(210, 255, 210)
      Catch
        ' The stored name is one that Form1.DecodeCommandLine matches, which calls this method
        ' again when the program gets it as its first argument.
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
    ' The file is read whole so the replacements below see all of it, and the reader is closed
    ' before the same file is rewritten.
    Dim reader = New System.IO.StreamReader(file)
    str_orig = reader.ReadToEnd()
    reader.Close()

    ' The leading LF ties the match to the start of a line other than the first and to the exact
    ' spacing around =; after a patch the line reads #FFFFFF, so a second run takes the Else
    ' branch and keeps the backup as it is.
    If str_orig.Contains(vbLf + "console.color = #000000") Then
      Try
        ' The backup is overwritten on every run that reaches here, so each copy made is of a file
        ' that still contains the original console.color line.
        My.Computer.FileSystem.CopyFile(file, fileBackup, True)
        Form1.Label1.Text += vbCrLf + vbCrLf
        Form1.Label1.Text += "The file has been copied for backup as:"
        Form1.Label1.Text += vbCrLf + fileBackup
      Catch
        ' When the copy fails, this method's name is stored and admin rights are requested; the
        ' patch goes on below only if EnsureAdminPrivileges returns True.
        RestartArguments = "PatchTheFile_ThemeTXT"
        If Not EnsureAdminPrivileges() Then Exit Sub
      End Try

      ' Replace changes every occurrence; the two further replacements need not match, so a file
      ' with only the console.color line still ends with the success message.
      Dim str_patched As String =
        str_orig.Replace(vbLf + "console.color = #000000", vbLf + "console.color = #FFFFFF")

      str_patched = str_patched.Replace(vbLf + "console.output.color = #eeeeee", vbLf + "console.output.color = #000000")
      str_patched = str_patched.Replace(vbLf + "console.error.color = #E34C00", vbLf + "console.error.color = #E00000")

      ' Creating the StreamWriter on the path replaces the file's previous contents with
      ' str_patched.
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
