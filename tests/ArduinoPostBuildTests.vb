''' <summary>
''' Runs IxdeRex.exe as a separate process through RunUntil to check how PatchTheFile_PlatformTxt
''' and RestoreTheFile_PlatformTxt edit the AVR core's platform.txt. Each test builds a fresh user
''' folder holding a Boards Manager core tree and passes it as HOME. It then waits on a file
''' condition before comparing texts. The tests cover adding the post-link hook once with a backup,
''' restoring the backup, using the Arduino folder when two core versions exist, and leaving a file
''' without the compile section alone.
''' </summary>
Public Class ArduinoPostBuildTests

  Private Const Original As String = "name=Arduino AVR Boards" + vbLf +
                                     "version=1.8.6" + vbLf + vbLf +
                                     "## Compile c files" + vbLf +
                                     "recipe.c.o.pattern=""{compiler.path}{compiler.c.cmd}""" + vbLf

  ' The Boards Manager's folder of a core version under the user folder home.
  Private Shared Function BoardsManagerFolder(home As String, version As String) As String
    Return Path.Combine(home, "AppData", "Local", "Arduino15", "packages", "arduino", "hardware", "avr", version)
  End Function

  Private Shared Function WritePlatformTxt(folder As String, text As String) As String
    Directory.CreateDirectory(folder)
    File.WriteAllText(Path.Combine(folder, "platform.txt"), text)
    Return Path.Combine(folder, "platform.txt")
  End Function

  <Fact>
  Public Sub PatchAddsThePostLinkHookOnce()
    Dim home = NewFolder()
    Dim avr = BoardsManagerFolder(home, "1.8.6")
    Dim platform = WritePlatformTxt(avr, Original)
    Dim exe = Path.Combine(avr, "DisconnectArduHAL.exe")
    ' The hook goes after the existing blank line, with another blank line added before the
    ' compile section; it quotes the exe path inside the core folder.
    Dim patched = Original.Replace(vbLf + "## Compile c files",
                                   vbLf + "recipe.hooks.linking.postlink.01.pattern=""" + exe + """" + vbLf + vbLf + "## Compile c files")

    RunUntil("PatchTheFile_PlatformTxt", home, home, Function() File.ReadAllText(platform).Contains("postlink"))
    Assert.Equal(patched, File.ReadAllText(platform))
    Assert.True(File.Exists(exe))
    Assert.Equal(Original, File.ReadAllText(Path.Combine(avr, "platform_backup.txt")))

    ' Deleting only the exe and running again checks that the exe comes back while platform.txt
    ' still holds a single hook.
    File.Delete(exe)
    RunUntil("PatchTheFile_PlatformTxt", home, home, Function() File.Exists(exe))
    Assert.Equal(patched, File.ReadAllText(platform))
  End Sub

  <Fact>
  Public Sub RestoreTakesTheBackupBack()
    Dim home = NewFolder()
    Dim avr = BoardsManagerFolder(home, "1.8.6")
    Dim platform = WritePlatformTxt(avr, "patched")
    File.WriteAllText(Path.Combine(avr, "platform_backup.txt"), Original)

    RunUntil("RestoreTheFile_PlatformTxt", home, home, Function() File.ReadAllText(platform) = Original)
    Assert.Equal(Original, File.ReadAllText(platform))
  End Sub

  <Fact>
  Public Sub TwoBoardsManagerPlatformTxtFallBackToTheArduinoFolder()
    Dim home = NewFolder()
    Dim older = WritePlatformTxt(BoardsManagerFolder(home, "1.8.5"), Original)
    Dim newer = WritePlatformTxt(BoardsManagerFolder(home, "1.8.6"), Original)
    Dim arduino = NewArduinoFolder("")
    Dim ide = WritePlatformTxt(Path.Combine(arduino, "hardware", "arduino", "avr"), Original)

    ' The Arduino folder is given as ArduinoPath while HOME holds cores 1.8.5 and 1.8.6, so only
    ' the IDE's hardware copy should gain the hook.
    RunUntil("PatchTheFile_PlatformTxt", arduino, home, Function() File.ReadAllText(ide).Contains("postlink"))
    Assert.Contains(vbLf + "recipe.hooks.linking.postlink.01.pattern=", File.ReadAllText(ide))
    Assert.Equal(Original, File.ReadAllText(older))
    Assert.Equal(Original, File.ReadAllText(newer))
  End Sub

  <Fact>
  Public Sub PlatformTxtWithoutCompileLineIsLeftUnchanged()
    Dim home = NewFolder()
    Dim avr = BoardsManagerFolder(home, "1.8.6")
    Dim text = "name=Arduino AVR Boards" + vbLf
    Dim platform = WritePlatformTxt(avr, text)

    ' Waiting on the backup file shows the program reached platform.txt; without a compile section
    ' the text must stay as it was.
    RunUntil("PatchTheFile_PlatformTxt", home, home, Function() File.Exists(Path.Combine(avr, "platform_backup.txt")))
    Assert.Equal(text, File.ReadAllText(platform))
  End Sub

End Class
