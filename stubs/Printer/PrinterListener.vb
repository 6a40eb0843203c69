''' <summary>
''' Stand-in for a network label printer, not a real one: it listens on 127.0.0.1, accepts one
''' connection after another, writes what it receives to a log and answers each ~HS with the
''' three host status strings. The first string carries the length last set with ^LL.
''' </summary>
Public Class PrinterListener
    Implements IDisposable

    Private Const STX As Char = ChrW(2)
    Private Const ETX As Char = ChrW(3)
    Private ReadOnly listener As TcpListener
    Private ReadOnly log As TextWriter
    Private ReadOnly finished As New Concurrent.BlockingCollection(Of String)
    Private labelLength As Integer = 0

    ''' <summary>
    ''' Starts listening at port on 127.0.0.1 (0 takes a free port) and writes what arrives to log.
    ''' </summary>
    Public Sub New(ByVal port As Integer, ByVal log As TextWriter)
        Me.log = log
        listener = New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Dim serving As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
        serving.Start()
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    ''' <summary>
    ''' Waits at most five seconds for the next connection to end and returns all that it sent,
    ''' or Nothing when none ended in time.
    ''' </summary>
    Public Function TakeConnection() As String
        Dim received As String = Nothing
        finished.TryTake(received, 5000)
        Return received
    End Function

    Private Sub Serve()
        Try
            Do
                Using client As TcpClient = listener.AcceptTcpClient()
                    Try
                        finished.Add(Receive(client.GetStream()))
                    Catch ex As IOException
                        ' The client broke the connection; the printer waits for the next one.
                    End Try
                End Using
            Loop
        Catch ex As SocketException
            ' Dispose stopped the listener while it waited.
        Catch ex As InvalidOperationException
            ' Dispose stopped the listener before it waited (ObjectDisposedException among them).
        End Try
    End Sub

    Private Function Receive(ByVal stream As NetworkStream) As String
        Dim received As New StringBuilder
        Dim buffer(4095) As Byte
        Dim count As Integer = stream.Read(buffer, 0, buffer.Length)
        While count > 0
            Dim text As String = Encoding.Latin1.GetString(buffer, 0, count)
            log.Write(text)
            For Each command As Match In Regex.Matches(text, "\^LL(\d+)|~HS")
                If command.Value = "~HS" Then
                    Dim answer As String = STX & "030,0,0," & labelLength.ToString("0000") & ",000,0,0,0,000,0,0,0" & ETX & vbCrLf &
                        STX & "000,0,0,0,0,2,6,0,00000000,1,000" & ETX & vbCrLf & STX & "1234,0" & ETX & vbCrLf
                    stream.Write(Encoding.Latin1.GetBytes(answer))
                Else
                    labelLength = Integer.Parse(command.Groups(1).Value)
                End If
            Next
            received.Append(text)
            count = stream.Read(buffer, 0, buffer.Length)
        End While
        log.WriteLine()
        Return received.ToString()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Stop()
    End Sub
End Class
