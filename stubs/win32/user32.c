/*
 * Stand-in for the Windows user32 call that the programs reach under Mono (Linux has no user32):
 * MessageBeep, the error beep of Ae_MsgL0.AE_Beep, rings the bell of the X display (XBell of
 * libX11, loaded at run time; without a display it does nothing).
 * Built with gcc as libuser32.so beside the programs (LansaTix.WorkFrame's project); Mono finds
 * it under the DllImport name "user32".
 */
#include <dlfcn.h>
#include <stdint.h>
#include <stdlib.h>

typedef void *(*open_display_fn)(const char *);
typedef int (*display_fn)(void *);
typedef int (*bell_fn)(void *, int);

int32_t MessageBeep(uint32_t type)
{
    static void *x11;
    (void)type;
    if (getenv("DISPLAY") == NULL)
        return 1;
    if (x11 == NULL && (x11 = dlopen("libX11.so.6", RTLD_LAZY)) == NULL)
        return 0;
    open_display_fn open_display = (open_display_fn)dlsym(x11, "XOpenDisplay");
    bell_fn bell = (bell_fn)dlsym(x11, "XBell");
    display_fn flush = (display_fn)dlsym(x11, "XFlush");
    display_fn close_display = (display_fn)dlsym(x11, "XCloseDisplay");
    void *display = open_display ? open_display(NULL) : NULL;
    if (display == NULL)
        return 0;
    bell(display, 0);
    flush(display);
    close_display(display);
    return 1;
}
