/*
 * Stand-in for the Windows host: the few calls that NativeMethods makes into user32.dll,
 * ntdll.dll and Shcore.dll, which do not exist under Mono. Built into libuser32.so, libntdll.so
 * and libShcore.so (see WinHost.targets). It keeps what the code reads back (a window-long value
 * per window and index, window properties per window and name), reports Windows 10.0 and one
 * monitor of 96 DPI, and answers the other calls as Windows does for a call that changes nothing.
 */
#include <stdint.h>
#include <stdlib.h>
#include <string.h>

typedef struct Entry {
    void *hwnd;
    int index;
    char *name;
    intptr_t value;
    struct Entry *next;
} Entry;

static Entry *longs = NULL;
static Entry *props = NULL;

static Entry *find(Entry *list, void *hwnd, int index, const char *name)
{
    for (; list; list = list->next)
        if (list->hwnd == hwnd && list->index == index &&
            (name == NULL || strcmp(list->name, name) == 0))
            return list;
    return NULL;
}

static Entry *store(Entry **list, void *hwnd, int index, const char *name, intptr_t value)
{
    Entry *e = find(*list, hwnd, index, name);
    if (!e) {
        e = calloc(1, sizeof(Entry));
        e->hwnd = hwnd;
        e->index = index;
        e->name = name ? strdup(name) : NULL;
        e->next = *list;
        *list = e;
    }
    e->value = value;
    return e;
}

/* user32 */
intptr_t GetWindowLongW(void *hwnd, int index)
{
    Entry *e = find(longs, hwnd, index, NULL);
    return e ? (intptr_t)(int32_t)e->value : 0;
}

intptr_t SetWindowLongW(void *hwnd, int index, int32_t value)
{
    intptr_t previous = GetWindowLongW(hwnd, index);
    store(&longs, hwnd, index, NULL, value);
    return previous;
}

int SetProp(void *hwnd, const char *name, intptr_t data)
{
    store(&props, hwnd, 0, name, data);
    return 1;
}

intptr_t SendMessage(void *hwnd, int msg, intptr_t wparam, intptr_t lparam) { return 0; }
int RedrawWindow(void *hwnd, void *rect, void *region, int flags) { return 1; }
void *GetForegroundWindow(void) { return NULL; }
int IsChild(void *parent, void *hwnd) { return 0; }
void *SetFocus(void *hwnd) { return NULL; }
void *MonitorFromWindow(void *hwnd, unsigned int flags) { return (void *)1; }

/* Shcore */
int GetDpiForMonitor(void *monitor, int type, unsigned int *dpiX, unsigned int *dpiY)
{
    *dpiX = 96;
    *dpiY = 96;
    return 0;
}

/* ntdll: OSVERSIONINFOEX starts with size, major, minor, build and platform id. Like Windows, it
 * takes only the sizes of the wide OSVERSIONINFOW (276) and OSVERSIONINFOEXW (284). */
int RtlGetVersion(int32_t *info)
{
    if (info[0] != 276 && info[0] != 284)
        return (int)0xC000000D;
    info[1] = 10;
    info[2] = 0;
    info[3] = 19041;
    info[4] = 2;
    return 0;
}
