''' <summary>
''' State that a DemoPrinter keeps beside its native handle. Each DemoPrinter creates one when it
''' is built; no wrapper reads or writes a member of it yet, so it holds nothing.
''' </summary>
Public Class PrinterState
End Class
