/*
 * Stand-in for the Windows API DLLs that Module1 declares (user32, kernel32, shell32, gdi32).
 * Windows DLLs are not to be had here; the build compiles this file as lib<dll>.so beside the
 * program, where Mono finds it. It holds only the functions a job's path calls. Window and
 * input functions report that there is nothing (no windows, no input sent, calls that fail);
 * the waitable timer really waits for its due time, so the sleep job runs through.
 */
#include <stdint.h>
#include <string.h>
#include <time.h>
#include <unistd.h>

typedef int BOOL;
typedef struct { int left, top, right, bottom; } RECT;

/* user32 */
int GetDesktopWindow(void) { return 0; }
BOOL SetWindowPos(int h, int after, int x, int y, int cx, int cy, unsigned flags) { return 0; }
unsigned SendInput(unsigned n, void *inputs, int size) { return 0; }
unsigned MapVirtualKeyA(unsigned code, unsigned type) { return 0; }
BOOL PostMessageA(void *h, unsigned msg, int wp, void *lp) { return 0; }
/* No windows exist here: the callback is never called and enumeration succeeds. */
BOOL EnumWindows(void *proc, void *lp) { return 1; }
BOOL IsWindowVisible(void *h) { return 0; }
int GetWindowTextA(void *h, char *buf, int max) { if (buf && max > 0) buf[0] = 0; return 0; }
unsigned GetWindowThreadProcessId(void *h, unsigned *pid) { if (pid) *pid = 0; return 0; }
BOOL GetWindowRect(void *h, RECT *r) { if (r) memset(r, 0, sizeof *r); return 0; }
BOOL IsIconic(void *h) { return 0; }
BOOL ShowWindowAsync(void *h, int cmd) { return 0; }

/* shell32: no special folders are known, so every lookup fails (E_FAIL). */
int SHGetFolderPathA(int owner, int folder, int token, int flags, char *path) { return (int)0x80004005; }

/* gdi32: nothing is drawn through device contexts. */
void *SelectObject(void *dc, void *obj) { return 0; }
BOOL BitBlt(void *dst, int x, int y, int w, int h, void *src, int sx, int sy, unsigned rop) { return 0; }
BOOL DeleteObject(void *obj) { return 1; }

/* kernel32: a one-shot waitable timer with an absolute due time (FILETIME, UTC). Handles are small
 * numbers, as on Windows, since the program keeps them in an Integer. */
typedef struct { int64_t due; int armed, used; } TIMER;
static TIMER timers[16];
static TIMER *timer_of(void *h) {
    intptr_t i = (intptr_t)h - 1;
    return i >= 0 && i < 16 && timers[i].used ? &timers[i] : 0;
}
#define FILETIME_UNIX_DIFF 116444736000000000LL

static int64_t now_filetime(void) {
    struct timespec ts;
    clock_gettime(CLOCK_REALTIME, &ts);
    return (int64_t)ts.tv_sec * 10000000LL + ts.tv_nsec / 100 + FILETIME_UNIX_DIFF;
}

void *CreateWaitableTimerW(void *attr, BOOL manual, const void *name) {
    for (intptr_t i = 0; i < 16; i++)
        if (!timers[i].used) { memset(&timers[i], 0, sizeof timers[i]); timers[i].used = 1; return (void *)(i + 1); }
    return 0;
}

BOOL SetWaitableTimer(void *h, const int64_t *due, int period, void *fn, void *arg, BOOL resume) {
    TIMER *t = timer_of(h);
    if (!t || !due) return 0;
    /* A negative due time is relative, in 100 ns units. */
    t->due = *due < 0 ? now_filetime() - *due : *due;
    t->armed = 1;
    return 1;
}

BOOL CancelWaitableTimer(void *h) { TIMER *t = timer_of(h); if (!t) return 0; t->armed = 0; return 1; }

/* Waits until the timer is due (0, WAIT_OBJECT_0) or the wait time runs out (0x102, WAIT_TIMEOUT). */
unsigned WaitForSingleObject(void *h, int ms) {
    TIMER *t = timer_of(h);
    int64_t end = ms < 0 ? INT64_MAX : now_filetime() + (int64_t)ms * 10000;
    if (!t) return 0xFFFFFFFF;
    for (;;) {
        int64_t n = now_filetime();
        if (t->armed && n >= t->due) { t->armed = 0; return 0; }
        if (n >= end) return 0x102;
        usleep(10000);
    }
}

/* No DLL is ever loaded here. */
BOOL FreeLibrary(void *module) { return 0; }

BOOL CloseHandle(void *h) { TIMER *t = timer_of(h); if (!t) return 0; t->used = 0; return 1; }
