' Stand-in for System.IO.Ports.SerialPort, compiled into PLU where the build does not run on
' Windows: Mono's SerialPort can't open a pseudo-terminal and never raises DataReceived on Linux.
' It opens the device path (PortName) through libc, reads it on a background thread and raises
' DataReceived when bytes arrive, as on Windows. It holds only the members that Form1 calls.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Threading

Namespace Global.System.IO.Ports

    Public Class SerialDataReceivedEventArgs
        Inherits EventArgs
    End Class

    Public Class SerialPort
        Inherits Component

        Private Const O_RDWR As Integer = 2
        Private Const O_NOCTTY As Integer = &H100
        Private Const O_NONBLOCK As Integer = &H800
        Private Const POLLIN As Short = 1

        <StructLayout(LayoutKind.Sequential)>
        Private Structure PollFd
            Public Fd As Integer
            Public Events As Short
            Public Revents As Short
        End Structure

        <DllImport("libc", EntryPoint:="open", SetLastError:=True)>
        Private Shared Function SysOpen(path As String, flags As Integer) As Integer
        End Function
        <DllImport("libc", EntryPoint:="close")>
        Private Shared Function SysClose(fd As Integer) As Integer
        End Function
        <DllImport("libc", EntryPoint:="read")>
        Private Shared Function SysRead(fd As Integer, buffer As Byte(), count As IntPtr) As IntPtr
        End Function
        <DllImport("libc", EntryPoint:="write")>
        Private Shared Function SysWrite(fd As Integer, buffer As Byte(), count As IntPtr) As IntPtr
        End Function
        <DllImport("libc", EntryPoint:="poll")>
        Private Shared Function SysPoll(ByRef fds As PollFd, count As UInteger, timeout As Integer) As Integer
        End Function

        ' Bytes pass as they are, one character a byte.
        Private Shared ReadOnly Latin1 As Text.Encoding = Text.Encoding.GetEncoding(28591)
        Private ReadOnly received As New Text.StringBuilder()
        Private handle As Integer = -1
        Private reader As Thread

        Public Event DataReceived(sender As Object, e As SerialDataReceivedEventArgs)

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public Property PortName As String = "COM1"
        Public Property BaudRate As Integer = 9600

        Public ReadOnly Property IsOpen As Boolean
            Get
                Return handle >= 0
            End Get
        End Property

        ''' <summary>The serial device files of this machine.</summary>
        Public Shared Function GetPortNames() As String()
            Dim names As New List(Of String)
            For Each pattern In {"ttyS*", "ttyUSB*", "ttyACM*"}
                names.AddRange(Directory.GetFiles("/dev", pattern))
            Next
            Return names.ToArray()
        End Function

        Public Sub Open()
            If IsOpen Then Throw New InvalidOperationException("The port is already open.")
            Dim fd = SysOpen(PortName, O_RDWR Or O_NOCTTY Or O_NONBLOCK)
            If fd < 0 Then Throw New IOException("The port '" & PortName & "' can't be opened (errno " & Marshal.GetLastWin32Error() & ").")
            handle = fd
            reader = New Thread(AddressOf ReadLoop) With {.IsBackground = True}
            reader.Start(fd)
        End Sub

        ''' <summary>The reader waits at most 100 ms at a time, so Close never hangs on it.</summary>
        Public Sub Close()
            If Not IsOpen Then Return
            Dim fd = handle
            handle = -1
            reader.Join()
            SysClose(fd)
        End Sub

        Public Sub Write(value As String)
            If Not IsOpen Then Throw New InvalidOperationException("The port is closed.")
            Dim bytes = Latin1.GetBytes(value)
            If SysWrite(handle, bytes, New IntPtr(bytes.Length)).ToInt64() <> bytes.Length Then
                Throw New IOException("The port '" & PortName & "' did not take the data.")
            End If
        End Sub

        Public Function ReadExisting() As String
            SyncLock received
                Dim data = received.ToString()
                received.Clear()
                Return data
            End SyncLock
        End Function

        Private Sub ReadLoop(state As Object)
            Dim fd = CInt(state)
            Dim buffer(255) As Byte
            While handle = fd
                Dim wait As New PollFd With {.Fd = fd, .Events = POLLIN}
                If SysPoll(wait, 1, 100) <= 0 Then Continue While
                Dim count = If((wait.Revents And POLLIN) <> 0, SysRead(fd, buffer, New IntPtr(buffer.Length)).ToInt32(), 0)
                If count <= 0 Then
                    ' A hang-up or an error: nothing to read, so wait before polling again.
                    Thread.Sleep(100)
                    Continue While
                End If
                SyncLock received
                    received.Append(Latin1.GetString(buffer, 0, count))
                End SyncLock
                RaiseEvent DataReceived(Me, New SerialDataReceivedEventArgs())
            End While
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            Close()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
