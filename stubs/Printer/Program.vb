''' <summary>
''' Stand-in for a network label printer, not a real one: listens on 127.0.0.1 at the port given
''' as the first argument (9100 by default), prints what it receives and answers ~HS until it is
''' stopped.
''' </summary>
Module Program
    Sub Main(ByVal args As String())
        Dim port As Integer = If(args.Length > 0, Integer.Parse(args(0)), 9100)
        Using printer As New PrinterListener(port, Console.Out)
            Console.WriteLine("Printer stand-in listening on 127.0.0.1:" & printer.Port)
            Threading.Thread.Sleep(Threading.Timeout.Infinite)
        End Using
    End Sub
End Module
