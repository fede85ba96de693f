/* Stand-in for the Windows CE system libraries coredll.dll and KBDStatus.dll that 015 (the
 * handheld program) calls. Mapped by the program's .config (<dllmap>) to libcoredll.so.
 *   Mutex: a named mutex is a lock file in $TMPDIR (or /tmp); a second process asking for a
 *          name held by another gets its handle with errno 183 (ERROR_ALREADY_EXISTS).
 *   Windows: FindWindow / SetForegroundWindow search and raise X11 windows by title ($DISPLAY).
 *   Keyboard: keybd_event is sent to the X server (XTest); DLKBD_SetYellowMode keeps the mode.
 *   Battery: VELRARA_BATTERY (percent, unset: unknown 255), VELRARA_EXTPOWER (0/1).
 *   Sound, clock, power state and keypad mode are written to VELRARA_LOG ("sound <file>",
 *   "clock YYYY-MM-DD hh:mm:ss", "power <state>", "yellow <0|1>").
 * Strings come as the program declares them: 8-bit (VB Declare and DllImport defaults). */
#include <dlfcn.h>
#include <errno.h>
#include <fcntl.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/file.h>
#include <unistd.h>

#define EXPORT __attribute__((visibility("default")))

static void logtext(const char *fmt, const char *text, long a)
{
    const char *path = getenv("VELRARA_LOG");
    if (!path) return;
    FILE *f = fopen(path, "a");
    if (!f) return;
    fprintf(f, fmt, text, a);
    fputc('\n', f);
    fclose(f);
}

/* Mutex */
EXPORT intptr_t CreateMutex(void *attributes, int own, const char *name)
{
    char path[1024];
    const char *dir = getenv("TMPDIR");
    snprintf(path, sizeof path, "%s/coredll-mutex-%s", dir && *dir ? dir : "/tmp", name ? name : "");
    int fd = open(path, O_RDWR | O_CREAT, 0666);
    if (fd < 0) { errno = 5; return 0; }
    int taken = flock(fd, LOCK_EX | LOCK_NB) != 0;
    errno = taken ? 183 : 0;
    return fd + 1;
}

EXPORT int ReleaseMutex(intptr_t handle)
{
    if (handle <= 0) return 0;
    flock((int)handle - 1, LOCK_UN);
    close((int)handle - 1);
    return 1;
}

/* X11 windows and keyboard, loaded when first needed */
typedef unsigned long XID;
static void *x11, *xtst, *display;
static void *(*pXOpenDisplay)(const char *);
static XID (*pXDefaultRootWindow)(void *);
static int (*pXQueryTree)(void *, XID, XID *, XID *, XID **, unsigned int *);
static int (*pXFetchName)(void *, XID, char **);
static int (*pXFree)(void *);
static int (*pXRaiseWindow)(void *, XID);
static int (*pXFlush)(void *);
static unsigned char (*pXKeysymToKeycode)(void *, XID);
static int (*pXTestFakeKeyEvent)(void *, unsigned int, int, unsigned long);

static int openX(void)
{
    if (display) return 1;
    if (!x11 && !(x11 = dlopen("libX11.so.6", RTLD_NOW))) return 0;
    pXOpenDisplay = dlsym(x11, "XOpenDisplay");
    pXDefaultRootWindow = dlsym(x11, "XDefaultRootWindow");
    pXQueryTree = dlsym(x11, "XQueryTree");
    pXFetchName = dlsym(x11, "XFetchName");
    pXFree = dlsym(x11, "XFree");
    pXRaiseWindow = dlsym(x11, "XRaiseWindow");
    pXFlush = dlsym(x11, "XFlush");
    pXKeysymToKeycode = dlsym(x11, "XKeysymToKeycode");
    display = pXOpenDisplay(NULL);
    return display != NULL;
}

static XID find(XID window, const char *title)
{
    char *name = NULL;
    if (pXFetchName(display, window, &name) && name)
    {
        int same = strcmp(name, title) == 0;
        pXFree(name);
        if (same) return window;
    }
    XID root, parent, *children = NULL, found = 0;
    unsigned int count = 0;
    if (!pXQueryTree(display, window, &root, &parent, &children, &count)) return 0;
    for (unsigned int i = 0; i < count && !found; i++) found = find(children[i], title);
    if (children) pXFree(children);
    return found;
}

EXPORT intptr_t FindWindow(const char *className, const char *title)
{
    if (!title || !openX()) return 0;
    return (intptr_t)find(pXDefaultRootWindow(display), title);
}

EXPORT int SetForegroundWindow(intptr_t window)
{
    if (!window || !openX()) return 0;
    pXRaiseWindow(display, (XID)window);
    pXFlush(display);
    return 1;
}

EXPORT void keybd_event(unsigned char vk, unsigned char scan, int flags, int extra)
{
    if (!openX()) return;
    if (!xtst && (xtst = dlopen("libXtst.so.6", RTLD_NOW))) pXTestFakeKeyEvent = dlsym(xtst, "XTestFakeKeyEvent");
    if (!pXTestFakeKeyEvent) return;
    XID keysym = vk == 9 ? 0xff09 : vk == 13 ? 0xff0d : vk == 16 ? 0xffe1 : vk == 27 ? 0xff1b : vk;
    pXTestFakeKeyEvent(display, pXKeysymToKeycode(display, keysym), !(flags & 2), 0);
    pXFlush(display);
}

EXPORT uint16_t SendMessage(intptr_t window, int msg, int wparam, int lparam) { return 0; }

static int yellow;
EXPORT void DLKBD_SetYellowMode(int on)
{
    yellow = on != 0;
    logtext("%s %ld", "yellow", yellow);
}

/* Sound, clock, power */
EXPORT int PlaySoundW(const char *file, int module, int flags)
{
    if (!file) return 0;
    logtext("sound %s", file, 0);
    return 1;
}

typedef struct { int16_t year, month, dayOfWeek, day, hour, minute, second, milliseconds; } SYSTEMTIME;
EXPORT int SetLocalTime(const SYSTEMTIME *t)
{
    char text[64];
    snprintf(text, sizeof text, "%04d-%02d-%02d %02d:%02d:%02d", t->year, t->month, t->day, t->hour, t->minute, t->second);
    logtext("clock %s", text, 0);
    return 1;
}

EXPORT int SetSystemPowerState(const char *name, int state, int options)
{
    logtext("power %s%ld", "", state);
    return 1;
}

typedef struct
{
    uint8_t ACLineStatus, BatteryFlag, BatteryPercent, Reserved1;
    int32_t BatteryLifeTime, BatteryFullTime;
    uint8_t Reserved2, BackupBatteryFlag, BackupBatteryPercent, Reserved3;
    int32_t BackupBatteryLifeTime, BackupBatteryFullTime;
} POWER_STATUS;

EXPORT int GetSystemPowerStatusEx(POWER_STATUS *status, int update)
{
    const char *level = getenv("VELRARA_BATTERY"), *external = getenv("VELRARA_EXTPOWER");
    memset(status, 0, sizeof *status);
    status->ACLineStatus = external && atoi(external) ? 1 : 0;
    status->BatteryPercent = level && *level ? (uint8_t)atoi(level) : 255;
    status->BatteryFlag = status->BatteryPercent == 255 ? 128 : status->BatteryPercent < 5 ? 4 : status->BatteryPercent < 20 ? 2 : 1;
    status->BatteryLifeTime = status->BatteryFullTime = -1;
    status->BackupBatteryLifeTime = status->BackupBatteryFullTime = -1;
    return 1;
}
