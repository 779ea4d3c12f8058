' Stand-in for DisconnectArduHAL.exe, the program that disconnects ArduHAL before an upload. That
' program is outside this project; this one only says that it ran, so the post-link hook that
' IxdeRex adds to platform.txt has a program to run.
Module DisconnectArduHAL
  Function Main() As Integer
    Console.WriteLine("DisconnectArduHAL stand-in: ran after the link, nothing was disconnected.")
    Return 0
  End Function
End Module
