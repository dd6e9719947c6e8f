''' <summary>
''' Gives each test a desktop file of its own for the user32/shell32 stand-in, made from the sample
''' desktop in stubs/.
''' </summary>
Friend Module TestDesktop
    Friend ReadOnly Sample As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "desktop.txt"))

    ''' <summary>Writes the desktop into a new file and points the stand-in at it.</summary>
    Friend Function UseDesktop(desktop As String) As String
        Dim file As String = Path.GetTempFileName()
        IO.File.WriteAllText(file, desktop)
        Environment.SetEnvironmentVariable("USER32_DESKTOP", file)
        Return file
    End Function
End Module
