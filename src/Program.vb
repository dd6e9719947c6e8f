' Reads the shell taskbar's placement and state and prints them to the console. Taskbar's
' constructor does all the work. It locates the Shell_TrayWnd window and several of its child
' windows by class name, then makes two SHAppBarMessage calls that share one APPBARDATA, the first
' for the taskbar's edge and rectangle and the second for its state bits. The results sit behind
' properties with private setters, so each Taskbar is a snapshot taken at construction. ABS,
' Shell32 and User32 hold only constants and native declarations and have private constructors.
Imports System.Runtime.InteropServices

Friend Class Program
    Public Shared Sub Main(args As String())
        Dim currentTaskbar As Taskbar = New Taskbar()
        Console.WriteLine("Position: {0}, AlwaysOnTop: {1}; AutoHide: {2}; Bounds: {3}", currentTaskbar.Position, currentTaskbar.AlwaysOnTop, currentTaskbar.AutoHide, currentTaskbar.Bounds)
        ' Waits for Enter so the output stays visible.
        Console.ReadLine()
    End Sub
End Class
Public NotInheritable Class Taskbar
    Private Const ClassName As String = "Shell_TrayWnd"
    ''' <summary>
    ''' A handle stays zero when its class is not found under its parent, and a zero parent makes
    ''' the next FindWindowEx search the desktop's children instead.
    ''' </summary>
    Public tbHandle As IntPtr
    Public rbHandle As IntPtr
    Public nbHandle As IntPtr
    Public cbHandle As IntPtr
    Public dbHandle As IntPtr
    Public lbHandle As IntPtr
    Public bbHandle As IntPtr
    Public SyHandle As IntPtr
    Private m_Bounds As Rectangle
    Private m_Position As TaskbarPosition
    Private m_AlwaysOnTop As Boolean
    Private m_AutoHide As Boolean

    Public Property Bounds As Rectangle
        Get
            Return m_Bounds
        End Get
        Private Set(value As Rectangle)
            m_Bounds = value
        End Set
    End Property

    Public Property Position() As TaskbarPosition
        Get
            Return m_Position
        End Get
        Private Set(value As TaskbarPosition)
            m_Position = value
        End Set
    End Property

    ''' <summary>
    ''' Location and Size are both derived from Bounds, so they reflect the same snapshot.
    ''' </summary>
    ReadOnly Property Location() As Point
        Get
            Return Bounds.Location
        End Get
    End Property

    ReadOnly Property Size() As Size
        Get
            Return Bounds.Size
        End Get
    End Property

    Public Property AlwaysOnTop As Boolean
        Get
            Return m_AlwaysOnTop
        End Get
        Private Set(value As Boolean)
            m_AlwaysOnTop = value
        End Set
    End Property

    Public Property AutoHide As Boolean
        Get
            Return m_AutoHide
        End Get
        Private Set(value As Boolean)
            m_AutoHide = value
        End Set
    End Property

    Public Sub New()
        ' Passing Nothing for the title means any window of this class matches.
        tbHandle = User32.FindWindow(ClassName, Nothing)
        rbHandle = User32.FindWindowEx(tbHandle, IntPtr.Zero, "ReBarWindow32", Nothing)
        nbHandle = User32.FindWindowEx(tbHandle, IntPtr.Zero, "TrayNotifyWnd", Nothing)
        SyHandle = User32.FindWindowEx(nbHandle, IntPtr.Zero, "SysPager", Nothing)
        bbHandle = User32.FindWindowEx(nbHandle, IntPtr.Zero, "Button", Nothing)
        ' Two-step lookup: the task switcher under the rebar first, then the task list inside it,
        ' both with that exact title, overwriting lbHandle.
        lbHandle = User32.FindWindowEx(rbHandle, IntPtr.Zero, "MSTaskSwWClass", "Running applications")
        lbHandle = User32.FindWindowEx(lbHandle, IntPtr.Zero, "MSTaskListWClass", "Running applications")
        cbHandle = User32.FindWindowEx(nbHandle, IntPtr.Zero, "TrayClockWClass", Nothing)
        dbHandle = User32.FindWindowEx(nbHandle, IntPtr.Zero, "TrayShowDesktopButtonWClass", Nothing)

        ' Populate with initial values
        Dim abd As New APPBARDATA()
        ' The shell requires cbSize to hold the structure's size before it reads the rest of the
        ' structure.
        abd.cbSize = CUInt(Marshal.SizeOf(GetType(APPBARDATA)))
        abd.hWnd = tbHandle

        Dim ptrResult As IntPtr = Shell32.SHAppBarMessage(ABM.GetTaskbarPos, abd)
        ' GetTaskbarPos returns zero on failure, so the constructor throws rather than leave
        ' default bounds.
        If ptrResult = IntPtr.Zero Then
            Throw New InvalidOperationException()
        End If

        Position = CType(abd.uEdge, TaskbarPosition)
        ' Converts edges to a Rectangle. For example, left 0, top 1040, right 1920 and bottom 1080
        ' give Y 1040, Width 1920 and Height 40.
        Bounds = Rectangle.FromLTRB(abd.rc.left, abd.rc.top, abd.rc.right, abd.rc.bottom)

        abd.cbSize = CType(Marshal.SizeOf(GetType(APPBARDATA)), UInt32)
        ' For GetState the return value itself carries the state bits.
        ptrResult = Shell32.SHAppBarMessage(ABM.GetState, abd)
        Dim state As Integer = ptrResult.ToInt32()
        ' Each flag is tested separately. State 3 sets both flags, while state 2 sets only
        ' AlwaysOnTop.
        AlwaysOnTop = (state And ABS.AlwaysOnTop) = ABS.AlwaysOnTop
        AutoHide = (state And ABS.Autohide) = ABS.Autohide
    End Sub
End Class
''' <summary>
''' Bit flags found in the GetState result.
''' </summary>
Public NotInheritable Class ABS

    Public Const Autohide As Integer = &H1
    Public Const AlwaysOnTop As Integer = &H2


    Private Sub New()
    End Sub

End Class

Public NotInheritable Class Shell32

    Private Sub New()
    End Sub

    <DllImport("shell32.dll", SetLastError:=True)>
    Public Shared Function SHAppBarMessage(ByVal dwMessage As ABM, <[In]()> ByRef pData As APPBARDATA) As IntPtr
    End Function

End Class


Public NotInheritable Class User32

    Private Sub New()
    End Sub

    <DllImport("user32.dll", SetLastError:=True)>
    Public Shared Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    End Function
    ''' <summary>
    ''' ANSI FindWindowExA with handles as Integer and both strings marshalled as single-byte C
    ''' strings; Nothing sends a null pointer, so that criterion is ignored.
    ''' </summary>
    Declare Function FindWindowEx Lib "user32" Alias "FindWindowExA" (ByVal hWnd1 As Integer, ByVal hWnd2 As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal lpsz1 As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpsz2 As String) As Integer

    ''' <summary>
    ''' Both variants bind to FindWindow and pass IntPtr.Zero for the criterion they leave out, so
    ''' only the other one is matched.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="FindWindow", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Shared Function FindWindowByClass(ByVal lpClassName As String, ByVal zero As IntPtr) As IntPtr
    End Function

    <DllImport("user32.dll", EntryPoint:="FindWindow", CharSet:=CharSet.Auto, SetLastError:=True)>
    Public Shared Function FindWindowByCaption(ByVal zero As IntPtr, ByVal lpWindowName As String) As IntPtr
    End Function

End Class
