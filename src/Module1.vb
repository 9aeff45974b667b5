''' <summary>
''' Picks an argument from the command-line switches, finds the target executable first in the
''' install location recorded in the registry and then in this program's own folder, runs it and
''' waits for it to exit.
''' </summary>
Module Module1

  Sub Main()
    Dim cmd As String = String.Empty

    ' Switches match case-insensitively by prefix; /m or /p exits without launching, /s or /c is
    ' passed on, and no match passes an empty argument.
    For Each s As String In My.Application.CommandLineArgs()
      If s.ToLower.StartsWith("/m") Then
        Exit Sub
      ElseIf s.ToLower.StartsWith("/s") Then
        cmd = "/s"
        Exit For
      ElseIf s.ToLower.StartsWith("/c") Then
        cmd = "/c"
        Exit For
      ElseIf s.ToLower.StartsWith("/p") Then
        Exit Sub
      End If
    Next s

    ' If the value is absent, the path becomes just a backslash plus the file name, which normally
    ' fails the existence check.
    Dim installedPath As String = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\{5DC11B90-9F52-423B-B6BA-40CBC5348159}_is1", "InstallLocation", String.Empty)
    installedPath = installedPath & "\ChineseBuddy.exe"

    If System.IO.File.Exists(installedPath) Then
      RunMyExe(installedPath, cmd)
    Else
      Dim localPath As String = Application.StartupPath
      localPath = localPath & "\ChineseBuddy.exe"

      If System.IO.File.Exists(localPath) Then
        RunMyExe(localPath, cmd)
      End If
    End If

  End Sub

  Public Sub RunMyExe(ByVal path As String, ByVal argument As String)
    Try
      Dim myprocess As Process = System.Diagnostics.Process.Start(path, argument)
      ' Blocking here keeps this process alive until the launched one exits.
      myprocess.WaitForExit()
    Catch ex As Exception
      MsgBox(ex.Message)
    End Try
  End Sub
End Module
