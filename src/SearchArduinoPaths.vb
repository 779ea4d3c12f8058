''' <summary>
''' Checks that ArduinoPath holds lib\theme\theme.txt, setting ThemeFilePath and asking the user for
''' another path until one is found or none is given.
''' </summary>
Module SearchArduinoPaths
  Friend ArduinoPath As String = "C:\Program Files (x86)\Arduino\"
  Friend ThemeFilePath As String

  Friend Function TestArduinoExePath() As Boolean

    While True
      ThemeFilePath = ArduinoPath.Trim("\"c) + "\lib\theme\"

      If System.IO.File.Exists(ThemeFilePath + "theme.txt") Then Return True

      ArduinoPath = InputBox("Path not valid: " + vbCrLf + vbCrLf +
                                  "Please input the ""ARDUINO.EXE"" path",
                                  "Message from ArduHelper")
      ' InputBox returns an empty string on Cancel, which ends the search with False.
      If ArduinoPath = "" Then Return False

    End While
    Return False ' to finish the while (never returns here)
  End Function
End Module
