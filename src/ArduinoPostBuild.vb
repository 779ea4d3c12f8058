Module ArduinoPostBuild

    ''' <summary>
    ''' Same lookup order as for theme.txt: the "Program Files" path is checked before the "(x86)"
    ''' one.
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
            ' The trailing backslash is kept, e.g. "...\hardware\arduino\avr\". An empty result
            ' means platform.txt was not found.
            If IO.File.Exists(f) Then Return f.Replace("platform.txt", "")
        Next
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
            ' Quoted because "Program Files" contains a space. /select highlights the file in
            ' Explorer.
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
            If RestoreFile.UacElevation("RestoreTheFile_PlatformTxt") Then

                Try

                    ' Deleted first because File.Copy without the overwrite flag throws when the
                    ' target exists.
                    IO.File.Delete(path + "platform.txt")
                    IO.File.Copy(path + "platform_bak.txt", path + "platform.txt")

                    ' "...\hardware\arduino\avr\" becomes "...\hardware\arduino\", the folder that
                    ' is opened.
                    path = path.Replace("\avr", "")
                    Process.Start("explorer.exe", path)

                Catch ex As Exception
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
        ' An existing platform.txt is taken as an earlier patch and needs confirmation.
        If p.Length <> 0 Then
            Dim res = MessageBox.Show("The patch to the Arduino Colors was already applied." + vbCrLf + "The patch will be re-applied." + vbCrLf + vbCrLf + "Do you want to continue ?", "IxdeRex", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If res <> DialogResult.Yes Then Return
        End If

        ' This name must match a case in Form1.DecodeCommandLine exactly.
        If UacElevation("PatchTheFile_PlatformTxt") Then

            Dim path As String
trylist:
            For Each f In m_files
                path = f.Replace("platform.txt", "")
                ' A missing installation folder is skipped and the next candidate is tried.
                If Not IO.Directory.Exists(path) Then Continue For

                Try
                    If IO.File.Exists(f) = False Then
                        MessageBox.Show("File platform.txt does not exist", "IxdeRex", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    ' The backup is rebuilt from the current file on every run, so re-patching
                    ' backs up the patched contents.
                    If IO.File.Exists(path + "platform_bak.txt") Then IO.File.Delete(path + "platform_bak.txt")
                    IO.File.Copy(f, path + "platform_bak.txt")
                    IO.File.Delete(f)
                    IO.File.Copy(path + "platform_bak.txt", f)

                    For Each l In IO.File.ReadAllLines(path + "platform_bak.txt")

                        ' Each key is kept with an empty value, which blanks post-build hooks 2 to
                        ' 4. Hook 1 and other keys pass through unchanged. A commented line that
                        ' contains a key is also replaced.
                        If l.IndexOf("recipe.hooks.postbuild.2.pattern") >= 0 Then l = "recipe.hooks.postbuild.2.pattern="
                        If l.IndexOf("recipe.hooks.postbuild.3.pattern") >= 0 Then l = "recipe.hooks.postbuild.3.pattern="
                        If l.IndexOf("recipe.hooks.postbuild.4.pattern") >= 0 Then l = "recipe.hooks.postbuild.4.pattern="

                        ' Each line is written with CRLF, the last one included.
                        IO.File.AppendAllText(path + "platform.txt", l + vbCrLf)

                    Next

                    ' Only the first existing folder is handled, and Exit Sub ends the loop.
                    Process.Start("explorer.exe", path)
                    Exit Sub

                Catch ex As Exception
                    MessageBox.Show("ERROR" + vbCrLf + ex.ToString, "IxdeRex", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End Try
            Next

            ' This is reached only when no candidate folder exists. Path then holds the "(x86)"
            ' candidate, so this message always shows here.
            If path = "C:\Program Files (x86)\Arduino\hardware\arduino\avr\" Then
                MessageBox.Show("File platform.txt does not exist" + vbCrLf + "neither in 'Program Files(x86)' and neither in 'Program Files'", "IxdeRex", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If
    End Sub

End Module
