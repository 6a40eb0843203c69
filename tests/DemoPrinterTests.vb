''' <summary>
''' Tests of DemoPrinter's jobs and of the error paths they rest on, through the SDK stand-in,
''' against an in-process printer stand-in that each test starts on a free port.
''' </summary>
Public Class DemoPrinterTests
    Implements IDisposable

    ''' <summary>
    ''' Drives DemoPrinter against a PrinterListener on a free loopback port and checks both the
    ''' return codes and the exact text the listener received. xUnit builds a new instance for each
    ''' test and calls Dispose afterwards, so every test gets its own listener and its own unopened
    ''' DemoPrinter. A typical test calls Open, issues commands, then calls Received. Received
    ''' closes the port before taking the text, because TakeConnection only yields a connection once
    ''' it has ended. STX and ETX frame each of the three host status strings the listener writes
    ''' back.
    ''' </summary>
    Private Const STX As Char = ChrW(2)
    Private Const ETX As Char = ChrW(3)
    ''' <summary>
    ''' Port 0 lets the system choose a free port, and TextWriter.Null drops the listener's log.
    ''' </summary>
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
        ' Closing the port ends the connection, so the listener's read returns 0 and the text is
        ' queued; TakeConnection then waits at most five seconds for it.
        Return stand.TakeConnection()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stopping the listener makes its blocked AcceptTcpClient throw, which ends the background
        ' serving thread.
        stand.Dispose()
    End Sub

    <Fact>
    Public Sub PortOpenWithoutHandleGivesInvalidHandle()
        ' No handle was created, so the wrapper answers -6 itself and never calls the SDK.
        Assert.Equal(-6, printer.DemoPortOpen("tcp://127.0.0.1:9"))
    End Sub

    <Fact>
    Public Sub CreateAndDestroy()
        ' An empty model fails with -1 and leaves no handle, so the next create starts from
        ' nothing.
        Assert.Equal(-1, printer.DemoPrinterCreator(""))
        Assert.Equal(0, printer.DemoPrinterCreator("Demo-200"))
        Assert.Equal(0, printer.DemoPrinterDestroy())
        ' With the handle destroyed, every call, including a second destroy, answers -6.
        Assert.Equal(-6, printer.DemoPortOpen("tcp://127.0.0.1:" & stand.Port))
        Assert.Equal(-6, printer.StartFormat())
        Assert.Equal(-6, printer.DemoPrinterDestroy())
        ' Creating a handle again, to switch model, destroys the first one and so closes its port.
        Open()
        Assert.Equal(0, printer.DemoPrinterCreator("Demo-300"))
        ' The first handle's connection ends having sent nothing, so the listener queued an empty
        ' string.
        Assert.Equal("", stand.TakeConnection())
        Assert.Equal(0, printer.DemoPrinterDestroy())
    End Sub

    <Fact>
    Public Sub OpenAndClosePort()
        Open()
        Assert.Equal(0, printer.DemoPortClose())
        Assert.Equal("", stand.TakeConnection())
        ' The handle still exists after the port closes, so calls give -3 rather than -6, and
        ' closing again also gives -3.
        Assert.Equal(-3, printer.StartFormat())
        Assert.Equal(-3, printer.DemoPortClose())
        stand.Dispose()
        ' The listener is stopped, so the connection is refused and opening gives -2.
        Assert.Equal(-2, printer.DemoPortOpen("tcp://127.0.0.1:" & stand.Port))
    End Sub

    <Fact>
    Public Sub FormatError()
        Assert.Equal("Invalid printer handle", printer.DemoFormatError(-6))
        ' -6 has text of its own, while -5 falls back to "Unknown error".
        Assert.Equal("Unknown error", printer.DemoFormatError(-5))
    End Sub

    <Fact>
    Public Sub FrameFormat()
        Open()
        Assert.Equal(0, printer.StartFormat())
        Assert.Equal(0, printer.EndFormat())
        Assert.Equal("^XA^XZ", Received())
    End Sub

    <Fact>
    Public Sub HostStatus()
        Open()
        Dim status(1023) As Byte
        ' The listener puts the last ^LL value, formatted as four digits, into the first status
        ' field, so 1218 comes back as "1218". The answer holds no zero byte, so Array.IndexOf
        ' finds where it ends in the buffer.
        Assert.Equal(0, printer.SetLabelLength(1218))
        Assert.Equal(0, printer.HostStatusReturn(status))
        Assert.Equal(STX & "030,0,0,1218,000,0,0,0,000,0,0,0" & ETX & vbCrLf &
                     STX & "000,0,0,0,0,2,6,0,00000000,1,000" & ETX & vbCrLf & STX & "1234,0" & ETX & vbCrLf,
                     Encoding.Latin1.GetString(status, 0, Array.IndexOf(status, CByte(0))))
        ' Both commands reached the listener in call order on a single connection.
        Assert.Equal("^LL1218~HS", Received())
    End Sub

    <Fact>
    Public Sub HostStatusWithoutAnswerFails()
        ' This listener never accepts or answers. The system still completes the connection, so
        ' opening succeeds, but the wait for a status reply ends with -4.
        Dim silent As New TcpListener(IPAddress.Loopback, 0)
        silent.Start()
        Assert.Equal(0, printer.DemoPrinterCreator("Demo-200"))
        Assert.Equal(0, printer.DemoPortOpen("tcp://127.0.0.1:" & CType(silent.LocalEndpoint, IPEndPoint).Port))
        Assert.Equal(-4, printer.HostStatusReturn(New Byte(1023) {}))
        ' The code is ignored because this call is cleanup only.
        printer.DemoPrinterDestroy()
        silent.Stop()
    End Sub

    ''' <summary>Asserts that every call gave 0 and the printer received exactly the expected ZPL.</summary>
    Private Sub AssertSent(ByVal expected As String, ByVal ParamArray codes As Integer())
        ' The codes are argument values, so every command has already been sent, in call order,
        ' before this check and before Received closes the port.
        Assert.All(codes, Sub(code) Assert.Equal(0, code))
        Assert.Equal(expected, Received())
    End Sub

    <Fact>
    Public Sub PrintText()
        Open()
        ' Height and width keep the call's order: 30,40 gives ^ADN,30,40. PrintText always uses
        ' font 0 and adds ^CI with the given code, here 28.
        AssertSent("^FO10,20^ADN,30,40^FDHello^FS^FO10,60^CI28^A0R,20,10^FDWorld^FS",
                   printer.ScalableFontText(10, 20, "D"c, "N"c, 30, 40, "Hello"),
                   printer.PrintText(10, 60, "R"c, 20, 10, 28, "World"))
    End Sub

    <Fact>
    Public Sub LinearBarcodes()
        Open()
        ' Argument order does not always match field order. BarCode25's first argument "I" picks
        ' ^BI and its mode D goes last, while LogMarsBarcode takes no interpretation-line flag.
        AssertSent("^FO1,2^BY3^B1N,D,40,Y,O^FD11^FS" & "^FO1,2^BY3^BIN,40,Y,O,D^FD25^FS" & "^FO1,2^BY3^B3N,D,40,Y,O^FD39^FS" &
                   "^FO1,2^BY3^B4N,40,Y,M^FD49^FS" & "^FO1,2^BY3^BAN,40,Y,O,D^FD93^FS" & "^FO1,2^BY3^BCN,40,Y,O,C,M^FD128^FS" &
                   "^FO1,2^BY3^B8N,40,Y,O^FD1234567^FS" & "^FO1,2^BY3^BEN,40,Y,O^FD123456789012^FS" & "^FO1,2^BY3^B9N,40,Y,O^FD0123456^FS" &
                   "^FO1,2^BY3^BUN,40,Y,O,D^FD01234567890^FS" & "^FO1,2^BY3^BSN,40,Y,O^FD12^FS" & "^FO1,2^BY3^B5N,40,Y,O^FD5^FS" &
                   "^FO1,2^BY3^BZN,40,Y,O,3^FD7^FS" & "^FO1,2^BY3^BKN,N,40,Y,O,A,B^FD8^FS" & "^FO1,2^BY3^BLN,40,O^FD9^FS" &
                   "^FO1,2^BY3^BMN,C,40,Y,O,I^FD10^FS" & "^FO1,2^BY3^BPN,C,40,Y,O^FD11^FS",
                   printer.BarCode11(1, 2, 3, "N"c, "D"c, 40, "Y"c, "O"c, "11"),
                   printer.BarCode25("I"c, 1, 2, 3, "N"c, 40, "Y"c, "O"c, "D"c, "25"),
                   printer.BarCode39(1, 2, 3, "N"c, "D"c, 40, "Y"c, "O"c, "39"),
                   printer.BarCode49(1, 2, 3, "N"c, 40, "Y"c, "M"c, "49"),
                   printer.BarCode93(1, 2, 3, "N"c, 40, "Y"c, "O"c, "D"c, "93"),
                   printer.BarCode128(1, 2, 3, "N"c, 40, "Y"c, "O"c, "C"c, "M"c, "128"),
                   printer.CodeEan8(1, 2, 3, "N"c, 40, "Y"c, "O"c, "1234567"),
                   printer.CodeEan13(1, 2, 3, "N"c, 40, "Y"c, "O"c, "123456789012"),
                   printer.UpceCode(1, 2, 3, "N"c, 40, "Y"c, "O"c, "0123456"),
                   printer.UpcaBarcode(1, 2, 3, "N"c, 40, "Y"c, "O"c, "D"c, "01234567890"),
                   printer.UpcExtensions(1, 2, 3, "N"c, 40, "Y"c, "O"c, "12"),
                   printer.PlanetCode(1, 2, 3, "N"c, 40, "Y"c, "O"c, "5"),
                   printer.PostalBarcode(1, 2, 3, "N"c, 40, "Y"c, "O"c, 3, "7"),
                   printer.AnsiCodebar(1, 2, 3, "N"c, 40, "Y"c, "O"c, "A"c, "B"c, "8"),
                   printer.LogMarsBarcode(1, 2, 3, "N"c, 40, "O"c, "9"),
                   printer.MsiBarcode(1, 2, 3, "N"c, "C"c, 40, "Y"c, "O"c, "I"c, "10"),
                   printer.PlesseyBarcode(1, 2, 3, "N"c, "C"c, 40, "Y"c, "O"c, "11"))
    End Sub

    <Fact>
    Public Sub TwoDimensionalBarcodes()
        Open()
        ' Aztec, QR and Data Matrix send no ^BY. QR data is prefixed with "QA,", and Data Matrix
        ' leaves one empty field before its last value.
        AssertSent("^FO1,2^B0N,7,Y,20,M,3^FD123^FS^FO1,2^BY3^B7N,10,4,5,6,T^FD123^FS^FO1,2^BY3^BFN,10,4^FD123^FS" &
                   "^FO1,2^BQN,2,5^FDQA,123^FS^FO1,2^BXN,10,200,4,5,6,,1^FD123^FS",
                   printer.AztecBarcode(1, 2, "N"c, 7, "Y"c, 20, "M"c, 3, "123"),
                   printer.Pdf417(1, 2, 3, "N"c, 10, 4, 5, 6, "T"c, "123"),
                   printer.MicroPdf417(1, 2, 3, "N"c, 10, 4, "123"),
                   printer.QRCode(1, 2, "N"c, 2, 5, "123"),
                   printer.DataMatrixBarcode(1, 2, "N"c, 10, 200, 4, 5, 6, 1, "123"))
    End Sub

    <Fact>
    Public Sub Graphics()
        Open()
        ' GraphicSymbol swaps its sizes, so 30,40 gives ^GSN,40,30. PrintImage sends ^XG at scale
        ' 1,1.
        AssertSent("^FO1,2^GB100,50,3,B,4^FS^FO1,2^GC60,3,B^FS^FO1,2^GD100,50,3,B,L^FS^FO1,2^GE100,50,3,B^FS" &
                   "^FO1,2^GSN,40,30^FDC^FS^FO1,2^XGR:LOGO.GRF,1,1^FS",
                   printer.GraphicBox(1, 2, 100, 50, 3, 4),
                   printer.GraphicCircle(1, 2, 60, 3),
                   printer.GraphicDiagonalLine(1, 2, 100, 50, 3, "L"c),
                   printer.GraphicEllipse(1, 2, 100, 50, 3),
                   printer.GraphicSymbol(1, 2, "N"c, 30, 40, "C"),
                   printer.PrintImage(1, 2, "R:LOGO.GRF"))
    End Sub

    <Fact>
    Public Sub ControlCharactersAndDefaultFont()
        Open()
        ' Each change applies to the commands after it. After ^CC#, ~CT is sent as #CT@. After @
        ' replaces the tilde, the power-on reset goes out as @JR, and ^CF uses ; as its delimiter.
        AssertSent("^CC##CT@#CD;#CFD;30;20@JR",
                   printer.SetChangeCaret("#"c),
                   printer.SetChangeTilde("@"c),
                   printer.SetChangeDelimiter(";"c),
                   printer.SetChangDefaultFont("D"c, 30, 20),
                   printer.SetPowerOnReset())
    End Sub

    <Fact>
    Public Sub LabelLayout()
        Open()
        ' A negative label top such as -10 is sent unchanged.
        AssertSent("^LH10,20^LL800^LRY^LS5^LT-10^POI^PMN^PW600",
                   printer.SetLabelHome(10, 20),
                   printer.SetLabelLength(800),
                   printer.SetLabelReversePrint("Y"c),
                   printer.SetLabelShift(5),
                   printer.SetLabelTop(-10),
                   printer.SetPrintOrientation("I"c),
                   printer.SetPrintingMirrorImage("N"c),
                   printer.SetPrintWidth(600))
    End Sub

    <Fact>
    Public Sub PrintingMediaAndCommunication()
        Open()
        ' Darkness is padded to two digits (5 gives ~SD05) and the tear-off position to three (7
        ' gives ~TA007).
        AssertSent("^MMT,N^MNY,12^MTD^PQ10,2,1,N^PR4,6,2~SD05~TA007^SC9600,8,E,1,X,N",
                   printer.SetPrintMode("T"c, "N"c),
                   printer.SetMediaTracking("Y"c, 12),
                   printer.SetMediaType("D"c),
                   printer.SetPrintQuantity(10, 2, 1, "N"c),
                   printer.SetPrintRate(4, 6, 2),
                   printer.SetPrintDarkness(5),
                   printer.SetTearOffAdjustPosition(7),
                   printer.SetSerialCommunications(9600, 8, "E"c, 1, "X"c, "N"c))
    End Sub

    <Fact>
    Public Sub SerializedField()
        Open()
        ' ^SF follows the ^FD data inside the same field.
        AssertSent("^FO1,2^FD001^SFddd,1^FS", printer.SetSerializationField(1, 2, "ddd", "1", "001"))
    End Sub

    <Fact>
    Public Sub PrinterCommands()
        Open()
        ' Diagnostics mode 1 sends ~JD, and SlewToHomePosition(0) sends ^PH.
        AssertSent("~JC~JD~JR^PH~WC",
                   printer.SetMediaSensorCalibration(),
                   printer.SetDiagnosticsMode(1),
                   printer.SetPowerOnReset(),
                   printer.SlewToHomePosition(0),
                   printer.PrintConfigurationLabel())
    End Sub

    <Fact>
    Public Sub InvalidParametersSendNothing()
        Open()
        ' An unknown ^B selector, a home position of 2 and a Nothing text each give -1. None of
        ' them is sent, so the connection ends empty.
        Assert.Equal(-1, printer.BarCode25("X"c, 1, 2, 3, "N"c, 40, "Y"c, "O"c, "D"c, "25"))
        Assert.Equal(-1, printer.SlewToHomePosition(2))
        Assert.Equal(-1, printer.PrintText(10, 60, "R"c, 20, 10, 28, Nothing))
        Assert.Equal("", Received())
    End Sub

End Class
