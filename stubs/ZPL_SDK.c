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
    if (p->fd >= 0) PortClose(p);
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
