Imports System.Runtime.InteropServices

''' <summary>
''' A Windows job object that kills its processes when it is closed. Off Windows there are no job
''' objects, and it does nothing.
''' </summary>
Friend Class Job
    Implements IDisposable

    Private Const JobObjectExtendedLimitInformation As Integer = 9
    Private Const JOB_OBJECT_LIMIT_KILL_ON_JOB_CLOSE As UInteger = &H2000UI
    Private _handle As IntPtr = IntPtr.Zero

    Friend Sub New()
        If Not Unmanaged.IsWindows Then Return
        _handle = CreateJobObject(IntPtr.Zero, Nothing)
        ' JOBOBJECT_EXTENDED_LIMIT_INFORMATION: LimitFlags sits at offset 16 of its basic part.
        Dim size As Integer = If(IntPtr.Size = 8, 144, 112)
        Dim info As IntPtr = Marshal.AllocHGlobal(size)
        Try
            For i As Integer = 0 To size - 1
                Marshal.WriteByte(info, i, 0)
            Next
            Marshal.WriteInt32(info, 16, CInt(JOB_OBJECT_LIMIT_KILL_ON_JOB_CLOSE))
            SetInformationJobObject(_handle, JobObjectExtendedLimitInformation, info, CUInt(size))
        Finally
            Marshal.FreeHGlobal(info)
        End Try
    End Sub

    Friend Function AddProcess(processHandle As IntPtr) As Boolean
        If Not Unmanaged.IsWindows Then Return False
        Return AssignProcessToJobObject(_handle, processHandle)
    End Function

    ''' <summary>
    ''' The id of the process that owns the window. Off Windows the add-in's windows belong to
    ''' this process.
    ''' </summary>
    Friend Shared Function GetWindowThreadProcessId(hWnd As IntPtr, ByRef processId As UInteger) As UInteger
        If Not Unmanaged.IsWindows Then
            processId = CUInt(Process.GetCurrentProcess().Id)
            Return 0
        End If
        Return NativeGetWindowThreadProcessId(hWnd, processId)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If _handle <> IntPtr.Zero Then
            CloseHandle(_handle)
            _handle = IntPtr.Zero
        End If
    End Sub

    <DllImport("kernel32.dll", CharSet:=CharSet.Unicode)>
    Private Shared Function CreateJobObject(attributes As IntPtr, name As String) As IntPtr
    End Function

    <DllImport("kernel32.dll")>
    Private Shared Function SetInformationJobObject(job As IntPtr, infoClass As Integer, info As IntPtr, length As UInteger) As Boolean
    End Function

    <DllImport("kernel32.dll")>
    Private Shared Function AssignProcessToJobObject(job As IntPtr, process As IntPtr) As Boolean
    End Function

    <DllImport("kernel32.dll")>
    Private Shared Function CloseHandle(handle As IntPtr) As Boolean
    End Function

    <DllImport("user32.dll", EntryPoint:="GetWindowThreadProcessId")>
    Private Shared Function NativeGetWindowThreadProcessId(hWnd As IntPtr, ByRef processId As UInteger) As UInteger
    End Function
End Class
