/* Stand-in for the Windows DLL functions the parts declare (user32, shell32, winspool.drv, mpr).
   Linux has no Win32 windows or network drives: each call returns at once with
   the plain result a desktop without such things would give, so the callers go on. */
#include <stdint.h>
#include <string.h>

typedef intptr_t HANDLE;
typedef int (*ENUMPROC)(HANDLE, int);

/* user32: no top-level Win32 windows exist, so enumeration reports none. */
HANDLE SetFocus(HANDLE hWnd) { return hWnd; }
int PostMessageA(HANDLE hWnd, int msg, int wParam, const char *lParam) { return 1; }
HANDLE GetShellWindow(void) { return 0; }
int GetWindowTextLengthW(HANDLE hWnd) { return 0; }
int GetWindowTextLength(HANDLE hWnd) { return 0; }
int GetWindowTextW(HANDLE hWnd, void *text, int max) { if (text && max > 0) memset(text, 0, 2); return 0; }
int GetWindowText(HANDLE hWnd, void *text, int max) { return GetWindowTextW(hWnd, text, max); }
int GetWindowInfo(HANDLE hWnd, void *info) { return 0; }
unsigned GetWindowThreadProcessId(HANDLE hWnd, unsigned *pid) { if (pid) *pid = 0; return 0; }
int IsWindowVisible(HANDLE hWnd) { return 0; }
int EnumWindows(ENUMPROC proc, int lParam) { return 1; }

/* shell32: nobody listens for association changes. */
void SHChangeNotify(int eventId, int flags, intptr_t item1, intptr_t item2) { }

/* winspool: the printers are CUPS's (libcups, loaded when first needed). A printer opens when CUPS
   has a destination of that name; its properties "dialog" closes at once with OK. */
#include <dlfcn.h>
int OpenPrinterA(const char *name, int *handle, void *defaults) {
    void *cups = name ? dlopen("libcups.so.2", RTLD_LAZY) : 0;
    void *(*getDest)(void *, const char *, const char *) = cups ? dlsym(cups, "cupsGetNamedDest") : 0;
    void (*freeDests)(int, void *) = cups ? dlsym(cups, "cupsFreeDests") : 0;
    void *dest = getDest ? getDest(0, name, 0) : 0;
    if (dest && freeDests) freeDests(1, dest);
    if (handle) *handle = dest ? 1 : 0;
    return dest != 0;
}
int ClosePrinter(int handle) { return 1; }
int PrinterProperties(int hWnd, int hPrinter) { return 1; }

/* mpr: no drive is mapped to a network share (ERROR_NOT_CONNECTED). */
int WNetGetConnectionA(const char *local, char *remote, int *length) { return 2250; }
