' Stands in for System.IO.Ports.SerialPort where Daisy is not built on Windows: Mono's port never
' raises DataReceived and cannot open a pseudo-terminal. Its wire is a loopback TCP connection to the
' B1000-M stand-in, whose port number is in a file named after the COM port (e.g. "COM3") in the
' program's folder. Only the members that the form uses.
Imports System.ComponentModel
Imports System.Net.Sockets

Namespace Global.System.IO.Ports

    Public Class SerialPort
        Inherits Component

        Public Event DataReceived As SerialDataReceivedEventHandler
        Public DtrEnable As Boolean
        Public PortName As String
        Private client As TcpClient
        Private ReadOnly received As New Global.System.Text.StringBuilder

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        ''' <summary>The names of the port files in the program's folder.</summary>
        Public Shared Function GetPortNames() As String()
            Return Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "COM*").Select(Function(p) Path.GetFileName(p)).ToArray()
        End Function

        Public ReadOnly Property IsOpen As Boolean
            Get
                Return client IsNot Nothing
            End Get
        End Property

        ''' <summary>Throws, as a missing port does, where there is no port file or nobody listens.</summary>
        Public Sub Open()
            Dim port = Integer.Parse(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, PortName)))
            client = New TcpClient("127.0.0.1", port)
            received.Clear()
            Dim reader As New Global.System.Threading.Thread(AddressOf Receive) With {.IsBackground = True}
            reader.Start(client)
        End Sub

        Public Sub Close()
            If client IsNot Nothing Then client.Close()
            client = Nothing
        End Sub

        Public Sub WriteLine(ByVal text As String)
            Dim bytes = Global.System.Text.Encoding.ASCII.GetBytes(text & vbLf)
            client.GetStream().Write(bytes, 0, bytes.Length)
        End Sub

        ''' <summary>How many characters have arrived and not yet been read.</summary>
        Public ReadOnly Property BytesToRead As Integer
            Get
                SyncLock received
                    Return received.Length
                End SyncLock
            End Get
        End Property

        ''' <summary>What has arrived and not yet been read.</summary>
        Public Function ReadExisting() As String
            SyncLock received
                ReadExisting = received.ToString()
                received.Clear()
            End SyncLock
        End Function

        ''' <summary>Raises DataReceived from this background thread as bytes arrive, until the port is closed.</summary>
        Private Sub Receive(ByVal connection As Object)
            Dim buffer(255) As Byte
            Try
                Dim stream = CType(connection, TcpClient).GetStream()
                Dim count = stream.Read(buffer, 0, buffer.Length)
                Do While count > 0 AndAlso connection Is client
                    SyncLock received
                        received.Append(Global.System.Text.Encoding.ASCII.GetString(buffer, 0, count))
                    End SyncLock
                    RaiseEvent DataReceived(Me, Nothing)
                    count = stream.Read(buffer, 0, buffer.Length)
                Loop
            Catch ex As Exception
                ' Closed
            End Try
        End Sub

    End Class

End Namespace
