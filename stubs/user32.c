/* Stand-in for Windows, which this machine lacks: the calls that Keyboard.vb declares from user32
   and kernel32.dll, with the keys typed into the program's X windows as the keyboard behind its
   low-level hook. Loaded into Mono with LD_PRELOAD; does nothing in any other program. */
#include <string.h>
#include <X11/Xlib.h>
#include <X11/keysym.h>

typedef struct { int vkCode, scanCode, flags, time, dwExtraInfo; } KBDLLHOOKSTRUCT;
typedef int (*HOOKPROC)(int code, int wParam, KBDLLHOOKSTRUCT *lParam);

static HOOKPROC hook;
static int ctrl_down;

int SetWindowsHookExA(int idHook, HOOKPROC lpfn, int hmod, int dwThreadId) { hook = lpfn; return 1; }
int UnhookWindowsHookEx(int hHook) { hook = 0; return 1; }
int CallNextHookEx(int hHook, int nCode, int wParam, KBDLLHOOKSTRUCT *lParam) { return 0; }
int GetAsyncKeyState(int vKey) { return vKey == 0x11 && ctrl_down ? 0x8000 : 0; }
void *GetModuleHandleA(const char *name) { return (void *)0x400000; }

static int virtual_key(KeySym ks)
{
    if (ks >= XK_F1 && ks <= XK_F24) return 0x70 + (ks - XK_F1);
    switch (ks) {
    case XK_Tab: return 0x09;
    case XK_Escape: return 0x1B;
    case XK_Super_L: return 0x5B;
    case XK_Super_R: return 0x5C;
    case XK_Delete: return 0x2E;
    case XK_Control_L: case XK_Control_R: return 0x11;
    }
    if (ks >= XK_a && ks <= XK_z) return ks - XK_a + 'A';
    return ks < 0x80 ? ks : 0;
}

/* Tracks Ctrl from the key events read so far and hands a key event to the hook; true when the
   hook swallows it. X gives the modifier state from before the event. */
static int swallowed(XEvent *ev)
{
    if (ev->type != KeyPress && ev->type != KeyRelease) return 0;
    KeySym ks = XLookupKeysym(&ev->xkey, 0);
    if (ks == XK_Control_L || ks == XK_Control_R) ctrl_down = ev->type == KeyPress;
    else ctrl_down = (ev->xkey.state & ControlMask) != 0;
    if (!hook) return 0;
    KBDLLHOOKSTRUCT k = { virtual_key(ks), ev->xkey.keycode,
        (ev->xkey.state & Mod1Mask ? 0x20 : 0) | (ev->type == KeyRelease ? 0x80 : 0), ev->xkey.time, 0 };
    return hook(0, ev->type == KeyPress ? 0x100 : 0x101, &k) != 0;
}

/* Windows Forms' XNextEvent, called on the thread that pumps Form1's messages, outside Xlib's
   lock. A swallowed key gives way to the next pending event, or to one that Windows Forms
   ignores. */
int HookedXNextEvent(Display *display, XEvent *ev)
{
    XNextEvent(display, ev);
    while (swallowed(ev)) {
        if (!XPending(display)) { ev->type = KeymapNotify; break; }
        XNextEvent(display, ev);
    }
    return 0;
}

extern void mono_install_assembly_load_hook(void (*func)(void *, void *), void *data) __attribute__((weak));
extern void *mono_assembly_get_image(void *assembly) __attribute__((weak));
extern const char *mono_image_get_name(void *image) __attribute__((weak));
extern void mono_dllmap_insert(void *image, const char *dll, const char *func, const char *tdll,
    const char *tfunc) __attribute__((weak));

static void assembly_loaded(void *assembly, void *data)
{
    void *image = mono_assembly_get_image(assembly);
    if (!strcmp(mono_image_get_name(image), "System.Windows.Forms"))
        mono_dllmap_insert(image, "libX11", "XNextEvent", "__Internal", "HookedXNextEvent");
}

__attribute__((constructor)) static void load(void)
{
    if (!mono_install_assembly_load_hook) return;
    mono_dllmap_insert(NULL, "user32", NULL, "__Internal", NULL);
    mono_dllmap_insert(NULL, "kernel32.dll", "GetModuleHandleA", "__Internal", NULL);
    mono_install_assembly_load_hook(assembly_loaded, NULL);
}
