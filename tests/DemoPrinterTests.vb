''' <summary>
''' Tests of DemoPrinter's jobs and of the error paths they rest on, through the SDK stand-in,
''' against an in-process printer stand-in that each test starts on a free port.
''' </summary>
Public Class DemoPrinterTests
    Implements IDisposable

    Private Const STX As Char = ChrW(2)
    Private Const ETX As Char = ChrW(3)
    Private ReadOnly stand As New PrinterListener(0, IO.TextWriter.Null)
    Private ReadOnly printer As New DemoPrinter

    ''' <summary>Creates the handle and opens the port on the printer stand-in.</summary>
    Private Sub Open()
        Assert.Equal(0, printer.DemoPrinterCreator("Demo-200"))
        Assert.Equal(0, printer.DemoPortOpen("tcp://127.0.0.1:" & stand.Port))
    End Sub

    ''' <summary>Closes the port, destroys the handle and returns all the printer received.</summary>
    Private Function Received() As String
        Assert.Equal(0, printer.DemoPortClose())
        Assert.Equal(0, printer.DemoPrinterDestroy())
        Return stand.TakeConnection()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        stand.Dispose()
    End Sub

    <Fact>
    Public Sub PortOpenWithoutHandleGivesInvalidHandle()
        ' No handle was created, so the wrapper answers -6 itself and never calls the SDK.
        Assert.Equal(-6, printer.DemoPortOpen("tcp://127.0.0.1:9"))
    End Sub

    <Fact>
    Public Sub Job1CreateAndDestroy()
        Assert.Equal(-1, printer.DemoPrinterCreator(""))
        Assert.Equal(0, printer.DemoPrinterCreator("Demo-200"))
        Assert.Equal(0, printer.DemoPrinterDestroy())
        Assert.Equal(-6, printer.DemoPortOpen("tcp://127.0.0.1:" & stand.Port))
        Assert.Equal(-6, printer.StartFormat())
        Assert.Equal(-6, printer.DemoPrinterDestroy())
    End Sub

    <Fact>
    Public Sub Job2OpenAndClosePort()
        Open()
        Assert.Equal(0, printer.DemoPortClose())
        Assert.Equal("", stand.TakeConnection())
        Assert.Equal(-3, printer.StartFormat())
        Assert.Equal(-3, printer.DemoPortClose())
        stand.Dispose()
        Assert.Equal(-2, printer.DemoPortOpen("tcp://127.0.0.1:" & stand.Port))
    End Sub

    <Fact>
    Public Sub Job3FormatError()
        Assert.Equal("Invalid printer handle", printer.DemoFormatError(-6))
        Assert.Equal("Unknown error", printer.DemoFormatError(-5))
    End Sub

    <Fact>
    Public Sub Job4FrameFormat()
        Open()
        Assert.Equal(0, printer.StartFormat())
        Assert.Equal(0, printer.EndFormat())
        Assert.Equal("^XA^XZ", Received())
    End Sub

    <Fact>
    Public Sub Job14HostStatus()
        Open()
        Dim status(1023) As Byte
        Assert.Equal(0, printer.HostStatusReturn(status))
        Assert.Equal(STX & "030,0,0,0000,000,0,0,0,000,0,0,0" & ETX & vbCrLf &
                     STX & "000,0,0,0,0,2,6,0,00000000,1,000" & ETX & vbCrLf & STX & "1234,0" & ETX & vbCrLf,
                     Encoding.Latin1.GetString(status, 0, Array.IndexOf(status, CByte(0))))
        Assert.Equal("~HS", Received())
    End Sub

    <Fact>
    Public Sub HostStatusWithoutAnswerFails()
        Dim silent As New TcpListener(IPAddress.Loopback, 0)
        silent.Start()
        Assert.Equal(0, printer.DemoPrinterCreator("Demo-200"))
        Assert.Equal(0, printer.DemoPortOpen("tcp://127.0.0.1:" & CType(silent.LocalEndpoint, IPEndPoint).Port))
        Assert.Equal(-4, printer.HostStatusReturn(New Byte(1023) {}))
        printer.DemoPrinterDestroy()
        silent.Stop()
    End Sub

End Class
