''' <summary>
''' Starts the program as its user does and lets Form1's own Timer1 tick, each test on a desktop of
''' its own. On the sample desktop the Start screen (65800) and its child (65802) cover the screen,
''' so they are under the pointer.
''' </summary>
Public Class FormTests

    ''' <summary>
    ''' The four placeholders take x, y, width and height, so a test can rebuild the exact line it
    ''' expects the Start screen to have after the program moves it; everything else in the line is
    ''' fixed.
    ''' </summary>
    Private Const StartScreen As String = "window 65800 0 {0} {1} {2} {3} 0x10800000 ImmersiveLauncher Start menu"

    ''' <summary>
    ''' Runs the program through its application framework, calls onTick after the program's first
    ''' tick and closes the form if the program did not exit; returns the desktop as the run left it.
    ''' </summary>
    Private Shared Function RunProgram(desktop As String, Optional prepare As Action(Of Form1) = Nothing, Optional onTick As Action(Of Form1) = Nothing) As String
        Dim file As String = UseDesktop(desktop)
        ' The form comes from the My.Forms default instance instead of being constructed, so
        ' prepare and the tick handler act on the form that Run shows.
        Dim form As Form1 = Global.moderStart.My.MyProject.Forms.Form1
        If prepare IsNot Nothing Then prepare(form)
        ' Closing the form on the first tick ends Run's message loop, so each test lasts exactly
        ' one tick.
        AddHandler form.Timer1.Tick,
            Sub()
                If onTick IsNot Nothing Then onTick(form)
                ' When Control+Shift+K or R has already made the program close itself, the form is
                ' disposed, so the close is skipped.
                If Not form.IsDisposed Then form.Close()
            End Sub
        Try
            ' Run blocks until the main form closes.
            Call New Global.moderStart.My.MyApplication().Run(New String() {})
        Finally
            ' Disposing in Finally, even if Run throws, makes the next My.Forms access create a
            ' fresh Form1 instead of reusing this one.
            form.Dispose()
        End Try
        ' The file is read after the run, so it includes whatever the program's window calls
        ' wrote.
        Return IO.File.ReadAllText(file)
    End Function

    <Fact>
    Public Sub StartShowsTheWindowAndTicks()
        Dim title As String = Nothing, instructions As String = Nothing, sizes As String = Nothing
        ' The values are copied out inside onTick because the form is closed and disposed once Run
        ' returns.
        RunProgram(Sample, onTick:=Sub(form)
                                       title = form.Text
                                       instructions = form.Label1.Text
                                       ' The current text comes first, then each item, so the
                                       ' expected string starts with the prompt and lists the five
                                       ' sizes in order.
                                       sizes = form.ComboBox1.Text & "|" & String.Join("|", form.ComboBox1.Items.Cast(Of String))
                                   End Sub)
        Assert.Equal("modernStart ALPHA", title)
        Assert.StartsWith("Open Windows 8 Start (Put mouse in the Start screen)" & vbCrLf & "then press Control+Shift+K to resize.", instructions)
        Assert.EndsWith("The App will exit after either choice.", instructions)
        Assert.Equal("Choose a Window Size...|1360*768|1024*768|800*600|960*704|640*480", sizes)
    End Sub

    <Fact>
    Public Sub PointerReadoutShowsTheTopLevelWindow()
        Dim readout As String = Nothing
        RunProgram(Sample, onTick:=Sub(form) readout = form.TextBox1.Text)
        ' Both 65800 and its child 65802 are under the pointer, but only the top-level handle is
        ' shown.
        Assert.Equal("65800", readout)
    End Sub

    ''' <summary>
    ''' Nothing keeps the combo box's own text, and "1024" and "1024*" have no height, so all three
    ''' fall back to 800*600; with a working area 984 high, 1024*768 is placed at y = 984 - 768 =
    ''' 216.
    ''' </summary>
    <Theory>
    <InlineData("1024*768", 1024, 768)>
    <InlineData(Nothing, 800, 600)>
    <InlineData("1024", 800, 600)>
    <InlineData("1024*", 800, 600)>
    Public Sub CtrlShiftKPinsTheChosenSizeToTheBottomLeftAndExits(choice As String, width As Integer, height As Integer)
        Dim exited As Boolean
        ' The keys line presses Control (17), Shift (16) and K (75) together.
        Dim desktop As String = RunProgram(Sample & "keys 17 16 75" & vbLf,
                                           prepare:=Sub(form) If choice IsNot Nothing Then form.ComboBox1.Text = choice,
                                           onTick:=Sub(form) exited = form.IsDisposed)
        Assert.Contains(String.Format(StartScreen, 0, Screen.PrimaryScreen.WorkingArea.Height - height, width, height), desktop)
        Assert.True(exited)
    End Sub

    <Fact>
    Public Sub CtrlShiftRGivesTheWholeScreenBackAndExits()
        Dim exited As Boolean
        Dim desktop As String = RunProgram(Sample & "keys 17 16 82" & vbLf, onTick:=Sub(form) exited = form.IsDisposed)
        ' R restores the full screen bounds at 0,0, not the working area.
        Assert.Contains(String.Format(StartScreen, 0, 0, Screen.PrimaryScreen.Bounds.Width, Screen.PrimaryScreen.Bounds.Height), desktop)
        Assert.True(exited)
    End Sub

    <Theory>
    <InlineData(True, "65800")>
    <InlineData(False, "0")>
    Public Sub WindowButtonShowsTheStartScreen(withStartScreen As Boolean, expected As String)
        Dim shown As String = Nothing
        ' A window of the same class under another caption comes first and must not be taken.
        Dim desktop As String = "window 70000 0 0 0 10 10 0x0 ImmersiveLauncher Other" & vbLf & If(withStartScreen, Sample, "")
        RunProgram(desktop, onTick:=Sub(form)
                                        form.Button1.PerformClick()
                                        shown = form.TextBox2.Text
                                    End Sub)
        Assert.Equal(expected, shown)
    End Sub

    <Fact>
    Public Sub PublicCallsMoveAndTrapAWindow()
        Dim trapHandle As IntPtr
        Dim desktop As String = RunProgram(Sample, onTick:=Sub(form)
                                                             form.ResizeWindow(65800)
                                                             form.TrapWindow(65802)
                                                             ' Single throws unless TrapWindow opened exactly one
                                                             ' form besides Form1.
                                                             Dim trap As Form = Application.OpenForms.Cast(Of Form).Single(Function(f) f IsNot form)
                                                             trapHandle = trap.Handle
                                                             trap.Close()
                                                         End Sub)
        Assert.Contains(String.Format(StartScreen, 20, 20, 800, 600), desktop)
        ' After trapping, 65802's parent is the trap form and it fills the 1280*1024 screen.
        Assert.Contains("window 65802 " & trapHandle.ToString & " 0 0 1280 1024 0x56000000 DirectUIHWND", desktop)
    End Sub
End Class
