' Stand-in for the main program that RunScreenSaver starts, which is not part of this project:
' it prints the path it was started from and the arguments it got, then exits.
Public Module Program
  Sub Main(ByVal args As String())
    Console.WriteLine(Reflection.Assembly.GetEntryAssembly().Location & " " & String.Join(" ", args))
  End Sub
End Module
