''' <summary>
''' Tests of DemoPrinter's jobs and of the error paths they rest on.
''' </summary>
Public Class DemoPrinterTests

    <Fact>
    Public Sub PortOpenWithoutHandleGivesInvalidHandle()
        ' No handle was created, so the wrapper answers -6 itself and never calls the SDK.
        Assert.Equal(-6, New DemoPrinter().DemoPortOpen("tcp://127.0.0.1:9"))
    End Sub

End Class
