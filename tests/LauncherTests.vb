Public Class LauncherTests
  Private Shared ReadOnly Bin As String = AppDomain.CurrentDomain.BaseDirectory
  Private Shared ReadOnly Name As String = Path.GetFileName(GetType(MainProgram.Program).Assembly.Location)

  Shared Sub New()
    ' Points Mono's file-backed registry at a folder under the test binaries; child processes
    ' inherit this variable too.
    Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Bin, "registry"))
  End Sub

  ' Lays out a fresh folder: the launcher in app, the stand-in in install and/or app, install registered
  ' or not. Returns the launcher's exit code and what the stand-in printed, with the folder's path cut off.
  Private Shared Function Launch(ByVal args As String, ByVal register As Boolean, ByVal inInstall As Boolean, ByVal beside As Boolean) As Tuple(Of Integer, String)
    ' A random folder per call keeps test runs from sharing files.
    Dim root As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Dim app As String = Directory.CreateDirectory(Path.Combine(root, "app")).FullName
    Dim install As String = Directory.CreateDirectory(Path.Combine(root, "install")).FullName
    File.Copy(Path.Combine(Bin, "RunScreenSaver.exe"), Path.Combine(app, "RunScreenSaver.exe"))
    If inInstall Then File.Copy(Path.Combine(Bin, Name), Path.Combine(install, Name))
    If beside Then File.Copy(Path.Combine(Bin, Name), Path.Combine(app, Name))
    Using key As RegistryKey = Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\{5DC11B90-9F52-423B-B6BA-40CBC5348159}_is1")
      ' Passing False lets the delete succeed when the value is absent.
      If register Then key.SetValue("InstallLocation", install) Else key.DeleteValue("InstallLocation", False)
      key.Flush()
    End Using
    Dim info As New ProcessStartInfo("mono", "RunScreenSaver.exe " & args) With {.WorkingDirectory = app, .UseShellExecute = False, .RedirectStandardOutput = True}
    ' Lets Mono resolve the paths the way Windows would, whatever their case or separators.
    info.EnvironmentVariables("MONO_IOMAP") = "all"
    Using p As Process = Process.Start(info)
      ' Reading all output before WaitForExit keeps a full pipe from stalling the child.
      Dim output As String = p.StandardOutput.ReadToEnd()
      p.WaitForExit()
      Return Tuple.Create(p.ExitCode, output.Replace(root & Path.DirectorySeparatorChar, "").Trim())
    End Using
  End Function

  <Fact>
  Public Sub ScreenSaverRunsFromRegisteredFolderWithFirstSwitch()
    ' Expects only the first switch, lowercased, and the registered copy chosen over the one
    ' beside the launcher.
    Assert.Equal(Tuple.Create(0, "install\" & Name & " /s"), Launch("/S /c", True, True, True))
  End Sub

  <Fact>
  Public Sub SettingsRunBesideLauncherWhenNothingRegistered()
    ' Expects the ":1234" suffix dropped.
    Assert.Equal(Tuple.Create(0, "app\" & Name & " /c"), Launch("/c:1234", False, False, True))
  End Sub

  <Fact>
  Public Sub PreviewAndMStartNothing()
    Assert.Equal(Tuple.Create(0, ""), Launch("/p 1234", True, True, True))
    Assert.Equal(Tuple.Create(0, ""), Launch("/m", True, True, True))
  End Sub

  <Fact>
  Public Sub NoSwitchStartsWithEmptyArgument()
    Assert.Equal(Tuple.Create(0, "install\" & Name), Launch("", True, True, False))
  End Sub

  <Fact>
  Public Sub NothingRunsWhenNeitherPlaceHoldsTheProgram()
    Assert.Equal(Tuple.Create(0, ""), Launch("/s", True, False, False))
  End Sub
End Class
