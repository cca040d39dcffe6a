Imports System.Net.Sockets

''' <summary>Plays the B1000-M on the serial-port stand-in's wire: a loopback listener whose port
''' number is in the port file "COM&lt;n&gt;" beside Daisy.exe.</summary>
Public Class Device
    Implements IDisposable

    Private ReadOnly listener As New TcpListener(Net.IPAddress.Loopback, 0)
    Private ReadOnly portFile As String
    Private client As TcpClient

    Public Sub New(ByVal port As Integer)
        portFile = IO.Path.Combine(Folder, "COM" & port)
        listener.Start()
        IO.File.WriteAllText(portFile, CType(listener.LocalEndpoint, Net.IPEndPoint).Port.ToString())
        Dim t As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
        t.Start()
    End Sub

    ''' <summary>Answers each line of the newest connection with STX ACK ETX.</summary>
    Private Sub Serve()
        Try
            Do
                client = listener.AcceptTcpClient()
                Dim c = client
                Dim t As New Threading.Thread(Sub()
                                                  Dim reader As New IO.StreamReader(c.GetStream())
                                                  Do While reader.ReadLine() IsNot Nothing
                                                      Send(Chr(2) & Chr(6) & Chr(3))
                                                  Loop
                                              End Sub) With {.IsBackground = True}
                t.Start()
            Loop
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Send(ByVal record As String)
        Dim bytes = Text.Encoding.ASCII.GetBytes(record)
        client.GetStream().Write(bytes, 0, bytes.Length)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Stop()
        IO.File.Delete(portFile)
    End Sub

End Class
