' Every test here works on the modules' shared state (ArduinoPath, Form1), so none runs in parallel.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class ArduinoColorsTests

  ''' <summary>
  ''' The unpatched theme; Patched below is the same text with the three console color values the
  ''' patch is expected to write.
  ''' </summary>
  Private Const Original As String = "# Arduino IDE theme" + vbLf +
                                     "console.color = #000000" + vbLf +
                                     "console.output.color = #eeeeee" + vbLf +
                                     "console.error.color = #E34C00" + vbLf

  Private Const Patched As String = "# Arduino IDE theme" + vbLf +
                                    "console.color = #FFFFFF" + vbLf +
                                    "console.output.color = #000000" + vbLf +
                                    "console.error.color = #E00000" + vbLf

  <Fact>
  Public Sub PatchChangesTheConsoleColorsOnce()
    Dim folder = NewArduinoFolder(Original)
    Dim theme = Path.Combine(folder, "lib", "theme", "theme.txt")
    ' The patch and restore routines find theme.txt through this shared path, so it is pointed at
    ' the temporary folder.
    SearchArduinoPaths.ArduinoPath = folder

    ArduinoColors.PatchTheFile_ThemeTXT()
    Assert.Equal(Patched, File.ReadAllText(theme))
    ' The first patch keeps the untouched text in theme_backup.txt beside theme.txt.
    Assert.Equal(Original, File.ReadAllText(theme.Replace("theme.txt", "theme_backup.txt")))
    Assert.Contains(">>> SUCCESS <<<", Global.IxdeRex.My.MyProject.Forms.Form1.Label1.Text)

    ' A second run must leave the file unchanged and report in the label that it was already
    ' corrected.
    ArduinoColors.PatchTheFile_ThemeTXT()
    Assert.Equal(Patched, File.ReadAllText(theme))
    Assert.Contains("probably already been corrected", Global.IxdeRex.My.MyProject.Forms.Form1.Label1.Text)
  End Sub

  <Fact>
  Public Sub RestoreTakesTheBackupBack()
    Dim folder = NewArduinoFolder(Original)
    Dim theme = Path.Combine(folder, "lib", "theme", "theme.txt")
    SearchArduinoPaths.ArduinoPath = folder

    ' With no backup yet, restore only reports the missing file.
    ArduinoColors.RestoreTheFile_ThemeTXT()
    Assert.Contains("""theme_backup.txt"" file is not found", Global.IxdeRex.My.MyProject.Forms.Form1.Label1.Text)

    ' The backup gets the patched text, so a successful restore shows as theme.txt changing from
    ' Original to Patched.
    File.WriteAllText(theme.Replace("theme.txt", "theme_backup.txt"), Patched)
    ArduinoColors.RestoreTheFile_ThemeTXT()
    Assert.Equal(Patched, File.ReadAllText(theme))
  End Sub

  <Fact>
  Public Sub CommandLinePatchesThemeTxt()
    Dim folder = NewArduinoFolder(Original)
    Dim theme = Path.Combine(folder, "lib", "theme", "theme.txt")
    ' The program finds the Arduino folder in the INI file beside it, as a restarted instance does.
    RunUntil("PatchTheFile_ThemeTXT", folder, folder, Function() File.ReadAllText(theme).Contains("#FFFFFF"))
    ' RunUntil waits only for one color value, so the full comparison also checks the remaining
    ' lines.
    Assert.Equal(Patched, File.ReadAllText(theme))
  End Sub

End Class
