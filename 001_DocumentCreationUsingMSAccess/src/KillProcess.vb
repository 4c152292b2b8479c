Imports System.Runtime.InteropServices


Friend Module KillProcess

    <DllImport("user32.dll", EntryPoint:="GetWindowThreadProcessId", SetLastError:=True)>
    Private Function GetWindowThreadProcessId(ByVal hwnd As IntPtr, ByRef lpdwProcessId As Integer) As Integer
    End Function

    ''' <summary>
    ''' Attempts to kill the process that owns the given main window HWND.
    ''' </summary>
    ''' <param name="hWnd">Main window handle to close</param>
    ''' <returns>whether successful</returns>
    ''' <remarks>
    ''' Process determined from the main window handle, and not any other window handle, as a window
    ''' handle can be unused after the window has been closed, and can conceivably be allocated to
    ''' another process afterwards.  Therefore, we capture the process ID here first.
    ''' </remarks>
    Friend Function TryKillProcessByMainWindowHwnd(ByVal hWnd As IntPtr) As Boolean
        Dim processId As Integer
        Call GetWindowThreadProcessId(hWnd, processId)

        ' A zero id means no process was found for the handle, which is taken as the window
        ' already being gone.
        If processId = 0 Then Return True ' failed to get it, so already closed - success

        Try
            Call Process.GetProcessById(processId).Kill()
        Catch ex As Exception
            ' Any exception counts as failure, including the process having exited after its id
            ' was read.
            Return False
        End Try

        ' Kill does not wait for exit, so the process may still be running here.
        Return True ' successfully killed it
    End Function
End Module
