/* Stand-in for Windows' user32.dll clipboard viewer chain (SetClipboardViewer,
 * ChangeClipboardChain, SendMessage), built as libuser32.so for Mono's `Lib "user32.dll"`.
 * The chain lives in this process. A watcher thread hears changes of the X11 CLIPBOARD
 * selection through XFixes and sends WM_DRAWCLIPBOARD to the head of the chain. A message
 * reaches a window as the X ClientMessage that Mono's Windows Forms turns into a WndProc call. */
#include <X11/Xlib.h>
#include <X11/extensions/Xfixes.h>
#include <pthread.h>
#include <stdint.h>
#include <string.h>

#define WM_DRAWCLIPBOARD 0x308
#define WM_CHANGECBCHAIN 0x30D
#define MAX_VIEWERS 64

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static Display *send_dpy;
static intptr_t chain[MAX_VIEWERS]; /* chain[0] is the head */
static int chain_len;
static int watching;

int SendMessage(intptr_t hwnd, int msg, intptr_t wparam, intptr_t lparam)
{
    XEvent ev;
    pthread_mutex_lock(&lock);
    if (!send_dpy) send_dpy = XOpenDisplay(NULL);
    if (send_dpy && hwnd) {
        memset(&ev, 0, sizeof ev);
        ev.xclient.type = ClientMessage;
        ev.xclient.window = (Window)hwnd;
        ev.xclient.message_type = XInternAtom(send_dpy, "_SWF_PostMessageAtom", False);
        ev.xclient.format = 32;
        ev.xclient.data.l[0] = hwnd;
        ev.xclient.data.l[1] = msg;
        ev.xclient.data.l[2] = wparam;
        ev.xclient.data.l[3] = lparam;
        XSendEvent(send_dpy, (Window)hwnd, False, NoEventMask, &ev);
        XFlush(send_dpy);
    }
    pthread_mutex_unlock(&lock);
    return 0;
}

static intptr_t head(void)
{
    intptr_t h;
    pthread_mutex_lock(&lock);
    h = chain_len ? chain[0] : 0;
    pthread_mutex_unlock(&lock);
    return h;
}

static void *watch(void *arg)
{
    Display *dpy = XOpenDisplay(NULL);
    int event_base, error_base;
    XEvent ev;
    (void)arg;
    if (!dpy || !XFixesQueryExtension(dpy, &event_base, &error_base)) return NULL;
    XFixesSelectSelectionInput(dpy, DefaultRootWindow(dpy), XInternAtom(dpy, "CLIPBOARD", False),
                               XFixesSetSelectionOwnerNotifyMask);
    for (;;) {
        XNextEvent(dpy, &ev);
        if (ev.type == event_base + XFixesSelectionNotify && head())
            SendMessage(head(), WM_DRAWCLIPBOARD, 0, 0);
    }
    return NULL;
}

intptr_t SetClipboardViewer(intptr_t hwnd)
{
    intptr_t prev;
    pthread_t thread;
    pthread_mutex_lock(&lock);
    prev = chain_len ? chain[0] : 0;
    if (chain_len < MAX_VIEWERS) {
        memmove(chain + 1, chain, chain_len * sizeof chain[0]);
        chain[0] = hwnd;
        chain_len++;
    }
    if (!watching && pthread_create(&thread, NULL, watch, NULL) == 0) watching = 1;
    pthread_mutex_unlock(&lock);
    SendMessage(hwnd, WM_DRAWCLIPBOARD, 0, 0);
    return prev;
}

int ChangeClipboardChain(intptr_t hwnd, intptr_t next)
{
    int i, found = 0;
    pthread_mutex_lock(&lock);
    for (i = 0; i < chain_len; i++) {
        if (chain[i] == hwnd) {
            memmove(chain + i, chain + i + 1, (chain_len - i - 1) * sizeof chain[0]);
            chain_len--;
            found = 1;
            break;
        }
    }
    pthread_mutex_unlock(&lock);
    /* The windows before the one that left learn of it, so the one that forwarded to it can
     * mend its link. */
    if (found && i > 0) SendMessage(head(), WM_CHANGECBCHAIN, hwnd, next);
    return found;
}
