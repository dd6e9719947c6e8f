''' <summary>
''' The taskbar report on the sample desktop, whose taskbar (131100) lies along the bottom of a
''' 1280*1024 screen, here set to auto-hide and always on top.
''' </summary>
Public Class TaskbarTests

    ''' <summary>
    ''' Raising the appbar state from 2 to 3 adds auto-hide to always-on-top, so the report prints
    ''' True for both.
    ''' </summary>
    Private Shared ReadOnly AutoHideOnTop As String = Sample.Replace("appbar 3 2", "appbar 3 3")

    <Fact>
    Public Sub ProgramPrintsTheTaskbarAndWaitsForEnter()
        UseDesktop(AutoHideOnTop)
        Dim output As New StringWriter()
        ' One newline is enough for the Console.ReadLine that Main ends with.
        Dim input As New StringReader(vbLf)
        Dim standardOut As TextWriter = Console.Out
        Console.SetOut(output)
        Console.SetIn(input)
        Try
            Program.Main(New String() {})
        Finally
            Console.SetOut(standardOut)
        End Try
        ' Y is 984 because the 40-pixel-high taskbar sits at the bottom of the 1024-pixel-high
        ' screen.
        Assert.Equal("Position: Bottom, AlwaysOnTop: True; AutoHide: True; Bounds: {X=0,Y=984,Width=1280,Height=40}" & Environment.NewLine, output.ToString)
        ' Peek returning -1 shows that Main consumed the newline, so it really waited for Enter.
        Assert.Equal(-1, input.Peek())
    End Sub

    <Fact>
    Public Sub ConstructorFindsTheTaskbarsWindows()
        UseDesktop(AutoHideOnTop)
        Dim bar As New Taskbar()
        Dim found As IntPtr() = {bar.tbHandle, bar.rbHandle, bar.lbHandle, bar.nbHandle, bar.cbHandle, bar.dbHandle, bar.bbHandle, bar.SyHandle}
        ' The order in this array follows the expected handles, not the order in which the fields
        ' are declared.
        Assert.Equal({131100, 131102, 131106, 131108, 131110, 131112, 131114, 131116}, found.Select(Function(h) h.ToInt32()))
    End Sub

    <Fact>
    Public Sub ConstructorThrowsWithoutATaskbar()
        UseDesktop(Sample.Replace("Shell_TrayWnd", "OtherWindow"))
        ' Renaming the class makes the taskbar lookup fail, so the position query returns zero and
        ' the constructor throws.
        Assert.Throws(Of InvalidOperationException)(Function() New Taskbar())
    End Sub
End Class
