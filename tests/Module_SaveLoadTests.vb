''' <summary>
''' Checks that Save_INI and Load_INI bring back Form1's position and ArduinoPath through the INI
''' file, and that loading pulls an off-screen position back into the working area.
''' </summary>
Public Class Module_SaveLoadTests

  <Fact>
  Public Sub SaveAndLoadBringBackPositionAndArduinoPath()
    Dim form = Global.IxdeRex.My.MyProject.Forms.Form1
    form.Location = New Point(120, 80)
    SearchArduinoPaths.ArduinoPath = "/arduino/ide"
    Save_INI()

    ' Clearing both values first proves the assertions read them from the file.
    form.Location = New Point(0, 0)
    SearchArduinoPaths.ArduinoPath = ""
    Load_INI()
    Assert.Equal(New Point(120, 80), form.Location)
    Assert.Equal("/arduino/ide", SearchArduinoPaths.ArduinoPath)
  End Sub

  <Fact>
  Public Sub FormPlacedOffTheScreenComesBackInside()
    Dim form = Global.IxdeRex.My.MyProject.Forms.Form1
    form.Location = New Point(-3000, 5000)
    Save_INI()

    Load_INI()
    Assert.True(Screen.GetWorkingArea(form).Contains(form.Bounds), form.Bounds.ToString())
  End Sub

End Class
