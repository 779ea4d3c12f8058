''' <summary>
''' Adds a post-link step to the AVR build file platform.txt, restores that file or opens its
''' folder, in two modules. ArduinoPostBuild_ProgramFiles works on two fixed install paths. It keeps
''' the first original as platform_bak.txt and rebuilds platform.txt from it with the postbuild 2 to
''' 4 hook patterns emptied, after UacElevation returns True. ArduinoPostBuild resolves its paths
''' into module fields through InitAllPaths, preferring a single platform.txt under the user's
''' Arduino15 package folder and falling back to the folder from SearchArduinoPaths. Its patch
''' copies DisconnectArduHAL.exe beside platform.txt, saves platform_backup.txt once and inserts a
''' postlink hook that runs that copy; failures store the method name in RestartArguments and call
''' EnsureAdminPrivileges.
''' </summary>
Module ArduinoPostBuild_ProgramFiles

    ''' <summary>
    ''' Checked in this order: FilePath returns the folder of the first existing file, and the patch
    ''' works only on the first existing folder.
    ''' </summary>
    Private m_files As String() = {
                                   "C:\Program Files\Arduino\hardware\arduino\avr\platform.txt",
                                   "C:\Program Files (x86)\Arduino\hardware\arduino\avr\platform.txt"
                                  }
    ' --------------------------------------------------------------------------------------------------
    ' Helper
    ' --------------------------------------------------------------------------------------------------
    Private Function FilePath() As String
        For Each f In m_files
            ' Cutting the file name leaves the folder with its trailing backslash, e.g. C:\Program
            ' Files\Arduino\hardware\arduino\avr\.
            If IO.File.Exists(f) Then Return f.Replace("platform.txt", "")
        Next
        ' Empty means neither file exists, which callers report as the patch not being applied.
        Return ""
    End Function

    ' --------------------------------------------------------------------------------------------------
    ' Open the folder containing the file platform.txt
    ' --------------------------------------------------------------------------------------------------
    Public Sub OpenTheFolderContainingTheFile_PlatformTXT()
        Dim path = FilePath()
        If path.Length = 0 Then
            MessageBox.Show("The patch to Arduino was not applied." + vbCrLf + "Use the button to add ArduHAL disconnect.", "IxdeRex", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' Opens the folder with platform.txt selected; the quotes keep the spaced path as one
            ' argument.
            Process.Start("explorer.exe", "/select,""" + path + "platform.txt" + """")
        End If
    End Sub

    ' --------------------------------------------------------------------------------------------------
    ' Restore the file platform.txt
    ' --------------------------------------------------------------------------------------------------
    Public Sub RestoreTheFile_PlatformTxt()

        Dim path = FilePath()
        If path.Length = 0 Then
            MessageBox.Show("The patch to Arduino was not applied. Nothing to restore.", "IxdeRex", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else

            Dim res = MessageBox.Show("The file platform.txt will be overwritten with the default contents" + vbCrLf + "The patch will be lost." + vbCrLf + vbCrLf + "If you have a backup copy you can overwrite it now" + vbCrLf + "or answer no and copy it later." + vbCrLf + vbCrLf + "Do you want to restore platform.txt ?", "IxdeRex", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If res <> DialogResult.Yes Then Return

            'Unlock and open the folder containing this platform.txt
            If UacElevation("RestoreTheFile_PlatformTxt") Then

                Try

                    ' With the overwrite flag platform.txt is replaced only once the backup is
                    ' found.
                    IO.File.Copy(path + "platform_bak.txt", path + "platform.txt", True)

                    ' Removing \avr turns ...\hardware\arduino\avr\ into ...\hardware\arduino\, so
                    ' the explorer window shows the parent folder.
                    path = path.Replace("\avr", "")
                    Process.Start("explorer.exe", path)

                Catch ex As Exception
                    ' A missing platform_bak.txt throws before anything is written, leaving
                    ' platform.txt as it was.
                    MessageBox.Show("ERROR when overwriting the file platform.txt" + vbCrLf + ex.ToString, "IxdeRex", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Try

            End If
        End If
    End Sub

    ' --------------------------------------------------------------------------------------------------
    ' Patch the file platform.txt to disconnect ArduHAL folder
    ' --------------------------------------------------------------------------------------------------
    Public Sub PatchTheFile_PlatformTxt()

        Dim p = FilePath()
        ' A platform_bak.txt beside platform.txt marks an earlier patch and needs confirmation.
        If p.Length <> 0 AndAlso IO.File.Exists(p + "platform_bak.txt") Then
            Dim res = MessageBox.Show("The patch to the Arduino Colors was already applied." + vbCrLf + "The patch will be re-applied." + vbCrLf + vbCrLf + "Do you want to continue ?", "IxdeRex", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If res <> DialogResult.Yes Then Return
        End If

        ' Nothing is written unless UacElevation, given this method's name, returns True.
        If UacElevation("PatchTheFile_PlatformTxt") Then

            Dim path As String
            For Each f In m_files
                path = f.Replace("platform.txt", "")
                ' A missing folder moves on to the next candidate; a folder without platform.txt
                ' stops at the check below.
                If Not IO.Directory.Exists(path) Then Continue For

                Try
                    If IO.File.Exists(f) = False Then
                        MessageBox.Show("File platform.txt does not exist", "IxdeRex", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    ' The backup is made only once, so it keeps the unpatched file and every patch
                    ' starts from it.
                    If Not IO.File.Exists(path + "platform_bak.txt") Then IO.File.Copy(f, path + "platform_bak.txt")
                    ' platform.txt is deleted here and rebuilt below by appending each line of the
                    ' backup.
                    IO.File.Delete(f)

                    For Each l In IO.File.ReadAllLines(path + "platform_bak.txt")

                        ' A line containing one of these keys anywhere becomes that key with an
                        ' empty value, e.g. recipe.hooks.postbuild.3.pattern=anything becomes
                        ' recipe.hooks.postbuild.3.pattern=; other lines are kept unchanged.
                        If l.IndexOf("recipe.hooks.postbuild.2.pattern") >= 0 Then l = "recipe.hooks.postbuild.2.pattern="
                        If l.IndexOf("recipe.hooks.postbuild.3.pattern") >= 0 Then l = "recipe.hooks.postbuild.3.pattern="
                        If l.IndexOf("recipe.hooks.postbuild.4.pattern") >= 0 Then l = "recipe.hooks.postbuild.4.pattern="

                        ' Every line is written with CRLF, whatever endings the backup used.
                        IO.File.AppendAllText(path + "platform.txt", l + vbCrLf)

                    Next

                    Process.Start("explorer.exe", path)
                    ' Only the first existing folder is patched.
                    Exit Sub

                Catch ex As Exception
                    ' An exception stops the method without trying the other candidate.
                    MessageBox.Show("ERROR" + vbCrLf + ex.ToString, "IxdeRex", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End Try
            Next

            ' Reached only when no candidate folder exists; path then holds the last candidate's
            ' folder, so the warning is shown.
            If path = "C:\Program Files (x86)\Arduino\hardware\arduino\avr\" Then
                MessageBox.Show("File platform.txt does not exist" + vbCrLf + "neither in 'Program Files(x86)' and neither in 'Program Files'", "IxdeRex", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If
    End Sub

End Module

Module ArduinoPostBuild

  ''' <summary>
  ''' These path fields are shared state filled by InitAllPaths, which each public method here calls
  ''' first; the private helpers read them without resolving them again.
  ''' </summary>
  Private Path_PlatformTxtFolder As String
  Private Path_PlatformTxtFile As String
  Private Path_PlatformTxtBackupFile As String

  Private Path_DisconnectArduHalFile_Source As String
  Private Path_DisconnectArduHalFile_Destination As String
  '----------------------------------------------------------------------------------
  'InitAllPaths
  '----------------------------------------------------------------------------------
  Private Sub InitAllPaths()

    ' The folder above the desktop plus the fixed tail gives the folder searched first, e.g. a
    ' desktop at C:\Users\name\Desktop gives
    ' C:\Users\name\AppData\Local\Arduino15\packages\arduino\hardware\avr\.
    Dim k = My.Computer.FileSystem.SpecialDirectories.Desktop
    k = System.IO.Directory.GetParent(k).ToString() + "\"
    k += "AppData\Local\Arduino15\"
    k += "packages\arduino\hardware\avr\"

    ' Without that folder, the file path falls back to hardware\arduino\avr\platform.txt under
    ' SearchArduinoPaths.ArduinoPath, set without checking that the file exists.
    If Not My.Computer.FileSystem.DirectoryExists(k) Then
      If Not SearchArduinoPaths.TestArduinoExePath() Then Exit Sub
      Path_PlatformTxtFile = SearchArduinoPaths.ArduinoPath + "\hardware\arduino\avr\platform.txt"
    End If

    If My.Computer.FileSystem.DirectoryExists(k) Then
      ' FindFile returns empty unless exactly one platform.txt lies below k, and then the same
      ' fallback is used.
      Path_PlatformTxtFile = FindFile(k, "platform.txt")
      If Path_PlatformTxtFile = "" Then
        If Not SearchArduinoPaths.TestArduinoExePath() Then Exit Sub
        Path_PlatformTxtFile = SearchArduinoPaths.ArduinoPath + "\hardware\arduino\avr\platform.txt"
      End If
    End If

    ' The folder and backup name come from the chosen file by text replacement, e.g.
    ' ...\avr\platform.txt gives ...\avr\ and ...\avr\platform_backup.txt, and the executable's
    ' destination is that folder plus the source's file name.
    If Path_PlatformTxtFile <> "" Then
      Path_PlatformTxtFolder = Path_PlatformTxtFile.Replace("platform.txt", "")
      Path_PlatformTxtBackupFile = Path_PlatformTxtFile.Replace("platform.txt", "platform_backup.txt")
      ' The executable to install is taken from a Files subfolder next to the running program.
      Path_DisconnectArduHalFile_Source = Application.StartupPath + "\Files\DisconnectArduHAL.exe"
      Path_DisconnectArduHalFile_Destination = Path_PlatformTxtFolder + System.IO.Path.GetFileName(Path_DisconnectArduHalFile_Source)
    Else
      ' With no path found the fields are cleared so later checks see empty strings, and the
      ' message lists the IDE steps for installing the board package.
      Path_PlatformTxtFolder = ""
      Path_PlatformTxtFile = ""
      Path_PlatformTxtBackupFile = ""
      Path_DisconnectArduHalFile_Source = ""
      MessageBox.Show("Path not found" + vbCrLf + vbCrLf +
                      "Please run the Arduino IDE and then:" + vbCrLf +
                      "- Tools / Board ""Arduino Nano""" + vbCrLf +
                      "- Tools / Arduino Nano / Board manager..." + vbCrLf +
                      "- In Arduino AVR Boards click on the text" + vbCrLf +
                      "- In the left bottom list select the more recent version" + vbCrLf +
                      "- Press the Install Button",
                      "Message from ArduHelper")
    End If

  End Sub

  Private Function FindFile(ByVal path As String, ByVal filename As String) As String
    ' SearchAllSubDirectories looks at every level below path; a count of 0, or of 2 or more as
    ' with two version subfolders each holding platform.txt, returns empty.
    Dim listFiles As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.GetFiles(path, FileIO.SearchOption.SearchAllSubDirectories, filename)
    If listFiles.Count = 1 Then Return listFiles(0)
    Return ""
  End Function

  '----------------------------------------------------------------------------------
  'OpenTheFolderContainingTheFile_PlatformTXT
  '----------------------------------------------------------------------------------
  Friend Sub OpenTheFolderContainingTheFile_PlatformTXT()
    ' Paths are resolved again on each call, so the folder follows the current installation.
    InitAllPaths()
    If Path_PlatformTxtFolder <> "" Then
      Process.Start(Path_PlatformTxtFolder)
    End If
  End Sub

  '----------------------------------------------------------------------------------
  'RestoreTheFile_PlatformTxt
  '----------------------------------------------------------------------------------
  Friend Sub RestoreTheFile_PlatformTxt()
    InitAllPaths()

    ' File.Exists returns False for an empty path, so a failed path search takes the Else branch.
    If IO.File.Exists(Path_PlatformTxtBackupFile) Then
      Try
        ' Overwrite is allowed and the backup stays, so a restore can be repeated.
        IO.File.Copy(Path_PlatformTxtBackupFile, Path_PlatformTxtFile, True)
        Form1.Label1.Text = vbCrLf +
                  ">>> SUCCESS <<<" + vbCrLf +
                  "The ""platform.txt"" file has been restored" +
                  " from  ""platform_backup.txt"" file."
        Form1.Label1.BackColor = Color.FromArgb(210, 255, 210)
      Catch
        ' The stored name matches a case in Form1.DecodeCommandLine, which calls this method again
        ' when given it as the first argument.
        RestartArguments = "RestoreTheFile_PlatformTxt"
        If Not EnsureAdminPrivileges() Then Exit Sub
      End Try
    Else
      Form1.Label1.Text = "The ""platform_backup.txt"" file is not found."
      Form1.Label1.BackColor = Color.FromArgb(255, 240, 200)
    End If

  End Sub

  '----------------------------------------------------------------------------------
  'PatchTheFile_PlatformTxt
  '----------------------------------------------------------------------------------
  Friend Sub PatchTheFile_PlatformTxt()
    InitAllPaths()

    ' An empty file path means InitAllPaths resolved no platform.txt.
    If Path_PlatformTxtFile <> "" Then
      Form1.Label1.Text = "The path is valid: " + vbCrLf + Path_PlatformTxtFile
      Form1.Label1.Text += vbCrLf + vbCrLf
      Try
        ' The executable is copied before platform.txt is touched and the backup is taken before
        ' the patch; an exception in any of the three steps skips the rest.
        CopyTheFile_DisconnectArduHalEXE()
        BackupThePlatformFile()

        Form1.Label1.Text += "The file ""Platform.txt"" has been copied for backup." + vbCrLf
        Form1.Label1.Text += "The file ""DisconnectArduHal.exe"" has been copied." + vbCrLf + vbCrLf
        ' PatchThePlatformFile may replace the whole label text instead of appending, as when the
        ' file is already patched.
        PatchThePlatformFile(Path_PlatformTxtFile)

      Catch
        ' A rerun after elevation copies the executable again and leaves an existing backup
        ' unchanged.
        RestartArguments = "PatchTheFile_PlatformTxt"
        If Not EnsureAdminPrivileges() Then Exit Sub
      End Try
    Else
      Form1.Label1.Text = "Platform file not found."
      Form1.Label1.BackColor = Color.FromArgb(255, 240, 200)
    End If
  End Sub

  Private Sub BackupThePlatformFile()
    ' The backup is created only when absent, so it keeps the first copy taken and later patches
    ' never overwrite it.
    If Not IO.File.Exists(Path_PlatformTxtBackupFile) Then
      IO.File.Copy(Path_PlatformTxtFile, Path_PlatformTxtBackupFile)
    End If
  End Sub
  '----------------------------------------------------------------------------------
  'CopyTheFile_DisconnectArduHalEXE
  '----------------------------------------------------------------------------------
  Private Sub CopyTheFile_DisconnectArduHalEXE()
    ' Overwrite is allowed, so each patch run refreshes the executable beside platform.txt.
    IO.File.Copy(Path_DisconnectArduHalFile_Source, Path_DisconnectArduHalFile_Destination, True)
  End Sub

  '----------------------------------------------------------------------------------
  'PatchThePlatformFile
  '----------------------------------------------------------------------------------
  Private Sub PatchThePlatformFile(ByVal path As String)
    ' The file is read whole and the reader closed before the same path is rewritten below.
    Dim reader = New System.IO.StreamReader(path)
    Dim str = reader.ReadToEnd()
    reader.Close()

    ' The hook key at the start of a line marks an earlier patch, which stops a second hook line
    ' from being inserted.
    If str.Contains(vbLf + "recipe.hooks.linking.postlink.01.pattern=") Then
      Form1.Label1.Text = vbCrLf + "The ""platform.txt"" file has been already patched."
      Form1.Label1.BackColor = Color.FromArgb(255, 240, 200)
      Exit Sub
    End If

    ' The hook line is inserted before this section header; the leading LF requires the header to
    ' start a line.
    Dim find = vbLf + "## Compile c files"

    If Not str.Contains(find) Then
      Form1.Label1.Text = "Can not find the ""platform.txt"" file."
      Form1.Label1.BackColor = Color.FromArgb(255, 240, 200)
      Exit Sub
    End If

    '--------------------------------------------------------------------------
    'ADD the post-build lines after build, before upload
    '--------------------------------------------------------------------------

    Dim piece_ADD = vbLf + "recipe.hooks.linking.postlink.01.pattern="
    ' The quotes keep a destination path with spaces as one command in the hook.
    piece_ADD += """" + Path_DisconnectArduHalFile_Destination + """" ' add quotes around the path
    piece_ADD += vbLf + vbLf + "## Compile c files"
    ' E.g. ...LF## Compile c files becomes
    ' ...LFrecipe.hooks.linking.postlink.01.pattern="<folder>DisconnectArduHAL.exe"LFLF## Compile
    ' c files; Replace changes every occurrence of the header.
    str = str.Replace(find, piece_ADD)

    ' Creating the StreamWriter replaces the file's previous contents with the patched text.
    Dim writer = New System.IO.StreamWriter(path)
    writer.Write(str)
    writer.Close()

    Form1.Label1.Text += ">>> SUCCESS <<<" + vbCrLf + "The ""platform.txt"" file has been patched." + vbCrLf
    Form1.Label1.BackColor = Color.FromArgb(210, 255, 210)

  End Sub

End Module
