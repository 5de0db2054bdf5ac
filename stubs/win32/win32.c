/*
 * Stands in for Windows' user32.dll, kernel32.dll, gdi32.dll, comctl32.dll, oleacc.dll and uxtheme.dll,
 * which the framework's Win32 class calls by P/Invoke (ObroVik.IE.dll.config maps those DLL names here).
 * On this machine there are no Windows windows, hooks, menus, device contexts or image lists, so each
 * entry point gives the answer Windows gives when there is none: no window or handle (0/NULL), no hook,
 * message not delivered (0), FALSE. The thread id is the real one; the rectangle helpers compute.
 */
#define _GNU_SOURCE
#include <stdint.h>
#include <stdlib.h>
#include <unistd.h>
#include <sys/syscall.h>

typedef void *HANDLE;
typedef int BOOL;
typedef unsigned int UINT;
typedef uint32_t DWORD;
typedef uint32_t COLORREF;
typedef uintptr_t WPARAM;
typedef intptr_t LPARAM;
typedef intptr_t LRESULT;
typedef int32_t HRESULT;
typedef uint16_t WCHAR;
typedef struct { int32_t left, top, right, bottom; } RECT;
typedef struct { int32_t x, y; } POINT;
typedef struct { int32_t cx, cy; } SIZE;

#define E_INVALIDARG ((HRESULT)0x80070057)
#define CLR_INVALID 0xFFFFFFFFu

/* kernel32 */
DWORD GetCurrentThreadId(void) { return (DWORD)syscall(SYS_gettid); }
HANDLE LoadLibraryW(const WCHAR *name) { return NULL; }
void *GetProcAddress(HANDLE module, const char *name) { return NULL; }
BOOL FreeLibrary(HANDLE module) { return 0; }

/* oleacc */
HRESULT AccessibleObjectFromWindow(HANDLE hwnd, DWORD id, const void *riid, void **ppv)
{ if (ppv) *ppv = NULL; return E_INVALIDARG; }
HRESULT AccessibleChildren(void *container, int32_t start, int32_t count, void *children, int32_t *obtained)
{ if (obtained) *obtained = 0; return E_INVALIDARG; }

/* comctl32 */
int ImageList_Add(HANDLE himl, HANDLE image, HANDLE mask) { return -1; }
BOOL ImageList_GetIconSize(HANDLE himl, int *cx, int *cy) { return 0; }
int ImageList_GetImageCount(HANDLE himl) { return 0; }

/* gdi32 */
BOOL BitBlt(HANDLE hdc, int x, int y, int cx, int cy, HANDLE src, int x1, int y1, DWORD rop)
{ return 0; }
HANDLE CreateCompatibleBitmap(HANDLE hdc, int cx, int cy) { return NULL; }
HANDLE CreateCompatibleDC(HANDLE hdc) { return NULL; }
HANDLE CreateFontIndirectW(const void *logfont) { return NULL; }
BOOL DeleteDC(HANDLE hdc) { return 0; }
BOOL DeleteObject(HANDLE obj) { return 0; }
int GetObjectW(HANDLE obj, int size, void *buf) { return 0; }
BOOL GetTextExtentPoint32W(HANDLE hdc, const WCHAR *s, int c, SIZE *size) { return 0; }
BOOL RestoreDC(HANDLE hdc, int saved) { return 0; }
int SaveDC(HANDLE hdc) { return 0; }
HANDLE SelectObject(HANDLE hdc, HANDLE obj) { return NULL; }
COLORREF SetBkColor(HANDLE hdc, COLORREF c) { return CLR_INVALID; }
int SetBkMode(HANDLE hdc, int mode) { return 0; }
COLORREF SetTextColor(HANDLE hdc, COLORREF c) { return CLR_INVALID; }

/* user32: rectangles */
BOOL SetRect(RECT *rc, int l, int t, int r, int b)
{ if (!rc) return 0; rc->left = l; rc->top = t; rc->right = r; rc->bottom = b; return 1; }
BOOL OffsetRect(RECT *rc, int dx, int dy)
{ if (!rc) return 0; rc->left += dx; rc->right += dx; rc->top += dy; rc->bottom += dy; return 1; }
BOOL IsRectEmpty(const RECT *rc) { return !rc || rc->right <= rc->left || rc->bottom <= rc->top; }

/* user32: windows, messages and hooks */
static void empty_text(WCHAR *buf, int max) { if (buf && max > 0) buf[0] = 0; }
int GetClassNameW(HANDLE hwnd, WCHAR *buf, int max) { empty_text(buf, max); return 0; }
int GetWindowTextW(HANDLE hwnd, WCHAR *buf, int max) { empty_text(buf, max); return 0; }
DWORD GetWindowThreadProcessId(HANDLE hwnd, DWORD *pid) { return 0; }
HANDLE GetParent(HANDLE hwnd) { return NULL; }
HANDLE SetParent(HANDLE child, HANDLE parent) { return NULL; }
HANDLE GetFocus(void) { return NULL; }
HANDLE SetFocus(HANDLE hwnd) { return NULL; }
HANDLE GetDlgItem(HANDLE dlg, int id) { return NULL; }
BOOL IsWindowVisible(HANDLE hwnd) { return 0; }
BOOL ShowWindow(HANDLE hwnd, int cmd) { return 0; }
BOOL GetWindowRect(HANDLE hwnd, RECT *rc) { return 0; }
int MapWindowPoints(HANDLE from, HANDLE to, void *pts, UINT n) { return 0; }
BOOL ScreenToClient(HANDLE hwnd, POINT *pt) { return 0; }
int32_t GetWindowLongW(HANDLE hwnd, int index) { return 0; }
intptr_t SetWindowLongW(HANDLE hwnd, int index, intptr_t value) { return 0; }
BOOL EnumChildWindows(HANDLE parent, void *proc, LPARAM lParam) { return 0; }
LRESULT SendMessageW(HANDLE hwnd, UINT msg, WPARAM w, LPARAM l) { return 0; }
BOOL PostMessageW(HANDLE hwnd, UINT msg, WPARAM w, LPARAM l) { return 0; }
BOOL PeekMessageW(void *msg, HANDLE hwnd, UINT min, UINT max, UINT remove)
{ return 0; }
BOOL TranslateMessage(const void *msg) { return 0; }
LRESULT DispatchMessageW(const void *msg) { return 0; }
LRESULT CallWindowProcW(void *proc, HANDLE hwnd, UINT msg, WPARAM w, LPARAM l)
{ return 0; }
HANDLE SetWindowsHookExW(int id, void *proc, HANDLE mod, DWORD thread) { return NULL; }
BOOL UnhookWindowsHookEx(HANDLE hook) { return 0; }
LRESULT CallNextHookEx(HANDLE hook, int code, WPARAM w, LPARAM l) { return 0; }

/* user32: menus */
HANDLE CreatePopupMenu(void) { return NULL; }
BOOL DestroyMenu(HANDLE menu) { return 0; }
int GetMenuItemCount(HANDLE menu) { return -1; }
UINT GetMenuItemID(HANDLE menu, int pos) { return (UINT)-1; }
BOOL GetMenuItemInfoW(HANDLE menu, UINT item, BOOL byPos, void *mii) { return 0; }
BOOL InsertMenuItemW(HANDLE menu, UINT item, BOOL byPos, const void *mii) { return 0; }
BOOL RemoveMenu(HANDLE menu, UINT pos, UINT flags) { return 0; }
BOOL HiliteMenuItem(HANDLE hwnd, HANDLE menu, UINT item, UINT hilite) { return 0; }
int MenuItemFromPoint(HANDLE hwnd, HANDLE menu, POINT pt) { return -1; }
BOOL TrackPopupMenuEx(HANDLE menu, UINT flags, int x, int y, HANDLE hwnd, void *tpm)
{ return 0; }

/* user32: drawing and system settings */
HANDLE GetDC(HANDLE hwnd) { return NULL; }
int ReleaseDC(HANDLE hwnd, HANDLE hdc) { return 0; }
int FillRect(HANDLE hdc, const RECT *rc, HANDLE brush) { return 0; }
BOOL DrawFrameControl(HANDLE hdc, RECT *rc, UINT type, UINT state) { return 0; }
int DrawTextW(HANDLE hdc, const WCHAR *s, int c, RECT *rc, UINT fmt) { return 0; }
DWORD GetSysColor(int index) { return 0; }
HANDLE GetSysColorBrush(int index) { return NULL; }
int GetSystemMetrics(int index) { return 0; }
BOOL SystemParametersInfoW(UINT action, UINT param, void *pv, UINT winIni) { return 0; }
