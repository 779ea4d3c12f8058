Module TestSupport

  Friend Function NewFolder() As String
    Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Directory.CreateDirectory(folder)
    Return folder
  End Function

  ' A temporary Arduino folder holding lib/theme/theme.txt.
  Friend Function NewArduinoFolder(themeText As String) As String
    Dim folder = NewFolder()
    Directory.CreateDirectory(Path.Combine(folder, "lib", "theme"))
    File.WriteAllText(Path.Combine(folder, "lib", "theme", "theme.txt"), themeText)
    Return folder
  End Function

  ' Starts IxdeRex.exe from the tests' folder with an action as argument, as the restarted instance
  ' runs, with an INI file beside it naming the Arduino folder and HOME set to a user folder. Ends
  ' the program once done() holds (or after a minute) and a second more has passed for its writes.
  Friend Sub RunUntil(action As String, arduinoFolder As String, home As String, done As Func(Of Boolean))
    Dim folder = AppDomain.CurrentDomain.BaseDirectory
    File.WriteAllText(Path.Combine(folder, "IxdeRex.ini"), "ArduinoPath=" + arduinoFolder + vbCrLf)
    Dim info As New ProcessStartInfo(Path.Combine(folder, "IxdeRex.exe"), action) With {.UseShellExecute = False}
    info.EnvironmentVariables("HOME") = home

    Using program = Process.Start(info)
      Try
        Dim deadline = DateTime.Now.AddSeconds(60)
        While Not done() AndAlso DateTime.Now < deadline
          Threading.Thread.Sleep(200)
        End While
        Threading.Thread.Sleep(1000)
      Finally
        program.Kill()
      End Try
    End Using
  End Sub

End Module
