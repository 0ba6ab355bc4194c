/*
 * Stand-in for the calls of the Windows library user32 that the program declares, which Mono hasn't:
 * 018's TEF waiting window (frmAguarde) puts the cursor on itself and clicks there (SetCursorPos,
 * mouse_event) to keep the keyboard, and 004's clsDrawingControl stops and resumes a grid's drawing
 * (SendMessageA). Built as libuser32.so beside the assemblies, where Mono finds it for "user32" and
 * "user32.dll" before its own answer, libMonoSupportW, which holds SendMessageA: that call is handed on
 * to it, as Mono would make it. No pointer is moved here: SetCursorPos and mouse_event succeed and do nothing.
 */
#include <dlfcn.h>

int SetCursorPos(int x, int y)
{
    (void)x; (void)y;
    return 1;
}

void mouse_event(unsigned int flags, int dx, int dy, unsigned int data, long extra)
{
    (void)flags; (void)dx; (void)dy; (void)data; (void)extra;
}

typedef int (*Envio)(void *hwnd, unsigned int msg, void *wparam, void *lparam);

int SendMessageA(void *hwnd, unsigned int msg, void *wparam, void *lparam)
{
    static Envio mono;
    if (!mono) {
        void *h = dlopen("libMonoSupportW.so", RTLD_NOW);
        if (h) mono = (Envio)dlsym(h, "SendMessageA");
    }
    return mono ? mono(hwnd, msg, wparam, lparam) : 0;
}
