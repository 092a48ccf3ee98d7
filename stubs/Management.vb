' Stand-in for WMI's ManagementObjectSearcher and ManagementObject (System.Management), compiled
' into PLU where the build does not run on Windows: Mono's searcher throws NotImplementedException.
' Get yields one object a serial device of this machine (SerialPort.GetPortNames), whose "Name"
' ends in the device path in brackets, e.g. "Serial Port (/dev/ttyUSB9)", as the Plug and Play
' entries of serial ports end in "(COM3)" on Windows.
Namespace Global.System.Management

    Public Class ManagementObjectSearcher
        ''' <summary>Takes the query of Form1, "Select * from Win32_PnPEntity".</summary>
        Public Sub New(queryString As String)
        End Sub

        Public Function [Get]() As List(Of ManagementObject)
            Dim found As New List(Of ManagementObject)
            For Each device In IO.Ports.SerialPort.GetPortNames()
                found.Add(New ManagementObject("Serial Port (" & device & ")"))
            Next
            Return found
        End Function
    End Class

    Public Class ManagementObject
        Private ReadOnly name As String

        Public Sub New(deviceName As String)
            name = deviceName
        End Sub

        Default Public ReadOnly Property Item(propertyName As String) As Object
            Get
                Return If(propertyName = "Name", name, Nothing)
            End Get
        End Property
    End Class

End Namespace
