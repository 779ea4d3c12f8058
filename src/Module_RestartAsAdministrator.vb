Module Module_RestartAsAdministrator

    ' Save the arguments if you have to restart the program
    Friend RestartArguments As String = ""

  ''' <summary>
  ''' Returns True when already administrator and False when the user refuses. When the user
  ''' accepts, it never returns, because the process ends.
  ''' </summary>
  Friend Function EnsureAdminPrivileges() As Boolean

    ' If not administrator, call the user for permission.
    Dim allRight As Boolean = True
    If Not IsAdministrator() Then
      allRight = CallUserPermission() ' restarts as Administrator and terminates if the user accepts
      If Not allRight Then
        ' the user does not accept the restart
        Message_NoSupervisor()
        Return False
      End If
    End If

    Return True
  End Function

  ''' <summary>
  ''' Restarts as administrator with the action name as argument, when not one already.
  ''' </summary>
  Friend Function UacElevation(ByVal actionName As String) As Boolean
    RestartArguments = actionName
    Return EnsureAdminPrivileges()
  End Function

  Private Sub Message_NoSupervisor()
    Form1.Label1.Text = vbCrLf + vbCrLf
    Form1.Label1.Text += "The user has not agreed to grant supervisor privileges." + vbCrLf
    Form1.Label1.Text += vbCrLf
    Form1.Label1.Text += "Nothing was done."
    Form1.Label1.BackColor = Color.FromArgb(255, 240, 200)
    MessageBox.Show("The user has not agreed to grant supervisor privileges." + vbCrLf +
                    "Nothing was done.",
                    "Message from WinHelper",
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Information)
  End Sub

  Private Function CallUserPermission() As Boolean
    ' Call the user for permission
    If MessageBox.Show("To change this property" +
                       " the administrator privileges are required." +
                       vbCrLf + vbCrLf +
                       "Restart with administrator privileges?",
                       "Message from WinHelper",
                       MessageBoxButtons.YesNo,
                       MessageBoxIcon.Question,
                       MessageBoxDefaultButton.Button1,
                       CType(&H40000, MessageBoxOptions)) = DialogResult.Yes Then
      ' Runs before the restart because End terminates the process at once.
      Save_INI()
      RestartAsAdministrator()
      ' Never reached, because RestartAsAdministrator always ends the process.
      Return True
    Else
      Return False
    End If
  End Function

  Private Function IsAdministrator() As Boolean
    ' Check as administrator
    Dim principal As New System.Security.Principal.WindowsPrincipal(System.Security.Principal.WindowsIdentity.GetCurrent())
    Return principal.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator)
  End Function

  Private Sub RestartAsAdministrator()
    ' Start new process as administrator
    Dim strCurrentProcessFile As String
    strCurrentProcessFile = Process.GetCurrentProcess().MainModule.FileName

    Dim psi As New System.Diagnostics.ProcessStartInfo(strCurrentProcessFile)
    ' "runas" shows the UAC prompt. Declining it raises an exception, which is caught below.
    psi.Verb = "runas"                ' associates elevated rights
    psi.Arguments = RestartArguments  ' passes parameters

    ' The current process ends whether or not the new one started.
    Try
      ' Start the process as administrator:
      Process.Start(psi)
    Catch
      ' No OK from Administrator start behavior
      Message_NoSupervisor()
    End Try

    ' Exit
    End
  End Sub

End Module
