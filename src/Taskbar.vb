' Declares interop types for the Win32 shell appbar API: message codes, screen edges, the
' APPBARDATA and RECT structures, and a managed edge enum.
Option Compare Binary
Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices

Public Enum ABE As UInteger
    Left = 0
    Top = 1
    Right = 2
    Bottom = 3
End Enum

Public Enum ABM As UInteger
    [New] = 0
    Remove = 1
    QueryPos = 2
    SetPos = 3
    GetState = 4
    GetTaskbarPos = 5
    Activate = 6
    GetAutoHideBar = 7
    SetAutoHideBar = 8
    WindowPosChanged = 9
    SetState = 10
End Enum

''' <summary>
''' Sequential layout keeps fields in declared order to match the native APPBARDATA.
''' </summary>
<StructLayout(LayoutKind.Sequential)> _
Public Structure APPBARDATA
    Public cbSize As UInteger
    Public hWnd As IntPtr
    Public uCallbackMessage As UInteger
    Public uEdge As ABE
    Public rc As RECT
    Public lParam As Integer
End Structure

<StructLayout(LayoutKind.Sequential)> _
Public Structure RECT
    Public left As Integer
    Public top As Integer
    Public right As Integer
    Public bottom As Integer
End Structure

''' <summary>
''' Unknown is -1, so the rest count from 0 and line up with ABE.
''' </summary>
Public Enum TaskbarPosition
    Unknown = -1
    Left
    Top
    Right
    Bottom
End Enum
