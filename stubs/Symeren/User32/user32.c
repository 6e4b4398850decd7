/*
 * Stand-in for the two user32 functions the main program calls (Windows DLLs are not to be had
 * here): FindWindowA (frmMain.vb, Lib "user32") and SetForegroundWindow (frmSyuppin.designer.vb,
 * "USER32.DLL"). Built by App.vbproj with the system C compiler into libuser32.so beside srk.exe,
 * where Mono finds it for "user32"; App.config (srk.exe.config) maps "USER32.DLL" to it. It works on the windows of the X
 * display $DISPLAY, on which Mono's WinForms shows its forms: a form is a top-level X window that
 * carries its title (_NET_WM_NAME, WM_NAME), and its Control.Handle is that window's one child, the
 * client window. An X error (a handle no longer valid) goes to the error handler of Mono's X driver,
 * which reports it; the call then returns 0.
 */
#include <X11/Xlib.h>
#include <X11/Xutil.h>
#include <pthread.h>
#include <stdint.h>
#include <string.h>

static Display *dpy;
static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;

/* The window's title is this text (_NET_WM_NAME in UTF-8 as Mono sets it, else WM_NAME). */
static int has_title(Window w, const char *title)
{
    Atom type;
    int format, same = 0;
    unsigned long n, after;
    unsigned char *name = NULL;
    char *wm_name = NULL;
    if (XGetWindowProperty(dpy, w, XInternAtom(dpy, "_NET_WM_NAME", False), 0, 4096, False,
                           XInternAtom(dpy, "UTF8_STRING", False), &type, &format, &n, &after, &name) == Success && name)
    {
        same = strcmp((char *)name, title) == 0;
        XFree(name);
    }
    else if (XFetchName(dpy, w, &wm_name) && wm_name)
    {
        same = strcmp(wm_name, title) == 0;
        XFree(wm_name);
    }
    return same;
}

/* The window's WM_CLASS class is this name. */
static int has_class(Window w, const char *cls)
{
    XClassHint hint = {0};
    int same = XGetClassHint(dpy, w, &hint) && hint.res_class && strcmp(hint.res_class, cls) == 0;
    if (hint.res_name) XFree(hint.res_name);
    if (hint.res_class) XFree(hint.res_class);
    return same;
}

/* Searches the children of w, topmost first, and below them down to depth more levels (a window
   manager puts each top-level window into a frame). */
static Window find(Window w, int depth, const char *cls, const char *title)
{
    Window root, parent, *kids = NULL, found = 0;
    unsigned int n, i;
    if (!XQueryTree(dpy, w, &root, &parent, &kids, &n)) return 0;
    for (i = n; i-- > 0 && !found;)
    {
        if ((!cls || has_class(kids[i], cls)) && (!title || has_title(kids[i], title))) found = kids[i];
        else if (depth > 0) found = find(kids[i], depth - 1, cls, title);
    }
    if (kids) XFree(kids);
    return found;
}

/* FindWindowA: the top-level window with this class (NULL: any) and title, as Mono's handle of it
   (its one child, the client window), or 0. */
void *FindWindowA(const char *lpClassName, const char *lpWindowName)
{
    Window found = 0, root, parent, *kids = NULL;
    unsigned int n = 0;
    pthread_mutex_lock(&lock);
    if (!dpy) dpy = XOpenDisplay(NULL);
    if (dpy) found = find(DefaultRootWindow(dpy), 1, lpClassName, lpWindowName);
    if (found && XQueryTree(dpy, found, &root, &parent, &kids, &n) && n == 1) found = kids[0];
    if (kids) XFree(kids);
    pthread_mutex_unlock(&lock);
    return (void *)(uintptr_t)found;
}

/* SetForegroundWindow: raises the top-level window that holds hWnd (Control.Handle) above the others
   and gives it the input focus; nonzero when done. */
int SetForegroundWindow(void *hWnd)
{
    Window w = (Window)(uintptr_t)hWnd, root, parent, *kids;
    unsigned int n;
    XWindowAttributes a;
    int done = 0;
    pthread_mutex_lock(&lock);
    if (!dpy) dpy = XOpenDisplay(NULL);
    while (dpy && XQueryTree(dpy, w, &root, &parent, &kids, &n))
    {
        if (kids) XFree(kids);
        if (parent == root)
        {
            /* Only a viewable window can take the focus. */
            done = XGetWindowAttributes(dpy, w, &a) && a.map_state == IsViewable;
            break;
        }
        w = parent;
    }
    if (done)
    {
        XRaiseWindow(dpy, w);
        XSetInputFocus(dpy, w, RevertToParent, CurrentTime);
        XSync(dpy, False);
    }
    pthread_mutex_unlock(&lock);
    return done;
}
