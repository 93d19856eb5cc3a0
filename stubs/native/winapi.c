/*
 * Stand-in for the Windows DLLs that MelreVel declares (shell32, shlwapi, user32, kernel32).
 * Built with gcc into shell32.dll, shlwapi.dll, libuser32.so, user32.DLL, user32.dll and
 * kernel32.dll, the names that Mono probes for; there is no Windows shell or window manager here.
 *   StrCmpLogicalW  natural compare: digit runs by value, the rest case-insensitive.
 *   SHGetFileInfoA  a blank 16x16 (small) or 32x32 icon made with libgdiplus;
 *   DestroyIcon     frees it.
 *   GetAsyncKeyState, WindowFromPoint, FindWindowA, FindWindowExA, GetParent, SendMessageA,
 *   GetWindowThreadProcessId, OpenProcess, VirtualAllocEx, VirtualFreeEx, CloseHandle:
 *   "nothing" (0). So the window under the pointer (0) is the desktop list view (0), which
 *   has no icons: a drop outside the window is a drop on the desktop.
 */
#include <stdint.h>
#include <stddef.h>

typedef uint16_t WCHAR;

static WCHAR lower(WCHAR c) { return (c >= 'A' && c <= 'Z') ? (WCHAR)(c + 32) : c; }
static int digit(WCHAR c) { return c >= '0' && c <= '9'; }
static const WCHAR empty[1] = { 0 };

int StrCmpLogicalW(const WCHAR *a, const WCHAR *b)
{
    if (!a) a = empty;
    if (!b) b = empty;
    while (*a && *b) {
        if (digit(*a) && digit(*b)) {
            const WCHAR *ea, *eb;
            while (*a == '0') a++;
            while (*b == '0') b++;
            for (ea = a; digit(*ea); ea++) ;
            for (eb = b; digit(*eb); eb++) ;
            if (ea - a != eb - b) return (ea - a) < (eb - b) ? -1 : 1;
            for (; a < ea; a++, b++)
                if (*a != *b) return *a < *b ? -1 : 1;
            continue;
        }
        if (lower(*a) != lower(*b)) return lower(*a) < lower(*b) ? -1 : 1;
        a++; b++;
    }
    return *a ? 1 : (*b ? -1 : 0);
}

/* libgdiplus: an HICON is a bitmap, which Mono's Icon.FromHandle takes. */
int GdipCreateBitmapFromScan0(int width, int height, int stride, int format, void *scan0, void **bitmap);
int GdipCreateHICONFromBitmap(void *bitmap, void **hicon);
int GdipDisposeImage(void *image);
#define PixelFormat32bppARGB 0x26200A
#define SHGFI_ICON 0x100
#define SHGFI_SMALLICON 0x1

typedef struct { void *hIcon; int iIcon; int dwAttributes; char szDisplayName[260]; char szTypeName[80]; } SHFILEINFOA;

intptr_t SHGetFileInfoA(const char *path, int attributes, SHFILEINFOA *info, int size, int flags)
{
    void *bitmap = NULL;
    int side = (flags & SHGFI_SMALLICON) ? 16 : 32;
    (void)path; (void)attributes; (void)size;
    if (!info || !(flags & SHGFI_ICON)) return 0;
    info->hIcon = NULL;
    if (GdipCreateBitmapFromScan0(side, side, 0, PixelFormat32bppARGB, NULL, &bitmap) != 0) return 0;
    GdipCreateHICONFromBitmap(bitmap, &info->hIcon);
    GdipDisposeImage(bitmap);
    return info->hIcon != NULL;
}

int DestroyIcon(void *hicon) { return hicon && GdipDisposeImage(hicon) == 0; }

int16_t GetAsyncKeyState(int32_t key) { (void)key; return 0; }
int32_t WindowFromPoint(int32_t x, int32_t y) { (void)x; (void)y; return 0; }
int32_t FindWindowA(const char *cls, const char *name) { (void)cls; (void)name; return 0; }
int32_t FindWindowExA(int32_t parent, int32_t after, const char *cls, const char *name) { (void)parent; (void)after; (void)cls; (void)name; return 0; }
int32_t GetParent(int32_t hwnd) { (void)hwnd; return 0; }
int32_t SendMessageA(intptr_t hwnd, uint32_t msg, int32_t wparam, intptr_t lparam) { (void)hwnd; (void)msg; (void)wparam; (void)lparam; return 0; }
uint32_t GetWindowThreadProcessId(intptr_t hwnd, uint32_t *pid) { (void)hwnd; if (pid) *pid = 0; return 0; }
intptr_t OpenProcess(uint32_t access, int inherit, uint32_t pid) { (void)access; (void)inherit; (void)pid; return 0; }
intptr_t VirtualAllocEx(intptr_t process, intptr_t address, uint32_t size, uint32_t type, uint32_t protect) { (void)process; (void)address; (void)size; (void)type; (void)protect; return 0; }
int VirtualFreeEx(intptr_t process, intptr_t address, uint32_t size, uint32_t type) { (void)process; (void)address; (void)size; (void)type; return 0; }
int CloseHandle(intptr_t handle) { (void)handle; return 0; }
