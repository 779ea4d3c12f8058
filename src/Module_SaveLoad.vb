Module Module_SaveLoad

  ' False while the form is placed from the INI file, so LocationChanged does nothing meanwhile.
  Friend EventsAreEnabled As Boolean = False

  ' The INI file is kept beside the program.
  Private Function IniFile() As String
    Return Application.StartupPath + "\IxdeRex.ini"
  End Function

  '----------------------------------------------------------------------------------
  'Load_INI
  '----------------------------------------------------------------------------------
  Friend Sub Load_INI()
    ' With no INI file yet, the designer's position and the default ArduinoPath stay.
    If Not IO.File.Exists(IniFile()) Then Exit Sub
    For Each line In IO.File.ReadAllLines(IniFile())
      Dim pair = line.Split(New Char() {"="c}, 2)
      Select Case pair(0)
        Case "Left" : Form1.Left = CInt(pair(1))
        Case "Top" : Form1.Top = CInt(pair(1))
        Case "ArduinoPath" : SearchArduinoPaths.ArduinoPath = pair(1)
      End Select
    Next
    LimitFormPosition(Form1)
  End Sub

  '----------------------------------------------------------------------------------
  'Save_INI
  '----------------------------------------------------------------------------------
  Friend Sub Save_INI()
    IO.File.WriteAllText(IniFile(), "[Form1]" + vbCrLf +
                                    "Left=" + Form1.Left.ToString() + vbCrLf +
                                    "Top=" + Form1.Top.ToString() + vbCrLf +
                                    "[Paths]" + vbCrLf +
                                    "ArduinoPath=" + SearchArduinoPaths.ArduinoPath + vbCrLf)
  End Sub

  Friend Function AppTitleAndVersion(ByVal text As String) As String
    Return My.Application.Info.Title + " " + My.Application.Info.Version.ToString() + text
  End Function

  '----------------------------------------------------------------------------------
  'LimitFormPosition - keeps the form inside the screen's working area
  '----------------------------------------------------------------------------------
  Friend Sub LimitFormPosition(ByVal f As Form)
    Dim area = Screen.GetWorkingArea(f)
    Dim x = Math.Max(area.Left, Math.Min(f.Left, area.Right - f.Width))
    Dim y = Math.Max(area.Top, Math.Min(f.Top, area.Bottom - f.Height))
    ' Moving the form raises LocationChanged again, so it is moved only when it must.
    If x <> f.Left OrElse y <> f.Top Then f.Location = New Point(x, y)
  End Sub

End Module
