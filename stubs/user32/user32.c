/* Stand-in for the two functions of Windows' user32.dll that the plug-in declares, over X11.
 * Mono's WinForms windows are X windows, and Mono's message loop turns an X ClientMessage of
 * type _SWF_PostMessageAtom into a call of the window procedure: SendMessage is delivered like
 * PostMessage, in this process or another. */
#include <X11/Xlib.h>
#include <stdint.h>
#include <string.h>

static Display *display;

static Display *open_display(void)
{
    if (!display)
        display = XOpenDisplay(NULL);
    return display;
}

/* Mono puts a form's title on its outer X window; the form's Handle is that window's first child. */
static Window find_titled(Display *d, Window w, const char *title)
{
    Window root, parent, *children = NULL, found = 0;
    unsigned int count = 0, i;
    char *name = NULL;
    int match = XFetchName(d, w, &name) && name && strcmp(name, title) == 0;

    if (name)
        XFree(name);
    if (!XQueryTree(d, w, &root, &parent, &children, &count))
        return 0;
    if (match && count > 0)
        found = children[0];
    for (i = 0; i < count && !found; i++)
        found = find_titled(d, children[i], title);
    if (children)
        XFree(children);
    return found;
}

int32_t FindWindow(const char *className, const char *title)
{
    Display *d = open_display();

    (void)className;
    if (!d || !title)
        return 0;
    return (int32_t)find_titled(d, DefaultRootWindow(d), title);
}

int32_t SendMessage(intptr_t hWnd, int32_t msg, int32_t wParam, intptr_t lParam)
{
    Display *d = open_display();
    XEvent event;

    if (!d || !hWnd)
        return 0;
    memset(&event, 0, sizeof event);
    event.xclient.type = ClientMessage;
    event.xclient.window = (Window)hWnd;
    event.xclient.message_type = XInternAtom(d, "_SWF_PostMessageAtom", False);
    event.xclient.format = 32;
    event.xclient.data.l[0] = (long)hWnd;
    event.xclient.data.l[1] = msg;
    event.xclient.data.l[2] = wParam;
    event.xclient.data.l[3] = (long)lParam;
    XSendEvent(d, (Window)hWnd, False, NoEventMask, &event);
    XFlush(d);
    return 0;
}
