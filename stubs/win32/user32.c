/* Stand-in for the Windows user32.dll functions that CommonLib declares: plain answers that let
   the code go on as on a machine where no other window exists (no window is found, nothing is
   moved), built for Mono and mapped by CommonLib.dll.config. */
#include <stdint.h>
#include <string.h>
#include <stdlib.h>

int32_t LockWindowUpdate(int32_t hwndLock) { return 1; }

int64_t GetWindowThreadProcessId(int64_t hWnd, int64_t lpdwProcessId) { return 0; }
void *FindWindow(const char *lpClassName, const char *lpWindowName) { return NULL; }
void *FindWindowEx(void *hwndParent, void *hwndChildAfter, const char *lpszClass, const char *lpszWindow) { return NULL; }
int64_t SetParent(void *hWndChild, void *hWndNewParent) { return 0; }
int64_t GetWindowLongA(void *hwnd, int32_t nIndex) { return 0; }
int32_t SetWindowLongA(void *hwnd, int32_t nIndex, int32_t dwNewLong) { return 0; }
int64_t SetWindowPos(void *hwnd, int64_t after, int64_t x, int64_t y, int64_t cx, int64_t cy, int64_t flags) { return 0; }
int32_t DestroyIcon(void *hIcon) { return 1; }
int32_t MoveWindow(void *hwnd, int32_t x, int32_t y, int32_t cx, int32_t cy, int32_t repaint) { return 0; }
int32_t PostMessageA(void *hwnd, uint32_t msg, int64_t wParam, int64_t lParam) { return 0; }

/* The caret sits at the top left of its window. */
typedef struct { int32_t x, y; } POINTAPI;
int64_t GetCaretPos(POINTAPI *lpPoint) { lpPoint->x = 0; lpPoint->y = 0; return 1; }

void keybd_event(uint8_t bVk, uint8_t bScan, uint32_t dwFlags, uint32_t dwExtraInfo) { }
uint8_t MapVirtualKey(uint8_t wCode, int32_t wMap) { return 0; }

/* Each message name gets its own id, the same for the same name, from 0xC000 up as on Windows. */
#define MAX_MESSAGES 256
static char *names[MAX_MESSAGES];
static int count;
void *RegisterWindowMessage(const char *lpString) {
    if (lpString == NULL || *lpString == 0) return NULL;
    for (int i = 0; i < count; i++)
        if (strcasecmp(names[i], lpString) == 0) return (void *)(intptr_t)(0xC000 + i);
    if (count == MAX_MESSAGES) return NULL;
    names[count] = strdup(lpString);
    return (void *)(intptr_t)(0xC000 + count++);
}
