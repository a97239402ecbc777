/* Stand-in for the user32.dll and kernel32.dll calls of MessageBoxEx under Mono (mapped by the
 * dllmap in SolmeFen.exe.config). There are no Windows hooks or window handles here: no hook is
 * set, so the message box shows where Mono's Windows Forms places it, and the window calls do
 * nothing. GetCurrentThreadId gives the calling thread's id. */
#define _GNU_SOURCE
#include <stdint.h>
#include <string.h>
#include <unistd.h>
#include <sys/syscall.h>

typedef struct { int32_t left, top, right, bottom; } rect_t;

void *SetWindowsHookEx(int id, void *proc, void *instance, int thread) { return 0; }
void UnhookWindowsHookEx(void *hook) { }
void *CallNextHookEx(void *hook, int code, void *wparam, void *lparam) { return 0; }
void MoveWindow(void *hwnd, int x, int y, int width, int height, int repaint) { }
void GetWindowRect(void *hwnd, rect_t *rect) { if (rect) memset(rect, 0, sizeof *rect); }
void SetForegroundWindow(void *hwnd) { }
int GetCurrentThreadId(void) { return (int)syscall(SYS_gettid); }
