' Wraps a native label-printing library in an instance class: private DllImport declarations
' expose its entry points, and public instance functions forward to them with the stored handle
' added as the first argument. The handle lives in the printer field. DemoPrinterCreator fills it,
' DemoPortOpen attaches a port to it, and every drawing, barcode and setup wrapper passes it
' along. DemoPortClose and DemoPrinterDestroy end the session, and DemoPrinterDestroy resets the
' field to IntPtr.Zero. DemoPrinterCreator has to run before the other wrappers can hand the SDK
' anything but a zero handle. Each wrapper returns an integer code, and DemoFormatError turns such
' a code into text.
Imports System.Runtime.InteropServices

Public Class DemoPrinter
    ''' <summary>
    ''' The library is loaded by file name through the platform's DLL search on the first call to
    ''' any declaration, not when the class is constructed. A missing file therefore shows up as
    ''' DllNotFoundException at that first call, and an export name that does not match shows up as
    ''' EntryPointNotFoundException. The DLL's bitness has to match the process.
    ''' </summary>
    Public Const DLLDIR As String = "ZPL_SDK.dll"
    ''' <summary>
    ''' Most declarations below share this setting. Under Ansi, each String argument becomes a
    ''' NUL-terminated byte string in the system ANSI code page, and each Char becomes one byte, so
    ''' characters outside that code page are altered before the SDK sees them. Changing this
    ''' constant changes how every such argument is marshaled at once.
    ''' </summary>
    Public Const charSet As System.Runtime.InteropServices.CharSet = System.Runtime.InteropServices.CharSet.Ansi
    ''' <summary>
    ''' This is the native handle every wrapper passes to the SDK. It stays IntPtr.Zero until
    ''' DemoPrinterCreator fills it through the ByRef parameter. Only DemoPortOpen and
    ''' DemoPrinterCreator check it before use.
    ''' </summary>
    Dim printer As IntPtr
    ''' <summary>
    ''' Forwarded unchanged to FormatError on each DemoFormatError call; the managed side does not
    ''' interpret it.
    ''' </summary>
    Dim langid As Integer = 1
    ''' <summary>
    ''' Zero is the success code under this naming. The wrappers do not compare against it; they
    ''' hand codes back as they are, and -6 from DemoPortOpen is the one code this class produces
    ''' itself.
    ''' </summary>
    Dim E_SUCCESS As Integer = 0
    Dim E_INVALID_PARAMETER As Integer = -1
    Private state As New PrinterState
    ''' <summary>
    ''' Holds the last code from DemoPrinterCreator or DemoPortOpen only. The other wrappers return
    ''' their codes without storing them, so this field does not track the most recent call in
    ''' general.
    ''' </summary>
    Dim result As Integer = 0

#Region "DEFINE THE SDK Functions"
    ''' <summary>
    ''' buf, pos and bufSize describe the region the message text may be written into.
    ''' DemoFormatError reads the text back out of the same array after the call, and no printer
    ''' handle is involved.
    ''' </summary>
    <DllImport(DLLDIR, EntryPoint:="FormatError", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function FormatError(ByVal error_no As Integer, ByVal langid As Integer, ByVal buf As Byte(), ByVal pos As Integer, ByVal bufSize As Integer) As Integer
    End Function
    ''' <summary>
    ''' A ByRef IntPtr crosses as a pointer to the caller's handle storage, which is how the new
    ''' handle lands in the printer field; the Integer return carries the status.
    ''' </summary>
    <DllImport(DLLDIR, EntryPoint:="PrinterCreator", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function PrinterCreator(ByRef printer As IntPtr, ByVal model As String) As Integer
    End Function
    ''' <summary>
    ''' This variant gives the handle back as its return value, so there is no separate status code
    ''' to inspect. The class's creator wrapper uses PrinterCreator instead.
    ''' </summary>
    <DllImport(DLLDIR, EntryPoint:="PrinterCreatorS", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function PrinterCreatorS(ByVal model As String) As IntPtr
    End Function
    ''' <summary>
    ''' This releases the native handle. The managed IntPtr still holds the old value
    ''' afterwards, so DemoPrinterDestroy sets it back to IntPtr.Zero.
    ''' </summary>
    <DllImport(DLLDIR, EntryPoint:="PrinterDestroy", CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function PrinterDestroy(ByVal printer As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' portSetting is passed as ANSI text and is interpreted on the native side, together with a
    ''' handle obtained from PrinterCreator.
    ''' </summary>
    <DllImport(DLLDIR, EntryPoint:="PortOpen", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function PortOpen(ByVal printer As IntPtr, ByVal portSetting As String) As Integer
    End Function
    ''' <summary>
    ''' Takes only the handle, so which port is closed is decided by the native object behind it,
    ''' not by any argument here.
    ''' </summary>
    <DllImport(DLLDIR, EntryPoint:="PortClose", CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function PortClose(ByVal printer As IntPtr) As Integer
    End Function
    ''' <summary>
    ''' Like most entry points below, the handle comes first and the remaining parameters follow in
    ''' native order. Each public wrapper keeps that order exactly, so adding or reordering a
    ''' parameter has to be done in both places.
    ''' </summary>
    <DllImport(DLLDIR, EntryPoint:="ZPL_StartFormat", CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_StartFormat(ByVal printer As IntPtr) As Integer
    End Function
    ''' <summary>
    ''' Both this and ZPL_StartFormat take only the handle, so this class keeps no record of whether
    ''' a format is currently open.
    ''' </summary>
    <DllImport(DLLDIR, EntryPoint:="ZPL_EndFormat", CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_EndFormat(ByVal printer As IntPtr) As Integer
    End Function
    ''' <summary>
    ''' fontname is a Char that precedes orientation. ZPL_Text has no font name but adds an Integer
    ''' encodetype after the sizes.
    ''' </summary>
    <DllImport(DLLDIR, EntryPoint:="ZPL_ScalableFontText", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_ScalableFontText(ByVal printer As IntPtr, ByVal xPos As Integer, ByVal yPos As Integer, ByVal fontname As Char, ByVal orientation As Char, ByVal height As Integer, ByVal width As Integer, ByVal text As String) As Integer
    End Function
    ''' <summary>
    ''' encodetype is passed alongside text, but the marshaler still converts text with the ANSI
    ''' code page first. Characters that code page cannot hold are therefore replaced before the
    ''' native side applies encodetype.
    ''' </summary>
    <DllImport(DLLDIR, EntryPoint:="ZPL_Text", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_Text(ByVal printer As IntPtr, ByVal xPos As Integer, ByVal yPos As Integer, ByVal orientation As Char, ByVal fontheight As Integer, ByVal fontwidth As Integer, ByVal encodetype As Integer, ByVal text As String) As Integer
    End Function
    ''' <summary>
    ''' ext_channel and menusymbol are Chars, while dpi, eccleve and symbols are Integers. The mix
    ''' has to match the native prototype exactly, since a Char crosses as one byte and an Integer
    ''' as four.
    ''' </summary>
    <DllImport(DLLDIR, EntryPoint:="ZPL_AztecBarcode", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_AztecBarcode(ByVal printer As IntPtr, ByVal xPos As Integer, ByVal yPos As Integer, ByVal orientation As Char, ByVal dpi As Integer, ByVal ext_channel As Char, ByVal eccleve As Integer, ByVal menusymbol As Char, ByVal symbols As Integer, ByVal text As String) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_BarCode11", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_BarCode11(ByVal printer As IntPtr, ByVal xPos As Integer, ByVal yPos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal digit As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal lineovecode As Char, ByVal text As String) As Integer
    End Function
    ''' <summary>
    ''' This is the only barcode entry point here whose first argument after the handle is a Char
    ''' type rather than the x position.
    ''' </summary>
    <DllImport(DLLDIR, EntryPoint:="ZPL_BarCode25", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_BarCode25(ByVal printer As IntPtr, ByVal type As Char, ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal lineovecode As Char, ByVal digit As Char, ByVal text As String) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_BarCode39", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_BarCode39(ByVal printer As IntPtr, ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal digit As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal lineovecode As Char, ByVal text As String) As Integer
    End Function
    ''' <summary>
    ''' mode is a Char here, whereas ZPL_MicroPdf417 takes its mode as an Integer.
    ''' </summary>
    <DllImport(DLLDIR, EntryPoint:="ZPL_BarCode49", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_BarCode49(ByVal printer As IntPtr, ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal mode As Char, ByVal text As String) As Integer
    End Function
    ''' <summary>
    ''' Shares its layout with ZPL_CodeEan8, ZPL_UpceCode, ZPL_CodeEan13 and ZPL_UpcExtensions:
    ''' position, codewidth, orientation, codeheight, two Chars, then text.
    ''' </summary>
    <DllImport(DLLDIR, EntryPoint:="ZPL_PlanetCode", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_PlanetCode(ByVal printer As IntPtr, ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal lineovecode As Char, ByVal text As String) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_Pdf417", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_Pdf417(ByVal printer As IntPtr, ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal sucurity_level As Integer, ByVal columns As Integer, ByVal rows As Integer, ByVal truncate As Char, ByVal text As String) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_CodeEan8", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_CodeEan8(ByVal printer As IntPtr, ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal lineovecode As Char, ByVal text As String) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_UpceCode", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_UpceCode(ByVal printer As IntPtr, ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal lineovecode As Char, ByVal text As String) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_BarCode93", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_BarCode93(ByVal printer As IntPtr, ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal lineovecode As Char, ByVal digit As Char, ByVal text As String) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_BarCode128", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_BarCode128(ByVal printer As IntPtr, ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal lineovecode As Char, ByVal checkdigit As Char, ByVal mode As Char, ByVal text As String) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_CodeEan13", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_CodeEan13(ByVal printer As IntPtr, ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal lineabove As Char, ByVal text As String) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_MicroPdf417", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_MicroPdf417(ByVal printer As IntPtr, ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal mode As Integer, ByVal text As String) As Integer
    End Function
    ''' <summary>
    ''' startchar and stopchar are separate Chars, each marshaled as one ANSI byte.
    ''' </summary>
    <DllImport(DLLDIR, EntryPoint:="ZPL_AnsiCodebar", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_AnsiCodebar(ByVal printer As IntPtr, ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal lineabove As Char, ByVal startchar As Char, ByVal stopchar As Char, ByVal text As String) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_LogMarsBarcode", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_LogMarsBarcode(ByVal printer As IntPtr, ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal lineabove As Char, ByVal text As String) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_MsiBarcode", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_MsiBarcode(ByVal printer As IntPtr, ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal checkdigit As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal lineabove As Char, ByVal insertcheck As Char, ByVal text As String) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_PlesseyBarcode", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_PlesseyBarcode(ByVal printer As IntPtr, ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal checkdigit As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal lineabove As Char, ByVal text As String) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_QRCode", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_QRCode(ByVal printer As IntPtr, ByVal xpos As Integer, ByVal ypos As Integer, ByVal orientation As Char, ByVal model As Integer, ByVal dip As Integer, ByVal text As String) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_UpcExtensions", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_UpcExtensions(ByVal printer As IntPtr, ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal lineabove As Char, ByVal text As String) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_UpcaBarcode", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_UpcaBarcode(ByVal printer As IntPtr, ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal lineabove As Char, ByVal digit As Char, ByVal text As String) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_DataMatrixBarcode", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_DataMatrixBarcode(ByVal printer As IntPtr, ByVal xpos As Integer, ByVal ypos As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal level As Integer, ByVal columns As Integer, ByVal rows As Integer, ByVal formatid As Integer, ByVal aspectratio As Integer, ByVal text As String) As Integer
    End Function
    ''' <summary>
    ''' No CharSet is named here, so the attribute's default of Ansi applies and the Char still
    ''' crosses as one byte. Other Char-taking declarations below, such as ZPL_SetChangDefaultFont,
    ''' ZPL_GraphicDiagonalLine, ZPL_SetMediaType and ZPL_SetSerialCommunications, rely on the same
    ''' default.
    ''' </summary>
    <DllImport(DLLDIR, EntryPoint:="ZPL_SetChangeCaret", CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_SetChangeCaret(ByVal printer As IntPtr, ByVal charactor As Char) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_PostalBarcode", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_PostalBarcode(ByVal printer As IntPtr, ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal lineabove As Char, ByVal postaltype As Integer, ByVal text As String) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_SetChangeDelimiter", CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_SetChangeDelimiter(ByVal printer As IntPtr, ByVal charactor As Char) As Integer
    End Function
    ''' <summary>
    ''' EntryPoint is matched against the DLL's export by exact name. Renaming the managed function
    ''' only affects managed callers, but editing this string changes which export is looked up.
    ''' </summary>
    <DllImport(DLLDIR, EntryPoint:="ZPL_SetChangDefaultFont", CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_SetChangDefaultFont(ByVal printer As IntPtr, ByVal fontname As Char, ByVal height As Integer, ByVal width As Integer) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_SetChangeTilde", CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_SetChangeTilde(ByVal printer As IntPtr, ByVal charactor As Char) As Integer
    End Function
    ''' <summary>
    ''' Every value after the handle is an Integer, so the character set plays no part in this
    ''' declaration.
    ''' </summary>
    <DllImport(DLLDIR, EntryPoint:="ZPL_GraphicBox", CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_GraphicBox(ByVal printer As IntPtr, ByVal xPos As Integer, ByVal yPos As Integer, ByVal width As Integer, ByVal height As Integer, ByVal thickness As Integer, ByVal rounding As Integer) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_GraphicCircle", CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_GraphicCircle(ByVal printer As IntPtr, ByVal xPos As Integer, ByVal yPos As Integer, ByVal diameter As Integer, ByVal thickness As Integer) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_GraphicDiagonalLine", CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_GraphicDiagonalLine(ByVal printer As IntPtr, ByVal xPos As Integer, ByVal yPos As Integer, ByVal width As Integer, ByVal height As Integer, ByVal thickness As Integer, ByVal orientation As Char) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_GraphicEllipse", CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_GraphicEllipse(ByVal printer As IntPtr, ByVal xPos As Integer, ByVal yPos As Integer, ByVal width As Integer, ByVal height As Integer, ByVal thickness As Integer) As Integer
    End Function
    ''' <summary>
    ''' imgname is an ANSI string. A Nothing argument reaches the native side as a null pointer, as
    ''' with every String parameter in this class.
    ''' </summary>
    <DllImport(DLLDIR, EntryPoint:="ZPL_PrintImage", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_PrintImage(ByVal printer As IntPtr, ByVal xpos As Integer, ByVal ypos As Integer, ByVal imgname As String) As Integer
    End Function
    ''' <summary>
    ''' type is a String here, not a Char, even though most selector-like arguments in this class
    ''' are single Chars.
    ''' </summary>
    <DllImport(DLLDIR, EntryPoint:="ZPL_GraphicSymbol", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_GraphicSymbol(ByVal printer As IntPtr, ByVal xPos As Integer, ByVal yPos As Integer, ByVal orientation As Char, ByVal width As Integer, ByVal height As Integer, ByVal type As String) As Integer
    End Function
    ''' <summary>
    ''' The Byte array crosses as a pointer to its first element. No length goes with it, so the
    ''' native side alone decides how many bytes it uses.
    ''' </summary>
    <DllImport(DLLDIR, EntryPoint:="ZPL_HostStatusReturn", CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_HostStatusReturn(ByVal printer As IntPtr, ByVal charactor As Byte()) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_SetMediaSensorCalibration", CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_SetMediaSensorCalibration(ByVal printer As IntPtr) As Integer
    End Function
    ''' <summary>
    ''' isenable is an Integer flag, whereas the reverse-print and mirror-image switches further
    ''' down take a Char.
    ''' </summary>
    <DllImport(DLLDIR, EntryPoint:="ZPL_SetDiagnosticsMode", CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_SetDiagnosticsMode(ByVal printer As IntPtr, ByVal isenable As Integer) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_SetPowerOnReset", CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_SetPowerOnReset(ByVal printer As IntPtr) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_SetLabelHome", CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_SetLabelHome(ByVal printer As IntPtr, ByVal xPos As Integer, ByVal yPos As Integer) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_SetLabelLength", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_SetLabelLength(ByVal printer As IntPtr, ByVal length As Integer) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_SetLabelReversePrint", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_SetLabelReversePrint(ByVal printer As IntPtr, ByVal enable As Char) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_SetLabelShift", CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_SetLabelShift(ByVal printer As IntPtr, ByVal shift As Integer) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_SetLabelTop", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_SetLabelTop(ByVal printer As IntPtr, ByVal top As Integer) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_SetPrintMode", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_SetPrintMode(ByVal printer As IntPtr, ByVal mode As Char, ByVal prepeelselect As Char) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_SetMediaTracking", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_SetMediaTracking(ByVal printer As IntPtr, ByVal mediatype As Char, ByVal offset As Integer) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_SetMediaType", CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_SetMediaType(ByVal printer As IntPtr, ByVal type As Char) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_SlewToHomePosition", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_SlewToHomePosition(ByVal printer As IntPtr, ByVal type As Integer) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_SetPrintingMirrorImage", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_SetPrintingMirrorImage(ByVal printer As IntPtr, ByVal enable As Char) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_SetPrintOrientation", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_SetPrintOrientation(ByVal printer As IntPtr, ByVal orientation As Char) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_SetPrintQuantity", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_SetPrintQuantity(ByVal printer As IntPtr, ByVal total As Integer, ByVal values As Integer, ByVal number As Integer, ByVal count As Char) As Integer
    End Function
    ''' <summary>
    ''' All three speeds are Integers, so swapping two of them compiles without complaint.
    ''' </summary>
    <DllImport(DLLDIR, EntryPoint:="ZPL_SetPrintRate", CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_SetPrintRate(ByVal printer As IntPtr, ByVal printSpeed As Integer, ByVal slewSpeed As Integer, ByVal backfeedSpeed As Integer) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_SetPrintWidth", CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_SetPrintWidth(ByVal printer As IntPtr, ByVal width As Integer) As Integer
    End Function
    ''' <summary>
    ''' parity, protocolmode and zebraprotocol are Chars; baudrate, wordlength and stopbits are
    ''' Integers.
    ''' </summary>
    <DllImport(DLLDIR, EntryPoint:="ZPL_SetSerialCommunications", CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_SetSerialCommunications(ByVal printer As IntPtr, ByVal baudrate As Integer, ByVal wordlength As Integer, ByVal parity As Char, ByVal stopbits As Integer, ByVal protocolmode As Char, ByVal zebraprotocol As Char) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_SetPrintDarkness", CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_SetPrintDarkness(ByVal printer As IntPtr, ByVal darkness As Integer) As Integer
    End Function
    ''' <summary>
    ''' mask, increment and text are three independent ANSI strings, each marshaled with its own NUL
    ''' terminator.
    ''' </summary>
    <DllImport(DLLDIR, EntryPoint:="ZPL_SetSerializationField", CharSet:=charSet, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_SetSerializationField(ByVal printer As IntPtr, ByVal xPos As Integer, ByVal yPos As Integer, ByVal mask As String, ByVal increment As String, ByVal text As String) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_SetTearOffAdjustPosition", CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_SetTearOffAdjustPosition(ByVal printer As IntPtr, ByVal position As Integer) As Integer
    End Function
    <DllImport(DLLDIR, EntryPoint:="ZPL_PrintConfigurationLabel", CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function ZPL_PrintConfigurationLabel(ByVal printer As IntPtr) As Integer
    End Function

#End Region

    ''' <summary>
    ''' Turns an SDK return code into message text. No printer handle is needed, because FormatError
    ''' is not given one, so this works even before DemoPrinterCreator or after DemoPrinterDestroy.
    ''' </summary>
    Function DemoFormatError(ByVal error_no As Integer) As String
        ' In VB, New Byte(512) declares an upper bound, so the array has 513 bytes. Only the
        ' first 512 are offered to the SDK, so the last byte stays zero and always ends the text.
        Dim buf() As Byte = New Byte(512) {}
        ' The message is taken from buf alone. If the SDK writes three text bytes, buf(3) is the
        ' first zero, IndexOf returns 3, and GetString decodes buf(0) to buf(2). If it writes
        ' nothing, IndexOf returns 0 and the result is an empty string.
        FormatError(error_no, langid, buf, 0, 512)
        ' Encoding.Default is the system ANSI code page, which matches the Ansi marshaling
        ' used for the SDK's strings. Only the bytes before the first NUL are decoded, so the
        ' message comes back alone.
        Return System.Text.Encoding.Default.GetString(buf, 0, Array.IndexOf(buf, CByte(0)))
    End Function

    ''' <summary>
    ''' This creates the native printer object for the given model name and stores its handle in
    ''' the printer field. A second call destroys the stored handle before it creates the new one.
    ''' </summary>
    Function DemoPrinterCreator(ByVal name As String) As Integer
        ' In VB, Not applies after the = comparison, so this reads Not (printer = IntPtr.Zero).
        ' The destroy code is discarded, and the caller only sees PrinterCreator's result.
        If (Not printer = IntPtr.Zero) Then DemoPrinterDestroy()
        ' printer goes ByRef, so the SDK writes the new handle straight into the field. The status
        ' is also kept in result before it is returned.
        result = PrinterCreator(printer, name)
        Return result
    End Function

    ''' <summary>
    ''' Opens the connection described by uri on the current handle. With a handle present it
    ''' returns PortOpen's code; with IntPtr.Zero it returns -6 without any native call.
    ''' </summary>
    Function DemoPortOpen(ByVal uri As String) As Integer
        ' This guard detects a handle that was never created or was destroyed, since
        ' DemoPrinterDestroy sets the field back to IntPtr.Zero.
        If (Not printer = IntPtr.Zero) Then
            ' result keeps this code too, replacing whatever DemoPrinterCreator left there.
            result = PortOpen(printer, uri)
            Return result
        End If
        ' This is the one return value the class produces itself; with a zero handle nothing
        ' reaches the native side.
        Return -6
    End Function

    ''' <summary>
    ''' This passes the current handle to PrinterDestroy and returns the SDK code. The printer
    ''' field is reset to IntPtr.Zero, so later calls get -6 instead of a freed handle.
    ''' </summary>
    Function DemoPrinterDestroy() As Integer
        ' If printer is already IntPtr.Zero, that zero is what PrinterDestroy receives, and its
        ' own handling decides the returned code.
        Dim code As Integer = PrinterDestroy(printer)
        ' The reset happens whatever code PrinterDestroy returned, so even after a failure code
        ' the field no longer holds the old value.
        printer = IntPtr.Zero
        Return code
    End Function


    ''' <summary>
    ''' Unlike DemoPortOpen, this has no zero check, so after DemoPrinterDestroy it passes
    ''' IntPtr.Zero and returns the SDK's code for that. The handle itself is left in place, so
    ''' DemoPortOpen can run again afterwards.
    ''' </summary>
    Function DemoPortClose() As Integer
        Return PortClose(printer)
    End Function

    ''' <summary>
    ''' From here to the end, every wrapper follows one pattern: prepend the printer field, forward
    ''' the arguments in order, and return the native code untouched, with no IntPtr.Zero check.
    ''' </summary>
    Function StartFormat() As Integer
        Return ZPL_StartFormat(printer)
    End Function

    ''' <summary>
    ''' No field here records that StartFormat ran, so calling this alone still reaches the SDK, and
    ''' its return code reports the outcome.
    ''' </summary>
    Function EndFormat() As Integer
        Return ZPL_EndFormat(printer)
    End Function

    ''' <summary>
    ''' fontname and orientation are narrowed to one ANSI byte each before the call.
    ''' </summary>
    Function ScalableFontText(ByVal xPos As Integer, ByVal yPos As Integer, ByVal fontname As Char, ByVal orientation As Char, ByVal height As Integer, ByVal width As Integer, ByVal text As String) As Integer
        Return ZPL_ScalableFontText(printer, xPos, yPos, fontname, orientation, height, width, text)
    End Function

    ''' <summary>
    ''' Forwards to ZPL_Text. Orientation precedes fontheight and fontwidth, and encodetype is the
    ''' last Integer before text.
    ''' </summary>
    Function PrintText(ByVal xPos As Integer, ByVal yPos As Integer, ByVal orientation As Char, ByVal fontheight As Integer, ByVal fontwidth As Integer, ByVal encodetype As Integer, ByVal text As String) As Integer
        Return ZPL_Text(printer, xPos, yPos, orientation, fontheight, fontwidth, encodetype, text)
    End Function

    ''' <summary>
    ''' A Char value such as "1"c crosses as the character code 49, not as the number 1. Only dpi,
    ''' eccleve and symbols carry numeric values directly.
    ''' </summary>
    Function AztecBarcode(ByVal xPos As Integer, ByVal yPos As Integer, ByVal orientation As Char, ByVal dpi As Integer, ByVal ext_channel As Char, ByVal eccleve As Integer, ByVal menusymbol As Char, ByVal symbols As Integer, ByVal text As String) As Integer
        Return ZPL_AztecBarcode(printer, xPos, yPos, orientation, dpi, ext_channel, eccleve, menusymbol, symbols, text)
    End Function

    ''' <summary>
    ''' digit is the fifth argument, between orientation and codeheight. Passing a Char where
    ''' BarCode93 expects its Integer codeheight fails to compile, which catches some mix-ups
    ''' between the two.
    ''' </summary>
    Function BarCode11(ByVal xPos As Integer, ByVal yPos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal digit As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal lineovecode As Char, ByVal text As String) As Integer
        Return ZPL_BarCode11(printer, xPos, yPos, codewidth, orientation, digit, codeheight, line, lineovecode, text)
    End Function

    ''' <summary>
    ''' type comes first, ahead of the position, so callers used to the other barcode wrappers must
    ''' shift every argument one place.
    ''' </summary>
    Function BarCode25(ByVal type As Char, ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal lineovecode As Char, ByVal digit As Char, ByVal text As String) As Integer
        Return ZPL_BarCode25(printer, type, xpos, ypos, codewidth, orientation, codeheight, line, lineovecode, digit, text)
    End Function

    ''' <summary>
    ''' Takes exactly the same argument list as BarCode11, with digit before codeheight, so a call
    ''' can be switched between the two by name alone.
    ''' </summary>
    Function BarCode39(ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal digit As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal lineovecode As Char, ByVal text As String) As Integer
        Return ZPL_BarCode39(printer, xpos, ypos, codewidth, orientation, digit, codeheight, line, lineovecode, text)
    End Function

    ''' <summary>
    ''' There is no lineovecode here, so line and mode are the sixth and seventh arguments, both
    ''' Chars.
    ''' </summary>
    Function BarCode49(ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal mode As Char, ByVal text As String) As Integer
        Return ZPL_BarCode49(printer, xpos, ypos, codewidth, orientation, codeheight, line, mode, text)
    End Function

    ''' <summary>
    ''' Same argument shape as CodeEan8 and UpceCode, so a call can move between them without
    ''' reordering.
    ''' </summary>
    Function PlanetCode(ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal lineovecode As Char, ByVal text As String) As Integer
        Return ZPL_PlanetCode(printer, xpos, ypos, codewidth, orientation, codeheight, line, lineovecode, text)
    End Function

    ''' <summary>
    ''' sucurity_level, columns and rows are forwarded as given. This class applies no range check,
    ''' so the native return code is the only report on out-of-range values.
    ''' </summary>
    Function Pdf417(ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal sucurity_level As Integer, ByVal columns As Integer, ByVal rows As Integer, ByVal truncate As Char, ByVal text As String) As Integer
        Return ZPL_Pdf417(printer, xpos, ypos, codewidth, orientation, codeheight, sucurity_level, columns, rows, truncate, text)
    End Function

    ''' <summary>
    ''' text is not checked for length or digit content here; a rejected value shows up only in the
    ''' returned code.
    ''' </summary>
    Function CodeEan8(ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal lineovecode As Char, ByVal text As String) As Integer
        Return ZPL_CodeEan8(printer, xpos, ypos, codewidth, orientation, codeheight, line, lineovecode, text)
    End Function

    Function UpceCode(ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal lineovecode As Char, ByVal text As String) As Integer
        Return ZPL_UpceCode(printer, xpos, ypos, codewidth, orientation, codeheight, line, lineovecode, text)
    End Function

    ''' <summary>
    ''' The Char named digit is the eighth argument here, after lineovecode, not the fifth as in
    ''' BarCode11 and BarCode39.
    ''' </summary>
    Function BarCode93(ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal lineovecode As Char, ByVal digit As Char, ByVal text As String) As Integer
        Return ZPL_BarCode93(printer, xpos, ypos, codewidth, orientation, codeheight, line, lineovecode, digit, text)
    End Function

    ''' <summary>
    ''' line, lineovecode, checkdigit and mode are four consecutive Chars, so swapping any two
    ''' compiles silently and only changes what the SDK receives.
    ''' </summary>
    Function BarCode128(ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal lineovecode As Char, ByVal checkdigit As Char, ByVal mode As Char, ByVal text As String) As Integer
        Return ZPL_BarCode128(printer, xpos, ypos, codewidth, orientation, codeheight, line, lineovecode, checkdigit, mode, text)
    End Function

    Function CodeEan13(ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal lineabove As Char, ByVal text As String) As Integer
        Return ZPL_CodeEan13(printer, xpos, ypos, codewidth, orientation, codeheight, line, lineabove, text)
    End Function

    ''' <summary>
    ''' mode is an Integer here, so a Char literal meant for BarCode49's mode does not fit this
    ''' slot.
    ''' </summary>
    Function MicroPdf417(ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal mode As Integer, ByVal text As String) As Integer
        Return ZPL_MicroPdf417(printer, xpos, ypos, codewidth, orientation, codeheight, mode, text)
    End Function

    ''' <summary>
    ''' startchar and stopchar follow the two line Chars, giving four Chars in a row before text.
    ''' </summary>
    Function AnsiCodebar(ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal lineabove As Char, ByVal startchar As Char, ByVal stopchar As Char, ByVal text As String) As Integer
        Return ZPL_AnsiCodebar(printer, xpos, ypos, codewidth, orientation, codeheight, line, lineabove, startchar, stopchar, text)
    End Function

    ''' <summary>
    ''' Only lineabove is passed, with no line parameter, unlike most one-dimensional barcode
    ''' wrappers here.
    ''' </summary>
    Function LogMarsBarcode(ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal lineabove As Char, ByVal text As String) As Integer
        Return ZPL_LogMarsBarcode(printer, xpos, ypos, codewidth, orientation, codeheight, lineabove, text)
    End Function

    ''' <summary>
    ''' checkdigit precedes codeheight and insertcheck follows lineabove, so this call carries five
    ''' Char parameters in total, counting orientation.
    ''' </summary>
    Function MsiBarcode(ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal checkdigit As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal lineabove As Char, ByVal insertcheck As Char, ByVal text As String) As Integer
        Return ZPL_MsiBarcode(printer, xpos, ypos, codewidth, orientation, checkdigit, codeheight, line, lineabove, insertcheck, text)
    End Function

    ''' <summary>
    ''' Same order as MsiBarcode, without insertcheck.
    ''' </summary>
    Function PlesseyBarcode(ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal checkdigit As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal lineabove As Char, ByVal text As String) As Integer
        Return ZPL_PlesseyBarcode(printer, xpos, ypos, codewidth, orientation, checkdigit, codeheight, line, lineabove, text)
    End Function

    ''' <summary>
    ''' No codewidth or codeheight is passed; model and dip are the only Integers besides the
    ''' position.
    ''' </summary>
    Function QRCode(ByVal xpos As Integer, ByVal ypos As Integer, ByVal orientation As Char, ByVal model As Integer, ByVal dip As Integer, ByVal text As String) As Integer
        Return ZPL_QRCode(printer, xpos, ypos, orientation, model, dip, text)
    End Function

    Function UpcExtensions(ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal lineabove As Char, ByVal text As String) As Integer
        Return ZPL_UpcExtensions(printer, xpos, ypos, codewidth, orientation, codeheight, line, lineabove, text)
    End Function

    ''' <summary>
    ''' text has no ByVal keyword, but VB passes parameters by value by default, so it behaves like
    ''' the others. digit is the last Char, after lineabove.
    ''' </summary>
    Function UpcaBarcode(ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal lineabove As Char, ByVal digit As Char, text As String) As Integer
        Return ZPL_UpcaBarcode(printer, xpos, ypos, codewidth, orientation, codeheight, line, lineabove, digit, text)

    End Function

    ''' <summary>
    ''' level, columns, rows, formatid and aspectratio are five Integers after codeheight, forwarded
    ''' unchanged.
    ''' </summary>
    Function DataMatrixBarcode(ByVal xpos As Integer, ByVal ypos As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal level As Integer, ByVal columns As Integer, ByVal rows As Integer, ByVal formatid As Integer, ByVal aspectratio As Integer, ByVal text As String) As Integer
        Return ZPL_DataMatrixBarcode(printer, xpos, ypos, orientation, codeheight, level, columns, rows, formatid, aspectratio, text)
    End Function

    ''' <summary>
    ''' The wrapper keeps no copy of the character, so this class cannot report which one is
    ''' currently set.
    ''' </summary>
    Function SetChangeCaret(ByVal charactor As Char) As Integer
        Return ZPL_SetChangeCaret(printer, charactor)
    End Function

    ''' <summary>
    ''' postaltype is an Integer placed after the two line Chars, just before text.
    ''' </summary>
    Function PostalBarcode(ByVal xpos As Integer, ByVal ypos As Integer, ByVal codewidth As Integer, ByVal orientation As Char, ByVal codeheight As Integer, ByVal line As Char, ByVal lineabove As Char, ByVal postaltype As Integer, ByVal text As String) As Integer
        Return ZPL_PostalBarcode(printer, xpos, ypos, codewidth, orientation, codeheight, line, lineabove, postaltype, text)
    End Function

    Function SetChangeDelimiter(ByVal charactor As Char) As Integer
        Return ZPL_SetChangeDelimiter(printer, charactor)
    End Function

    ''' <summary>
    ''' fontname is one Char, followed by height and width as Integers, the same relative order
    ''' ScalableFontText uses.
    ''' </summary>
    Function SetChangDefaultFont(ByVal fontname As Char, ByVal height As Integer, ByVal width As Integer) As Integer
        Return ZPL_SetChangDefaultFont(printer, fontname, height, width)
    End Function

    ''' <summary>
    ''' charactor has no ByVal keyword but is passed by value, VB's default.
    ''' </summary>
    Function SetChangeTilde(charactor As Char) As Integer
        Return ZPL_SetChangeTilde(printer, charactor)
    End Function

    Function GraphicBox(ByVal xPos As Integer, ByVal yPos As Integer, ByVal width As Integer, ByVal height As Integer, ByVal thickness As Integer, ByVal rounding As Integer) As Integer
        Return ZPL_GraphicBox(printer, xPos, yPos, width, height, thickness, rounding)
    End Function

    ''' <summary>
    ''' Takes a single diameter, whereas GraphicEllipse takes separate width and height.
    ''' </summary>
    Function GraphicCircle(ByVal xPos As Integer, ByVal yPos As Integer, ByVal diameter As Integer, ByVal thickness As Integer) As Integer
        Return ZPL_GraphicCircle(printer, xPos, yPos, diameter, thickness)
    End Function

    ''' <summary>
    ''' orientation is the last argument here, after thickness, unlike the barcode wrappers where it
    ''' follows the position and width.
    ''' </summary>
    Function GraphicDiagonalLine(ByVal xPos As Integer, ByVal yPos As Integer, ByVal width As Integer, ByVal height As Integer, ByVal thickness As Integer, ByVal orientation As Char) As Integer
        Return ZPL_GraphicDiagonalLine(printer, xPos, yPos, width, height, thickness, orientation)
    End Function

    Function GraphicEllipse(ByVal xPos As Integer, ByVal yPos As Integer, ByVal width As Integer, ByVal height As Integer, ByVal thickness As Integer) As Integer
        Return ZPL_GraphicEllipse(printer, xPos, yPos, width, height, thickness)
    End Function

    ''' <summary>
    ''' imgname is converted to ANSI. Names with characters outside the code page change before the
    ''' SDK looks them up.
    ''' </summary>
    Function PrintImage(ByVal xpos As Integer, ByVal ypos As Integer, ByVal imgname As String) As Integer
        Return ZPL_PrintImage(printer, xpos, ypos, imgname)
    End Function

    Function GraphicSymbol(ByVal xPos As Integer, ByVal yPos As Integer, ByVal orientation As Char, ByVal width As Integer, ByVal height As Integer, ByVal type As String) As Integer
        Return ZPL_GraphicSymbol(printer, xPos, yPos, orientation, width, height, type)
    End Function

    ''' <summary>
    ''' The caller allocates the array; only its reference is forwarded, with no length, so sizing
    ''' it is left to the caller. A Nothing array reaches the SDK as a null pointer.
    ''' </summary>
    Function HostStatusReturn(ByVal charactor As Byte()) As Integer
        Return ZPL_HostStatusReturn(printer, charactor)
    End Function

    Function SetMediaSensorCalibration() As Integer
        Return ZPL_SetMediaSensorCalibration(printer)
    End Function

    ''' <summary>
    ''' enable is an Integer here, while SetLabelReversePrint and SetPrintingMirrorImage take a
    ''' Char.
    ''' </summary>
    Function SetDiagnosticsMode(ByVal enable As Integer) As Integer
        Return ZPL_SetDiagnosticsMode(printer, enable)
    End Function

    ''' <summary>
    ''' The printer field is untouched by this call, so later wrappers keep using the same handle.
    ''' </summary>
    Function SetPowerOnReset() As Integer
        Return ZPL_SetPowerOnReset(printer)
    End Function

    Function SetLabelHome(ByVal xPos As Integer, ByVal yPos As Integer) As Integer
        Return ZPL_SetLabelHome(printer, xPos, yPos)
    End Function

    Function SetLabelLength(ByVal length As Integer) As Integer
        Return ZPL_SetLabelLength(printer, length)
    End Function

    ''' <summary>
    ''' enable is a Char, narrowed to one ANSI byte.
    ''' </summary>
    Function SetLabelReversePrint(ByVal enable As Char) As Integer
        Return ZPL_SetLabelReversePrint(printer, enable)
    End Function

    ''' <summary>
    ''' shift is forwarded as a signed Integer without clamping, so negative values reach the SDK as
    ''' given.
    ''' </summary>
    Function SetLabelShift(ByVal shift As Integer) As Integer
        Return ZPL_SetLabelShift(printer, shift)
    End Function

    Function SetLabelTop(ByVal top As Integer) As Integer
        Return ZPL_SetLabelTop(printer, top)
    End Function

    ''' <summary>
    ''' Both mode and prepeelselect are Chars, and their order must match the native prototype.
    ''' </summary>
    Function SetPrintMode(ByVal mode As Char, ByVal prepeelselect As Char) As Integer
        Return ZPL_SetPrintMode(printer, mode, prepeelselect)
    End Function

    ''' <summary>
    ''' mediatype is a Char followed by an Integer offset.
    ''' </summary>
    Function SetMediaTracking(ByVal mediatype As Char, ByVal offset As Integer) As Integer
        Return ZPL_SetMediaTracking(printer, mediatype, offset)
    End Function

    Function SetMediaType(ByVal type As Char) As Integer
        Return ZPL_SetMediaType(printer, type)
    End Function

    ''' <summary>
    ''' type is an Integer here, while SetMediaType takes its type as a Char.
    ''' </summary>
    Function SlewToHomePosition(ByVal type As Integer) As Integer
        Return ZPL_SlewToHomePosition(printer, type)
    End Function

    Function SetPrintingMirrorImage(ByVal enable As Char) As Integer
        Return ZPL_SetPrintingMirrorImage(printer, enable)
    End Function

    Function SetPrintOrientation(ByVal orientation As Char) As Integer
        Return ZPL_SetPrintOrientation(printer, orientation)
    End Function

    ''' <summary>
    ''' Three Integers followed by the Char count, forwarded in that order.
    ''' </summary>
    Function SetPrintQuantity(ByVal total As Integer, ByVal values As Integer, ByVal number As Integer, ByVal count As Char) As Integer
        Return ZPL_SetPrintQuantity(printer, total, values, number, count)
    End Function

    ''' <summary>
    ''' Speeds go in the order print, slew, backfeed. Nothing here distinguishes them, so the
    ''' position alone decides which is which.
    ''' </summary>
    Function SetPrintRate(ByVal printSpeed As Integer, ByVal slewSpeed As Integer, ByVal backfeedSpeed As Integer) As Integer
        Return ZPL_SetPrintRate(printer, printSpeed, slewSpeed, backfeedSpeed)
    End Function

    Function SetPrintWidth(ByVal width As Integer) As Integer
        Return ZPL_SetPrintWidth(printer, width)
    End Function

    ''' <summary>
    ''' protocolModo fills the native protocolmode slot; only position matters across the boundary,
    ''' not the parameter names.
    ''' </summary>
    Function SetSerialCommunications(ByVal baudRate As Integer, ByVal wordLength As Integer, ByVal parity As Char, ByVal stopBits As Integer, ByVal protocolModo As Char, ByVal zebraProtocol As Char) As Integer
        Return ZPL_SetSerialCommunications(printer, baudRate, wordLength, parity, stopBits, protocolModo, zebraProtocol)
    End Function


    Function SetPrintDarkness(ByVal darkness As Integer) As Integer
        Return ZPL_SetPrintDarkness(printer, darkness)
    End Function

    ''' <summary>
    ''' mask and increment are Strings, not numbers, so any formatting of them is left to the native
    ''' side.
    ''' </summary>
    Function SetSerializationField(ByVal xPos As Integer, ByVal yPos As Integer, ByVal mask As String, ByVal increment As String, ByVal text As String) As Integer
        Return ZPL_SetSerializationField(printer, xPos, yPos, mask, increment, text)
    End Function

    Function SetTearOffAdjustPosition(ByVal position As Integer) As Integer
        Return ZPL_SetTearOffAdjustPosition(printer, position)
    End Function

    ''' <summary>
    ''' Takes only the handle and, like the others, returns the native code untouched.
    ''' </summary>
    Function PrintConfigurationLabel() As Integer
        Return ZPL_PrintConfigurationLabel(printer)
    End Function

End Class
