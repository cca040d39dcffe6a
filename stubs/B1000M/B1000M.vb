' Stands in for the B1000-M height and weight station, a device this machine has not. Started as
' "mono B1000M.exe <Daisy.exe's folder> <COM port number>", it listens on 127.0.0.1 and writes its
' port number into the file "COM<n>" in that folder, where Daisy's serial-port stand-in finds it.
' It answers every line that Daisy writes with STX ACK ETX, and sends a record for every line
' "ID weight height" typed on its standard input.
Module B1000M

    Private client As TcpClient
    Private readings As Integer

    Sub Main(ByVal args As String())
        Dim portFile = IO.Path.Combine(args(0), "COM" & args(1))
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        IO.File.WriteAllText(portFile, CType(listener.LocalEndpoint, IPEndPoint).Port.ToString())
        AddHandler Console.CancelKeyPress, Sub() IO.File.Delete(portFile)
        Dim accepter As New Threading.Thread(Sub() Accept(listener)) With {.IsBackground = True}
        accepter.Start()
        Console.WriteLine("B1000-M on COM" & args(1) & ": type ""ID weight height"", e.g. S1234567A 72.5 1.70")
        Dim line = Console.ReadLine()
        Do While line IsNot Nothing
            Dim arr = line.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            If arr.Length = 3 AndAlso client IsNot Nothing Then
                readings += 1
                Dim bmi = Math.Round(Double.Parse(arr(1)) / Double.Parse(arr(2)) ^ 2, 1)
                Send(client, Chr(2) & "ID No" & arr(0) & vbTab & readings & vbTab & arr(1) & vbTab & arr(2) & vbTab & bmi.ToString("0.0") & "." & vbTab & Chr(3))
            End If
            line = Console.ReadLine()
        Loop
        IO.File.Delete(portFile)
    End Sub

    ''' <summary>Takes the program's connections one at a time: the newest gets the readings.</summary>
    Private Sub Accept(ByVal listener As TcpListener)
        Do
            Dim c = listener.AcceptTcpClient()
            client = c
            Dim answering As New Threading.Thread(Sub() Answer(c)) With {.IsBackground = True}
            answering.Start()
        Loop
    End Sub

    Private Sub Answer(ByVal c As TcpClient)
        Try
            Dim reader As New IO.StreamReader(c.GetStream())
            Do While reader.ReadLine() IsNot Nothing
                Send(c, Chr(2) & Chr(6) & Chr(3))
            Loop
        Catch ex As IO.IOException
            ' The program has closed the port
        End Try
    End Sub

    Private Sub Send(ByVal c As TcpClient, ByVal record As String)
        Dim bytes = Text.Encoding.ASCII.GetBytes(record)
        Try
            c.GetStream().Write(bytes, 0, bytes.Length)
        Catch ex As Exception
            Console.WriteLine("The program has closed the port")
        End Try
    End Sub

End Module
