/*
 * Stand-in for the label printer maker's native ZPL SDK (ZPL_SDK.dll), which cannot be had here.
 * Written from the declarations in src/DemoPrinter.vb alone: each export sends its ZPL at once
 * over a TCP connection to the printer (tcp://HOST:PORT). The build of each program that loads
 * DemoPrinter compiles it into its output folder as ZPL_SDK.dll.so (see ZPL_SDK.targets).
 */
#include <netdb.h>
#include <poll.h>
#include <stdarg.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/socket.h>
#include <time.h>
#include <unistd.h>

#define E_SUCCESS 0
#define E_INVALID_PARAMETER -1
#define E_CANNOT_OPEN_PORT -2
#define E_PORT_NOT_OPEN -3
#define E_SEND_RECEIVE -4
#define E_INVALID_HANDLE -6

#define LANG_ENGLISH 1
#define STATUS_WAIT_MS 3000

typedef struct {
    char *model;
    int fd;      /* -1 while no port is open */
    char caret;  /* format prefix, ^ until ^CC */
    char tilde;  /* control prefix, ~ until ^CT */
    char delim;  /* delimiter, comma until ^CD */
} Printer;

static int bad_text(const char *s) { return s == NULL || *s == '\0'; }

/*
 * Formats one command and sends it on the open port. In fmt, ^, ~ and , stand for the handle's
 * current prefix and delimiter; the arguments (field data) are sent as given.
 */
static int send_zpl(Printer *p, const char *fmt, ...)
{
    if (p == NULL) return E_INVALID_HANDLE;
    if (p->fd < 0) return E_PORT_NOT_OPEN;
    char *own = malloc(2 * strlen(fmt) + 1), *o = own;
    for (const char *f = fmt; *f; f++) {
        char c = *f == '^' ? p->caret : *f == '~' ? p->tilde : *f == ',' ? p->delim : *f;
        if (c == '%' && *f != '%') *o++ = '%';
        *o++ = c;
    }
    *o = '\0';
    va_list args, again;
    va_start(args, fmt);
    va_copy(again, args);
    int len = vsnprintf(NULL, 0, own, args);
    char *zpl = malloc(len + 1);
    vsnprintf(zpl, len + 1, own, again);
    va_end(again);
    va_end(args);
    int rc = E_SUCCESS;
    for (int sent = 0; sent < len && rc == E_SUCCESS;) {
        ssize_t n = send(p->fd, zpl + sent, len - sent, MSG_NOSIGNAL);
        if (n <= 0) rc = E_SEND_RECEIVE; else sent += n;
    }
    free(zpl);
    free(own);
    return rc;
}

int FormatError(int error_no, int langid, char *buf, int pos, int bufSize)
{
    if (langid != LANG_ENGLISH || buf == NULL || pos < 0 || bufSize <= 0) return E_INVALID_PARAMETER;
    const char *text;
    switch (error_no) {
    case E_SUCCESS: text = "Success"; break;
    case E_INVALID_PARAMETER: text = "Invalid parameter"; break;
    case E_CANNOT_OPEN_PORT: text = "Cannot open port"; break;
    case E_PORT_NOT_OPEN: text = "Port is not open"; break;
    case E_SEND_RECEIVE: text = "Send or receive failed"; break;
    case E_INVALID_HANDLE: text = "Invalid printer handle"; break;
    default: text = "Unknown error"; break;
    }
    snprintf(buf + pos, bufSize, "%s", text);
    return E_SUCCESS;
}

int PrinterCreator(void **printer, const char *model)
{
    if (printer == NULL || bad_text(model)) return E_INVALID_PARAMETER;
    Printer *p = malloc(sizeof *p);
    p->model = strdup(model);
    p->fd = -1;
    p->caret = '^';
    p->tilde = '~';
    p->delim = ',';
    *printer = p;
    return E_SUCCESS;
}

int PortClose(Printer *p)
{
    if (p == NULL) return E_INVALID_HANDLE;
    if (p->fd < 0) return E_PORT_NOT_OPEN;
    close(p->fd);
    p->fd = -1;
    return E_SUCCESS;
}

int PrinterDestroy(Printer *p)
{
    if (p == NULL) return E_INVALID_HANDLE;
    PortClose(p);
    free(p->model);
    free(p);
    return E_SUCCESS;
}

int PortOpen(Printer *p, const char *portSetting)
{
    if (p == NULL) return E_INVALID_HANDLE;
    if (bad_text(portSetting) || strncmp(portSetting, "tcp://", 6) != 0) return E_INVALID_PARAMETER;
    char host[256];
    const char *hostStart = portSetting + 6, *colon = strrchr(hostStart, ':');
    if (colon == NULL || colon == hostStart || colon - hostStart >= (long)sizeof host
        || colon[1] == '\0' || strspn(colon + 1, "0123456789") != strlen(colon + 1))
        return E_INVALID_PARAMETER;
    memcpy(host, hostStart, colon - hostStart);
    host[colon - hostStart] = '\0';
    PortClose(p);
    struct addrinfo hints = {0}, *found;
    hints.ai_family = AF_UNSPEC;
    hints.ai_socktype = SOCK_STREAM;
    if (getaddrinfo(host, colon + 1, &hints, &found) != 0) return E_CANNOT_OPEN_PORT;
    for (struct addrinfo *a = found; a != NULL && p->fd < 0; a = a->ai_next) {
        p->fd = socket(a->ai_family, a->ai_socktype, a->ai_protocol);
        if (p->fd >= 0 && connect(p->fd, a->ai_addr, a->ai_addrlen) != 0) {
            close(p->fd);
            p->fd = -1;
        }
    }
    freeaddrinfo(found);
    return p->fd >= 0 ? E_SUCCESS : E_CANNOT_OPEN_PORT;
}

int ZPL_StartFormat(Printer *p) { return send_zpl(p, "^XA"); }

int ZPL_EndFormat(Printer *p) { return send_zpl(p, "^XZ"); }

static long now_ms(void)
{
    struct timespec t;
    clock_gettime(CLOCK_MONOTONIC, &t);
    return t.tv_sec * 1000L + t.tv_nsec / 1000000L;
}

/* Sends ~HS and copies the answer, three strings each STX ... ETX CR LF, into buf. */
int ZPL_HostStatusReturn(Printer *p, char *buf)
{
    if (p != NULL && buf == NULL) return E_INVALID_PARAMETER;
    int rc = send_zpl(p, "~HS");
    if (rc != E_SUCCESS) return rc;
    char answer[1024];
    int len = 0, etx = 0;
    long deadline = now_ms() + STATUS_WAIT_MS;
    while (etx < 3 || answer[len - 1] != '\n') {
        struct pollfd wait = {p->fd, POLLIN, 0};
        long left = deadline - now_ms();
        if (left <= 0 || len == (int)sizeof answer || poll(&wait, 1, (int)left) <= 0) return E_SEND_RECEIVE;
        ssize_t n = recv(p->fd, answer + len, sizeof answer - len, 0);
        if (n <= 0) return E_SEND_RECEIVE;
        for (ssize_t i = 0; i < n; i++) etx += answer[len + i] == '\003';
        len += n;
    }
    memcpy(buf, answer, len);
    buf[len] = '\0';
    return E_SUCCESS;
}

/* Text: ^A{fontname}{orientation} is a scalable font, ZPL_Text uses font 0 with ^CI. */
int ZPL_ScalableFontText(Printer *p, int xPos, int yPos, char fontname, char orientation, int height, int width, const char *text)
{
    return bad_text(text) ? E_INVALID_PARAMETER
        : send_zpl(p, "^FO%d,%d^A%c%c,%d,%d^FD%s^FS", xPos, yPos, fontname, orientation, height, width, text);
}

int ZPL_Text(Printer *p, int xPos, int yPos, char orientation, int fontheight, int fontwidth, int encodetype, const char *text)
{
    return bad_text(text) ? E_INVALID_PARAMETER
        : send_zpl(p, "^FO%d,%d^CI%d^A0%c,%d,%d^FD%s^FS", xPos, yPos, encodetype, orientation, fontheight, fontwidth, text);
}

/* Barcodes: each export's argument order follows its declaration in DemoPrinter.vb. */
int ZPL_AztecBarcode(Printer *p, int xPos, int yPos, char orientation, int dpi, char ext_channel, int eccleve, char menusymbol, int symbols, const char *text)
{
    return bad_text(text) ? E_INVALID_PARAMETER
        : send_zpl(p, "^FO%d,%d^B0%c,%d,%c,%d,%c,%d^FD%s^FS", xPos, yPos, orientation, dpi, ext_channel, eccleve, menusymbol, symbols, text);
}

int ZPL_BarCode11(Printer *p, int xPos, int yPos, int codewidth, char orientation, char digit, int codeheight, char line, char lineovecode, const char *text)
{
    return bad_text(text) ? E_INVALID_PARAMETER
        : send_zpl(p, "^FO%d,%d^BY%d^B1%c,%c,%d,%c,%c^FD%s^FS", xPos, yPos, codewidth, orientation, digit, codeheight, line, lineovecode, text);
}

int ZPL_BarCode25(Printer *p, char type, int xpos, int ypos, int codewidth, char orientation, int codeheight, char line, char lineovecode, char digit, const char *text)
{
    return bad_text(text) || strchr("2IJ", type) == NULL || type == '\0' ? E_INVALID_PARAMETER
        : send_zpl(p, "^FO%d,%d^BY%d^B%c%c,%d,%c,%c,%c^FD%s^FS", xpos, ypos, codewidth, type, orientation, codeheight, line, lineovecode, digit, text);
}

int ZPL_BarCode39(Printer *p, int xpos, int ypos, int codewidth, char orientation, char digit, int codeheight, char line, char lineovecode, const char *text)
{
    return bad_text(text) ? E_INVALID_PARAMETER
        : send_zpl(p, "^FO%d,%d^BY%d^B3%c,%c,%d,%c,%c^FD%s^FS", xpos, ypos, codewidth, orientation, digit, codeheight, line, lineovecode, text);
}

int ZPL_BarCode49(Printer *p, int xpos, int ypos, int codewidth, char orientation, int codeheight, char line, char mode, const char *text)
{
    return bad_text(text) ? E_INVALID_PARAMETER
        : send_zpl(p, "^FO%d,%d^BY%d^B4%c,%d,%c,%c^FD%s^FS", xpos, ypos, codewidth, orientation, codeheight, line, mode, text);
}

int ZPL_PlanetCode(Printer *p, int xpos, int ypos, int codewidth, char orientation, int codeheight, char line, char lineovecode, const char *text)
{
    return bad_text(text) ? E_INVALID_PARAMETER
        : send_zpl(p, "^FO%d,%d^BY%d^B5%c,%d,%c,%c^FD%s^FS", xpos, ypos, codewidth, orientation, codeheight, line, lineovecode, text);
}

int ZPL_Pdf417(Printer *p, int xpos, int ypos, int codewidth, char orientation, int codeheight, int sucurity_level, int columns, int rows, char truncate, const char *text)
{
    return bad_text(text) ? E_INVALID_PARAMETER
        : send_zpl(p, "^FO%d,%d^BY%d^B7%c,%d,%d,%d,%d,%c^FD%s^FS", xpos, ypos, codewidth, orientation, codeheight, sucurity_level, columns, rows, truncate, text);
}

int ZPL_CodeEan8(Printer *p, int xpos, int ypos, int codewidth, char orientation, int codeheight, char line, char lineovecode, const char *text)
{
    return bad_text(text) ? E_INVALID_PARAMETER
        : send_zpl(p, "^FO%d,%d^BY%d^B8%c,%d,%c,%c^FD%s^FS", xpos, ypos, codewidth, orientation, codeheight, line, lineovecode, text);
}

int ZPL_UpceCode(Printer *p, int xpos, int ypos, int codewidth, char orientation, int codeheight, char line, char lineovecode, const char *text)
{
    return bad_text(text) ? E_INVALID_PARAMETER
        : send_zpl(p, "^FO%d,%d^BY%d^B9%c,%d,%c,%c^FD%s^FS", xpos, ypos, codewidth, orientation, codeheight, line, lineovecode, text);
}

int ZPL_BarCode93(Printer *p, int xpos, int ypos, int codewidth, char orientation, int codeheight, char line, char lineovecode, char digit, const char *text)
{
    return bad_text(text) ? E_INVALID_PARAMETER
        : send_zpl(p, "^FO%d,%d^BY%d^BA%c,%d,%c,%c,%c^FD%s^FS", xpos, ypos, codewidth, orientation, codeheight, line, lineovecode, digit, text);
}

int ZPL_BarCode128(Printer *p, int xpos, int ypos, int codewidth, char orientation, int codeheight, char line, char lineovecode, char checkdigit, char mode, const char *text)
{
    return bad_text(text) ? E_INVALID_PARAMETER
        : send_zpl(p, "^FO%d,%d^BY%d^BC%c,%d,%c,%c,%c,%c^FD%s^FS", xpos, ypos, codewidth, orientation, codeheight, line, lineovecode, checkdigit, mode, text);
}

int ZPL_CodeEan13(Printer *p, int xpos, int ypos, int codewidth, char orientation, int codeheight, char line, char lineabove, const char *text)
{
    return bad_text(text) ? E_INVALID_PARAMETER
        : send_zpl(p, "^FO%d,%d^BY%d^BE%c,%d,%c,%c^FD%s^FS", xpos, ypos, codewidth, orientation, codeheight, line, lineabove, text);
}

int ZPL_MicroPdf417(Printer *p, int xpos, int ypos, int codewidth, char orientation, int codeheight, int mode, const char *text)
{
    return bad_text(text) ? E_INVALID_PARAMETER
        : send_zpl(p, "^FO%d,%d^BY%d^BF%c,%d,%d^FD%s^FS", xpos, ypos, codewidth, orientation, codeheight, mode, text);
}

int ZPL_AnsiCodebar(Printer *p, int xpos, int ypos, int codewidth, char orientation, int codeheight, char line, char lineabove, char startchar, char stopchar, const char *text)
{
    return bad_text(text) ? E_INVALID_PARAMETER
        : send_zpl(p, "^FO%d,%d^BY%d^BK%c,N,%d,%c,%c,%c,%c^FD%s^FS", xpos, ypos, codewidth, orientation, codeheight, line, lineabove, startchar, stopchar, text);
}

int ZPL_LogMarsBarcode(Printer *p, int xpos, int ypos, int codewidth, char orientation, int codeheight, char lineabove, const char *text)
{
    return bad_text(text) ? E_INVALID_PARAMETER
        : send_zpl(p, "^FO%d,%d^BY%d^BL%c,%d,%c^FD%s^FS", xpos, ypos, codewidth, orientation, codeheight, lineabove, text);
}

int ZPL_MsiBarcode(Printer *p, int xpos, int ypos, int codewidth, char orientation, char checkdigit, int codeheight, char line, char lineabove, char insertcheck, const char *text)
{
    return bad_text(text) ? E_INVALID_PARAMETER
        : send_zpl(p, "^FO%d,%d^BY%d^BM%c,%c,%d,%c,%c,%c^FD%s^FS", xpos, ypos, codewidth, orientation, checkdigit, codeheight, line, lineabove, insertcheck, text);
}

int ZPL_PlesseyBarcode(Printer *p, int xpos, int ypos, int codewidth, char orientation, char checkdigit, int codeheight, char line, char lineabove, const char *text)
{
    return bad_text(text) ? E_INVALID_PARAMETER
        : send_zpl(p, "^FO%d,%d^BY%d^BP%c,%c,%d,%c,%c^FD%s^FS", xpos, ypos, codewidth, orientation, checkdigit, codeheight, line, lineabove, text);
}

/* "QA," is field data, so it goes as an argument and keeps its comma after ^CD. */
int ZPL_QRCode(Printer *p, int xpos, int ypos, char orientation, int model, int dip, const char *text)
{
    return bad_text(text) ? E_INVALID_PARAMETER
        : send_zpl(p, "^FO%d,%d^BQ%c,%d,%d^FD%s%s^FS", xpos, ypos, orientation, model, dip, "QA,", text);
}

int ZPL_UpcExtensions(Printer *p, int xpos, int ypos, int codewidth, char orientation, int codeheight, char line, char lineabove, const char *text)
{
    return bad_text(text) ? E_INVALID_PARAMETER
        : send_zpl(p, "^FO%d,%d^BY%d^BS%c,%d,%c,%c^FD%s^FS", xpos, ypos, codewidth, orientation, codeheight, line, lineabove, text);
}

int ZPL_UpcaBarcode(Printer *p, int xpos, int ypos, int codewidth, char orientation, int codeheight, char line, char lineabove, char digit, const char *text)
{
    return bad_text(text) ? E_INVALID_PARAMETER
        : send_zpl(p, "^FO%d,%d^BY%d^BU%c,%d,%c,%c,%c^FD%s^FS", xpos, ypos, codewidth, orientation, codeheight, line, lineabove, digit, text);
}

int ZPL_DataMatrixBarcode(Printer *p, int xpos, int ypos, char orientation, int codeheight, int level, int columns, int rows, int formatid, int aspectratio, const char *text)
{
    return bad_text(text) ? E_INVALID_PARAMETER
        : send_zpl(p, "^FO%d,%d^BX%c,%d,%d,%d,%d,%d,,%d^FD%s^FS", xpos, ypos, orientation, codeheight, level, columns, rows, formatid, aspectratio, text);
}

int ZPL_PostalBarcode(Printer *p, int xpos, int ypos, int codewidth, char orientation, int codeheight, char line, char lineabove, int postaltype, const char *text)
{
    return bad_text(text) ? E_INVALID_PARAMETER
        : send_zpl(p, "^FO%d,%d^BY%d^BZ%c,%d,%c,%c,%d^FD%s^FS", xpos, ypos, codewidth, orientation, codeheight, line, lineabove, postaltype, text);
}

/* Control characters: sent with the old prefix, used by every later command once sent. */
int ZPL_SetChangeCaret(Printer *p, char charactor)
{
    int rc = send_zpl(p, "^CC%c", charactor);
    if (rc == E_SUCCESS) p->caret = charactor;
    return rc;
}

int ZPL_SetChangeDelimiter(Printer *p, char charactor)
{
    int rc = send_zpl(p, "^CD%c", charactor);
    if (rc == E_SUCCESS) p->delim = charactor;
    return rc;
}

int ZPL_SetChangeTilde(Printer *p, char charactor)
{
    int rc = send_zpl(p, "^CT%c", charactor);
    if (rc == E_SUCCESS) p->tilde = charactor;
    return rc;
}

int ZPL_SetChangDefaultFont(Printer *p, char fontname, int height, int width)
{
    return send_zpl(p, "^CF%c,%d,%d", fontname, height, width);
}

/* Graphics: the B is the line colour, black. */
int ZPL_GraphicBox(Printer *p, int xPos, int yPos, int width, int height, int thickness, int rounding)
{
    return send_zpl(p, "^FO%d,%d^GB%d,%d,%d,B,%d^FS", xPos, yPos, width, height, thickness, rounding);
}

int ZPL_GraphicCircle(Printer *p, int xPos, int yPos, int diameter, int thickness)
{
    return send_zpl(p, "^FO%d,%d^GC%d,%d,B^FS", xPos, yPos, diameter, thickness);
}

int ZPL_GraphicDiagonalLine(Printer *p, int xPos, int yPos, int width, int height, int thickness, char orientation)
{
    return send_zpl(p, "^FO%d,%d^GD%d,%d,%d,B,%c^FS", xPos, yPos, width, height, thickness, orientation);
}

int ZPL_GraphicEllipse(Printer *p, int xPos, int yPos, int width, int height, int thickness)
{
    return send_zpl(p, "^FO%d,%d^GE%d,%d,%d,B^FS", xPos, yPos, width, height, thickness);
}

int ZPL_PrintImage(Printer *p, int xpos, int ypos, const char *imgname)
{
    return bad_text(imgname) ? E_INVALID_PARAMETER : send_zpl(p, "^FO%d,%d^XG%s,1,1^FS", xpos, ypos, imgname);
}

int ZPL_GraphicSymbol(Printer *p, int xPos, int yPos, char orientation, int width, int height, const char *type)
{
    return bad_text(type) ? E_INVALID_PARAMETER
        : send_zpl(p, "^FO%d,%d^GS%c,%d,%d^FD%s^FS", xPos, yPos, orientation, height, width, type);
}

int ZPL_SetSerializationField(Printer *p, int xPos, int yPos, const char *mask, const char *increment, const char *text)
{
    return bad_text(mask) || bad_text(increment) || bad_text(text) ? E_INVALID_PARAMETER
        : send_zpl(p, "^FO%d,%d^FD%s^SF%s,%s^FS", xPos, yPos, text, mask, increment);
}

/* Printer commands. */
int ZPL_SetMediaSensorCalibration(Printer *p) { return send_zpl(p, "~JC"); }

int ZPL_SetDiagnosticsMode(Printer *p, int isenable) { return send_zpl(p, isenable != 0 ? "~JD" : "~JE"); }

int ZPL_SetPowerOnReset(Printer *p) { return send_zpl(p, "~JR"); }

int ZPL_SlewToHomePosition(Printer *p, int type)
{
    return type == 0 ? send_zpl(p, "^PH") : type == 1 ? send_zpl(p, "~PH") : E_INVALID_PARAMETER;
}

int ZPL_PrintConfigurationLabel(Printer *p) { return send_zpl(p, "~WC"); }

/* Label layout. */
int ZPL_SetLabelHome(Printer *p, int xPos, int yPos) { return send_zpl(p, "^LH%d,%d", xPos, yPos); }

int ZPL_SetLabelLength(Printer *p, int length) { return send_zpl(p, "^LL%d", length); }

int ZPL_SetLabelReversePrint(Printer *p, char enable) { return send_zpl(p, "^LR%c", enable); }

int ZPL_SetLabelShift(Printer *p, int shift) { return send_zpl(p, "^LS%d", shift); }

int ZPL_SetLabelTop(Printer *p, int top) { return send_zpl(p, "^LT%d", top); }

int ZPL_SetPrintingMirrorImage(Printer *p, char enable) { return send_zpl(p, "^PM%c", enable); }

int ZPL_SetPrintOrientation(Printer *p, char orientation) { return send_zpl(p, "^PO%c", orientation); }

int ZPL_SetPrintWidth(Printer *p, int width) { return send_zpl(p, "^PW%d", width); }

/* Printing, media and communication. */
int ZPL_SetPrintMode(Printer *p, char mode, char prepeelselect) { return send_zpl(p, "^MM%c,%c", mode, prepeelselect); }

int ZPL_SetMediaTracking(Printer *p, char mediatype, int offset) { return send_zpl(p, "^MN%c,%d", mediatype, offset); }

int ZPL_SetMediaType(Printer *p, char type) { return send_zpl(p, "^MT%c", type); }

int ZPL_SetPrintQuantity(Printer *p, int total, int values, int number, char count)
{
    return send_zpl(p, "^PQ%d,%d,%d,%c", total, values, number, count);
}

int ZPL_SetPrintRate(Printer *p, int printSpeed, int slewSpeed, int backfeedSpeed)
{
    return send_zpl(p, "^PR%d,%d,%d", printSpeed, slewSpeed, backfeedSpeed);
}

int ZPL_SetPrintDarkness(Printer *p, int darkness) { return send_zpl(p, "~SD%02d", darkness); }

int ZPL_SetTearOffAdjustPosition(Printer *p, int position) { return send_zpl(p, "~TA%03d", position); }

int ZPL_SetSerialCommunications(Printer *p, int baudrate, int wordlength, char parity, int stopbits, char protocolmode, char zebraprotocol)
{
    return send_zpl(p, "^SC%d,%d,%c,%d,%c,%c", baudrate, wordlength, parity, stopbits, protocolmode, zebraprotocol);
}
