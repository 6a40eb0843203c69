''' <summary>
''' Example: prints one label through DemoPrinter. Its arguments are the port setting
''' (tcp://127.0.0.1:9100 by default), the printer's model and the label's text. Each call's code
''' is printed with its text; the first that fails ends the program with exit code 1.
''' </summary>
Module Program
    Private ReadOnly printer As New DemoPrinter

    Private Sub Check(ByVal name As String, ByVal code As Integer)
        Console.WriteLine(name & ": " & code & " " & printer.DemoFormatError(code))
        If code <> 0 Then Environment.Exit(1)
    End Sub

    Sub Main(ByVal args As String())
        Dim portSetting As String = If(args.Length > 0, args(0), "tcp://127.0.0.1:9100")
        Dim model As String = If(args.Length > 1, args(1), "")
        Dim text As String = If(args.Length > 2, args(2), "")
        Check("DemoPrinterCreator", printer.DemoPrinterCreator(model))
        Check("DemoPortOpen", printer.DemoPortOpen(portSetting))
        Check("StartFormat", printer.StartFormat())
        Check("SetLabelLength", printer.SetLabelLength(400))
        Check("PrintText", printer.PrintText(50, 40, "N"c, 40, 30, 28, text))
        Check("BarCode128", printer.BarCode128(50, 100, 2, "N"c, 80, "Y"c, "N"c, "N"c, "N"c, text))
        Check("QRCode", printer.QRCode(50, 220, "N"c, 2, 5, text))
        Check("GraphicBox", printer.GraphicBox(20, 20, 560, 360, 3, 0))
        Check("EndFormat", printer.EndFormat())
        Dim status(1023) As Byte
        Check("HostStatusReturn", printer.HostStatusReturn(status))
        Console.Write(Encoding.ASCII.GetString(status, 0, Array.IndexOf(status, CByte(0))))
        Check("DemoPortClose", printer.DemoPortClose())
        Check("DemoPrinterDestroy", printer.DemoPrinterDestroy())
    End Sub
End Module
