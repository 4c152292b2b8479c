Imports System.Runtime.InteropServices

''' <summary>
''' Win32 window calls. Off Windows there is no user32; the calls are skipped there.
''' </summary>
Friend Module Unmanaged

    ''' <summary>
    ''' The values are the Win32 show-window command numbers and go unchanged to ShowWindow, so they
    ''' must not be renumbered.
    ''' </summary>
    Friend Enum ShowWindowCommands As Integer
        Hide = 0
        Normal = 1
        ShowMinimized = 2
        Maximize = 3
        Show = 5
        Minimize = 6
        Restore = 9
    End Enum

    ''' <summary>
    ''' Sequential layout hands the fields to user32 in declaration order, so the fields must not be
    ''' reordered.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Friend Structure WindowPlacement
        Public length As Integer
        Public flags As Integer
        Public showCmd As Integer
        Public ptMinPosition As System.Drawing.Point
        Public ptMaxPosition As System.Drawing.Point
        Public rcNormalPosition As System.Drawing.Rectangle
    End Structure

    ''' <summary>
    ''' Win32NT covers current Windows versions; on any other platform each wrapper below returns
    ''' False without calling user32.
    ''' </summary>
    Friend ReadOnly Property IsWindows As Boolean
        Get
            Return Environment.OSVersion.Platform = PlatformID.Win32NT
        End Get
    End Property

    Friend Function GetWindowPlacement(hWnd As IntPtr, ByRef placement As WindowPlacement) As Boolean
        If Not IsWindows Then Return False
        ' Win32 requires the length field to hold the structure's size before the call;
        ' Marshal.SizeOf gives the marshalled size.
        placement.length = Marshal.SizeOf(placement)
        Return NativeMethods.GetWindowPlacement(hWnd, placement)
    End Function

    Friend Function ShowWindow(hWnd As IntPtr, command As ShowWindowCommands) As Boolean
        If Not IsWindows Then Return False
        Return NativeMethods.ShowWindow(hWnd, command)
    End Function

    Friend Function SetForegroundWindow(hWnd As IntPtr) As Boolean
        If Not IsWindows Then Return False
        Return NativeMethods.SetForegroundWindow(hWnd)
    End Function

    ''' <summary>
    ''' The user32 declarations sit in a private nested class, so callers reach them only through
    ''' the platform-checked wrappers above.
    ''' </summary>
    Private Class NativeMethods
        <DllImport("user32.dll")>
        Friend Shared Function GetWindowPlacement(hWnd As IntPtr, ByRef placement As WindowPlacement) As Boolean
        End Function

        <DllImport("user32.dll")>
        Friend Shared Function ShowWindow(hWnd As IntPtr, command As ShowWindowCommands) As Boolean
        End Function

        <DllImport("user32.dll")>
        Friend Shared Function SetForegroundWindow(hWnd As IntPtr) As Boolean
        End Function
    End Class
End Module
