' Polls the window under the mouse on each Timer1 tick and, when Control+Shift+K or
' Control+Shift+R is held, moves and restyles that window and then exits the application. Each
' tick resolves the pointer's window to its root ancestor, shows that handle in TextBox1, reads
' four keys through GetAsyncKeyState and passes a size and position to ResizeStartWindow. The K
' path takes its size from ComboBox1 and anchors the window to the bottom-left of the primary
' screen's working area. The R path stretches the window over the whole primary screen. Nothing is
' polled until Load enables the timer.
Imports System.Runtime.InteropServices

Public Class Form1

    <DllImport("user32", CharSet:=CharSet.Auto, ExactSpelling:=True, SetLastError:=True)> _
    Public Shared Function GetWindow(ByVal hwnd As IntPtr, ByVal uCmd As Integer) As IntPtr
    End Function


    Private Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    Private th As Threading.Thread
    ' detect keys
    <DllImport("user32.dll", CharSet:=CharSet.Auto, ExactSpelling:=True)> Public Shared Function GetAsyncKeyState(ByVal vkey As Integer) As Short
    End Function

    <DllImport("user32.dll")> Private Shared Function WindowFromPoint(ByVal xPoint As Int32, ByVal yPoint As Int32) As Int32
    End Function
    <DllImport("user32.dll", CharSet:=CharSet.Auto, ExactSpelling:=True)> Public Shared Function GetForegroundWindow() As Integer
    End Function
    <DllImport("user32.dll")> Private Shared Function GetAncestor(ByVal hwnd As Integer, ByVal gaFlags As UInteger) As Integer
    End Function
    ''' <summary>
    ''' GA_ROOT flag for GetAncestor: it walks the parent chain to the root, so pointing at a child
    ''' control still yields its top-level window.
    ''' </summary>
    Private Const gaRoot As Integer = 2

    ''' <summary>
    ''' Indexes for GetWindowLong and SetWindowLong: -16 selects the window style and -20 the
    ''' extended style.
    ''' </summary>
    Private GWL_STYLE As Integer = -16
    Private GWL_EXSTYLE As Integer = -20

    <DllImport("User32", CharSet:=CharSet.Auto, ExactSpelling:=True)> _
    Public Shared Function SetParent(ByVal hWndChild As IntPtr, ByVal hWndParent As IntPtr) As IntPtr
    End Function

    <DllImport("user32.dll")> _
    Private Shared Function MoveWindow(ByVal hWnd As IntPtr, _
                                       ByVal X As Integer, _
                                       ByVal Y As Integer, _
                                       ByVal nWidth As Integer, _
                                       ByVal nHeight As Integer, _
                                       ByVal bRepaint As Boolean) As Boolean


    End Function

    <DllImport("user32.dll")> Private Shared Function FindWindowEx(ByVal parentHwnd As IntPtr, ByVal childAfterHwnd As IntPtr, ByVal className As IntPtr, ByVal windowText As String) As IntPtr
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> Private Shared Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    End Function

    <DllImport("user32.dll", EntryPoint:="FindWindow", CharSet:=CharSet.Auto, SetLastError:=True)> _
Private Shared Function FindWindowByClass(ByVal lpClassName As String, ByVal zero As IntPtr) As IntPtr
    End Function

    <DllImport("user32.dll", EntryPoint:="FindWindow", CharSet:=CharSet.Auto, SetLastError:=True)> _
Private Shared Function FindWindowByCaption(ByVal zero As IntPtr, ByVal lpWindowName As String) As IntPtr
    End Function
    <DllImport("user32.dll", CharSet:=CharSet.Auto, ExactSpelling:=True)> _
        Public Shared Function GetParent(ByVal hWnd As IntPtr) As IntPtr
    End Function

    'API Variables
    Dim taskbarHeight As Integer
    Dim mSHeight As Integer
    Dim mSWidth As Integer
    Dim hwndtaskbar As Integer
    ''' <summary>
    ''' Filled by GetStartScreen from a FindWindow lookup and only displayed; it is zero when that
    ''' lookup finds nothing.
    ''' </summary>
    Dim hwndStartScreen As Integer


    <DllImport("user32.dll")> Private Shared Function GetWindowLong(ByVal hWnd As IntPtr, ByVal nIndex As Integer) As Integer
    End Function

    <DllImport("user32.dll")> Private Shared Function SetWindowLong(ByVal hWnd As IntPtr, ByVal nIndex As Integer, ByVal dwNewLong As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Style bits for GWL_STYLE and extended bits (the WS_EX_ group) for GWL_EXSTYLE share one
    ''' enum, so values repeat across the groups; for example WS_TABSTOP and WS_EX_CONTROLPARENT are
    ''' both &amp;H10000. Combine members only within their own group.
    ''' </summary>
    Public Enum WindowStyles As Long
        WS_OVERLAPPED = &H0
        WS_POPUP = &H80000000L
        WS_CHILD = &H40000000L
        WS_MINIMIZE = &H20000000L
        WS_VISIBLE = &H10000000L
        WS_DISABLED = &H8000000L
        WS_CLIPSIBLINGS = &H4000000L
        WS_CLIPCHILDREN = &H2000000L
        WS_MAXIMIZE = &H1000000L
        WS_BORDER = &H800000L
        WS_DLGFRAME = &H400000L
        WS_VSCROLL = &H200000L
        WS_HSCROLL = &H100000L
        WS_SYSMENU = &H80000L
        WS_THICKFRAME = &H40000L
        WS_GROUP = &H20000L
        WS_TABSTOP = &H10000L
        WS_MINIMIZEBOX = &H20000L
        WS_MAXIMIZEBOX = &H10000L
        WS_CAPTION = WS_BORDER Or WS_DLGFRAME
        WS_TILED = WS_OVERLAPPED
        WS_ICONIC = WS_MINIMIZE
        WS_SIZEBOX = WS_THICKFRAME
        ''' <summary>
        ''' VB resolves enum member references regardless of declaration order, so this can name
        ''' WS_OVERLAPPEDWINDOW, which is declared on the next line.
        ''' </summary>
        WS_TILEDWINDOW = WS_OVERLAPPEDWINDOW
        WS_OVERLAPPEDWINDOW = WS_OVERLAPPED Or WS_CAPTION Or WS_SYSMENU Or WS_THICKFRAME Or WS_MINIMIZEBOX Or WS_MAXIMIZEBOX
        WS_POPUPWINDOW = WS_POPUP Or WS_BORDER Or WS_SYSMENU
        WS_CHILDWINDOW = (WS_CHILD)
        '               Extended Window Styles
        WS_EX_DLGMODALFRAME = &H1
        WS_EX_NOPARENTNOTIFY = &H4
        WS_EX_TOPMOST = &H8
        WS_EX_ACCEPTFILES = &H10
        WS_EX_TRANSPARENT = &H20
        WS_EX_MDICHILD = &H40
        WS_EX_TOOLWINDOW = &H80
        WS_EX_WINDOWEDGE = &H100
        WS_EX_CLIENTEDGE = &H200
        WS_EX_CONTEXTHELP = &H400
        WS_EX_RIGHT = &H1000
        WS_EX_LEFT = &H0
        WS_EX_RTLREADING = &H2000
        WS_EX_LTRREADING = &H0
        WS_EX_LEFTSCROLLBAR = &H4000
        WS_EX_RIGHTSCROLLBAR = &H0
        WS_EX_CONTROLPARENT = &H10000
        WS_EX_STATICEDGE = &H20000
        WS_EX_APPWINDOW = &H40000
        WS_EX_OVERLAPPEDWINDOW = (WS_EX_WINDOWEDGE Or WS_EX_CLIENTEDGE)
        WS_EX_PALETTEWINDOW = (WS_EX_WINDOWEDGE Or WS_EX_TOOLWINDOW Or WS_EX_TOPMOST)
        WS_EX_LAYERED = &H80000
        WS_EX_NOINHERITLAYOUT = &H100000
        WS_EX_LAYOUTRTL = &H400000
        WS_EX_COMPOSITED = &H2000000
        WS_EX_NOACTIVATE = &H4000000
    End Enum

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label1.TextAlign = ContentAlignment.MiddleCenter
        Label1.Text = "Open Windows 8 Start (Put mouse in the Start screen)" & vbCrLf & "then press Control+Shift+K to resize." & vbCrLf & vbCrLf & "To restore to full screen, open Start screen" & vbCrLf & "put mouse in the start screen, press Contol+Shift+R." & vbCrLf & vbCrLf & "The App will exit after either choice."
        ' Enabling the timer starts polling; every tick then runs Timer1_Tick.
        Timer1.Enabled = True
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick


        ' MousePosition is in screen coordinates, which is what WindowFromPoint expects.
        Dim hw As Integer = WindowFromPoint(MousePosition.X, MousePosition.Y)


        Dim ancestor As Integer = GetAncestor(hw, gaRoot)

        ' GetAncestor returns 0 when hw is 0 or no longer valid; in that case the raw handle is
        ' kept.
        If ancestor <> 0 Then
            hw = ancestor
        End If

        TextBox1.Text = hw.ToString

        Dim ctrl, shift, K, R As Boolean

        ' A nonzero result means the key is down now, or was pressed since the previous call, so a
        ' brief press between ticks can still count.
        ctrl = (GetAsyncKeyState(Keys.ControlKey) <> 0)
        shift = (GetAsyncKeyState(Keys.ShiftKey) <> 0)
        K = (GetAsyncKeyState(Keys.K) <> 0)
        R = (GetAsyncKeyState(Keys.R) <> 0)

        ' Non-short-circuit And on Booleans: all three keys must register in the same tick.
        If ctrl And shift And K Then


            ' The working area leaves out the taskbar's space, so a bottom taskbar shortens this
            ' height.
            Dim mHeight As Integer = Screen.PrimaryScreen.WorkingArea.Height
            Dim xheight, xwidth As Integer
            ' Placeholder text, which means no size has been chosen.
            If ComboBox1.Text = "Choose a Window Size..." Then
                xwidth = 800
                xheight = 600


            Else

                ' The entry must read width*height, e.g. "1024*768" gives 1024 and 768. Typed text
                ' that does not, or a cleared box, counts as no size picked, so 800*600 is used.
                Dim size() As String = Split(ComboBox1.Text, "*")
                If size.Length <> 2 OrElse Not Integer.TryParse(size(0), xwidth) OrElse Not Integer.TryParse(size(1), xheight) Then
                    xwidth = 800
                    xheight = 600
                End If
            End If
            ' Passing mHeight - xheight as the top edge puts the window's bottom edge at the
            ' working area's bottom. For example, a working height of 1040 with a 1024*768 entry
            ' gives top 272 and left 0. An entry taller than the working area gives a negative
            ' top.
            ResizeStartWindow(hw, xwidth, xheight, mHeight - xheight, 0)
            Application.Exit()
        End If


        If ctrl And shift And R Then
            ' Bounds covers the whole primary screen, taskbar included, placed at the origin.
            ResizeStartWindow(hw, Screen.PrimaryScreen.Bounds.Width, Screen.PrimaryScreen.Bounds.Height, 0, 0)
            Application.Exit()
        End If


    End Sub

    ''' <summary>
    ''' Fixed 800x600 placement at (20,20), followed by the same restyle as ResizeStartWindow.
    ''' </summary>
    Public Sub ResizeWindow(ByVal winhandle As Integer)
        MoveWindow(winhandle, 20, 20, 800, 600, True)

        Dim attributes As WindowStyles
        Dim currStyles As WindowStyles
        Dim currExStyles As WindowStyles
        currStyles = GetWindowLong(winhandle, GWL_STYLE)
        currExStyles = GetWindowLong(winhandle, GWL_EXSTYLE)
        attributes = WindowStyles.WS_VISIBLE Or WindowStyles.WS_BORDER

        ' The whole style is replaced by visible plus thin border (&H10800000), so the caption,
        ' sizing frame and any popup or child bit are dropped.
        SetWindowLong(winhandle, GWL_STYLE, attributes)

    End Sub

    ''' <summary>
    ''' The parameters list top before left, but MoveWindow takes left, top, width, height; the call
    ''' below reorders them.
    ''' </summary>
    Public Sub ResizeStartWindow(ByVal winhandle As Integer, ByVal xwidth As Integer, ByVal xheight As Integer, ByVal xtop As Integer, ByVal xleft As Integer)
        ' The move happens before the restyle, so the style change is applied to the new geometry.
        MoveWindow(winhandle, xleft, xtop, xwidth, xheight, True)

        Dim attributes As WindowStyles
        Dim currStyles As WindowStyles
        Dim currExStyles As WindowStyles
        currStyles = GetWindowLong(winhandle, GWL_STYLE)
        currExStyles = GetWindowLong(winhandle, GWL_EXSTYLE)
        attributes = WindowStyles.WS_VISIBLE Or WindowStyles.WS_BORDER

        SetWindowLong(winhandle, GWL_STYLE, attributes)

    End Sub

    ''' <summary>
    ''' Builds a new 800x600 form at (32,32) and makes the given window its child.
    ''' </summary>
    Public Sub TrapWindow(ByVal winhandle As Integer)
        Dim FRM As New Form
        FRM.Top = 32
        FRM.Left = 32
        FRM.Size = New Size(800, 600)
        ' Reading FRM.Handle creates the form's native window, so a valid parent exists before the
        ' form is shown.
        SetParent(winhandle, FRM.Handle)
        FRM.Update()
        FRM.Visible = True
        FRM.Show()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        GetStartScreen()

    End Sub

    Private Sub GetTaskbar()
        ' Constructing a Taskbar queries the shell, and its constructor throws if the position
        ' query fails.
        Dim T As Taskbar = New Taskbar()
        taskbarHeight = T.Bounds.Height
        Dim mTop As Integer
        Dim mLeft As Integer
        ' Would place this form with its bottom edge on the taskbar's top edge.
        mTop = T.Bounds.Top - Me.Height
        mLeft = T.Bounds.Left
    End Sub

    Private Sub GetStartScreen()

        ' Both the class and the title must match; FindWindow returns 0 when no such window
        ' exists.
        hwndStartScreen = CInt(FindWindow("ImmersiveLauncher", "Start menu"))
        TextBox2.Text = hwndStartScreen.ToString

    End Sub

End Class
