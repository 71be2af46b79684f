/* Stand-in for the Windows user32.dll (built as libuser32.so, found by Mono beside the program).
 * There is no window system behind it: a window is a record in a table file that all processes share, so a
 * window one process makes is found and closed by another. The file is $USER32_STUB_WINDOWS, or else
 * $TMPDIR/user32-stub-windows-<uid> (TMPDIR or /tmp); flock guards it. A window has a class, a title, a parent
 * (as given to CreateWindowEx, or SetParent) and a style (WS_VISIBLE, WS_CHILD); it lives until DestroyWindow,
 * until WM_CLOSE reaches it (as an application that obeys closes), or until the process that made it ends.
 * Closing a window closes the windows whose parent it is. Handles are 32-bit ints.
 * Strings: the ...A entry points take and give UTF-8 (Mono's "ANSI"); CreateWindowExW takes UTF-16.
 * Order (there is no Z-order): windows are searched and listed in the order they were made.
 * Top-level windows are those without WS_CHILD (EnumWindows, FindWindowA, FindWindowExA with parent 0);
 * the children of a window w are all windows whose parent is w (FindWindowExA, GetWindow GW_CHILD).
 * PostMessageA / SendMessageTimeoutA: WM_CLOSE (16) closes the window; any other message is counted on it.
 * GetLastActivePopup: the newest visible window without WS_CHILD whose parent is the window, else the window.
 * GetActiveWindow: the newest top-level window. GetDC: always 0x0D0C0001, which libGDI32 answers as the screen;
 * ReleaseDC: 1 for that handle, else 0.
 * Extra export, not in Windows:
 *   int GetPostedMessageCount(int hwnd, int msg) - how many times msg was posted or sent to the window;
 *   0 when never, or when the window is gone. */
#include <errno.h>
#include <fcntl.h>
#include <iconv.h>
#include <signal.h>
#include <stddef.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/file.h>
#include <unistd.h>

#define MAXWIN 128
#define WS_CHILD 0x40000000
#define WS_VISIBLE 0x10000000
#define WM_CLOSE 16
#define SCREEN_DC 0x0D0C0001

typedef struct { int hwnd, parent, style, pid; char cls[128], title[256]; struct { int msg, count; } msgs[8]; } Win;
typedef struct { int next, n; Win w[MAXWIN]; } Table;
static Table T;
static int fd = -1;

static void drop(int hwnd)
{
    int i;
    for (i = 0; i < T.n; i++)
        if (T.w[i].hwnd == hwnd) {
            memmove(&T.w[i], &T.w[i + 1], (T.n - i - 1) * sizeof(Win));
            T.n--;
            break;
        }
    for (i = 0; i < T.n; i++)
        if (T.w[i].parent == hwnd) { drop(T.w[i].hwnd); i = -1; }
}

/* Reads the table under the lock; windows of ended processes are left out. */
static void open_table(void)
{
    char def[512];
    const char *p = getenv("USER32_STUB_WINDOWS"), *t = getenv("TMPDIR");
    int i;
    if (!p || !*p) {
        snprintf(def, sizeof def, "%s/user32-stub-windows-%d", t && *t ? t : "/tmp", (int)getuid());
        p = def;
    }
    memset(&T, 0, sizeof T);
    fd = open(p, O_RDWR | O_CREAT, 0600);
    if (fd >= 0 && (flock(fd, LOCK_EX) || read(fd, &T, sizeof T) < 0 || T.n < 0 || T.n > MAXWIN))
        memset(&T, 0, sizeof T);
    if (!T.next) T.next = 0x10000;
    for (i = 0; i < T.n; i++)
        if (kill(T.w[i].pid, 0) && errno == ESRCH) { drop(T.w[i].hwnd); i = -1; }
}

static void close_table(int save)
{
    size_t size = offsetof(Table, w) + T.n * sizeof(Win);
    if (fd < 0) return;
    if (save && pwrite(fd, &T, size, 0) == (ssize_t)size) (void)!ftruncate(fd, size);
    close(fd);
    fd = -1;
}

static Win *find(int hwnd)
{
    int i;
    for (i = 0; hwnd && i < T.n; i++) if (T.w[i].hwnd == hwnd) return &T.w[i];
    return NULL;
}

/* Is w in the list of children of parent (parent 0: the top-level windows)? */
static int child_of(const Win *w, int parent)
{
    return parent ? w->parent == parent : !(w->style & WS_CHILD);
}

static int matches(const Win *w, const char *cls, const char *title)
{
    return (!cls || !strcasecmp(w->cls, cls)) && (!title || !strcasecmp(w->title, title));
}

/* Copies s into buf of n bytes, cut at a whole UTF-8 character; gives the bytes copied. */
static int copy_out(char *buf, int n, const char *s)
{
    int l = strlen(s);
    if (!buf || n <= 0) return 0;
    if (l > n - 1)
        for (l = n - 1; l > 0 && (s[l] & 0xC0) == 0x80; l--) ;
    memcpy(buf, s, l);
    buf[l] = 0;
    return l;
}

int CreateWindowExA(int exStyle, const char *cls, const char *title, int style, int x, int y, int w, int h,
                    int parent, int menu, int instance, int param)
{
    Win *n;
    int hwnd = 0;
    (void)exStyle, (void)x, (void)y, (void)w, (void)h, (void)menu, (void)instance, (void)param;
    open_table();
    if (fd >= 0 && T.n < MAXWIN) {
        n = &T.w[T.n++];
        memset(n, 0, sizeof *n);
        n->hwnd = hwnd = T.next;
        T.next += 2;
        n->parent = parent, n->style = style, n->pid = getpid();
        if ((uintptr_t)cls >= 0x10000) copy_out(n->cls, sizeof n->cls, cls);   /* not a class atom */
        if (title) copy_out(n->title, sizeof n->title, title);
    }
    close_table(1);
    return hwnd;
}

static char *w2u(const uint16_t *s, char *out, size_t cap)
{
    size_t n = 0, ol = cap - 1;
    char *ip = (char *)s, *op = out;
    iconv_t cd;
    if (!s) return NULL;
    while (s[n]) n++;
    n *= 2;
    cd = iconv_open("UTF-8", "UTF-16LE");
    iconv(cd, &ip, &n, &op, &ol);
    iconv_close(cd);
    *op = 0;
    return out;
}

int CreateWindowExW(int exStyle, const uint16_t *cls, const uint16_t *title, int style, int x, int y, int w, int h,
                    int parent, int menu, int instance, int param)
{
    char c[128] = "", t[256];
    if ((uintptr_t)cls >= 0x10000) w2u(cls, c, sizeof c);
    return CreateWindowExA(exStyle, c, w2u(title, t, sizeof t), style, x, y, w, h, parent, menu, instance, param);
}

int DestroyWindow(int hwnd)
{
    int ok;
    open_table();
    ok = find(hwnd) != NULL;
    if (ok) drop(hwnd);
    close_table(ok);
    return ok;
}

static int deliver(int hwnd, int msg)
{
    Win *w;
    int i, ok;
    open_table();
    w = find(hwnd);
    ok = w != NULL;
    if (w && msg == WM_CLOSE)
        drop(hwnd);
    else if (w)
        for (i = 0; i < 8; i++)
            if (w->msgs[i].msg == msg || !w->msgs[i].count) {
                w->msgs[i].msg = msg;
                w->msgs[i].count++;
                break;
            }
    close_table(ok);
    return ok;
}

int PostMessageA(int hwnd, int msg, int wParam, int lParam)
{
    (void)wParam, (void)lParam;
    return deliver(hwnd, msg);
}

/* lpdwResult is declared ByVal As Integer by the caller, so it is no pointer and is left alone. */
int SendMessageTimeoutA(int hwnd, int msg, int wParam, int lParam, int flags, int timeout, int lpdwResult)
{
    (void)wParam, (void)lParam, (void)flags, (void)timeout, (void)lpdwResult;
    return deliver(hwnd, msg);
}

int GetPostedMessageCount(int hwnd, int msg)
{
    Win *w;
    int i, count = 0;
    open_table();
    w = find(hwnd);
    for (i = 0; w && i < 8; i++) if (w->msgs[i].count && w->msgs[i].msg == msg) count = w->msgs[i].count;
    close_table(0);
    return count;
}

int FindWindowExA(int parent, int after, const char *cls, const char *title)
{
    int i, hwnd = 0, started = !after;
    open_table();
    for (i = 0; i < T.n && !hwnd; i++) {
        if (started && child_of(&T.w[i], parent) && matches(&T.w[i], cls, title)) hwnd = T.w[i].hwnd;
        if (T.w[i].hwnd == after) started = 1;
    }
    close_table(0);
    return hwnd;
}

int FindWindowA(const char *cls, const char *title)
{
    return FindWindowExA(0, 0, cls, title);
}

int EnumWindows(int (*proc)(intptr_t hwnd, int lParam), int lParam)
{
    int list[MAXWIN], n = 0, i;
    open_table();
    for (i = 0; i < T.n; i++) if (child_of(&T.w[i], 0)) list[n++] = T.w[i].hwnd;
    close_table(0);   /* the callback calls back in here */
    for (i = 0; i < n; i++) if (!proc(list[i], lParam)) break;
    return 1;
}

static int get_text(int hwnd, char *buf, int n, int cls)
{
    Win *w;
    int l = 0;
    open_table();
    w = find(hwnd);
    if (w) l = copy_out(buf, n, cls ? w->cls : w->title);
    else if (buf && n > 0) buf[0] = 0;
    close_table(0);
    return l;
}

int GetWindowTextA(int hwnd, char *buf, int n) { return get_text(hwnd, buf, n, 0); }

int GetClassNameA(int hwnd, char *buf, int n) { return get_text(hwnd, buf, n, 1); }

int GetParent(int hwnd)
{
    Win *w;
    int parent;
    open_table();
    w = find(hwnd);
    parent = w ? w->parent : 0;
    close_table(0);
    return parent;
}

int SetParent(int hwnd, int parent)
{
    Win *w;
    int old = 0;
    open_table();
    w = find(hwnd);
    if (w) old = w->parent, w->parent = parent;
    close_table(w != NULL);
    return old;
}

int IsWindow(int hwnd)
{
    int ok;
    open_table();
    ok = find(hwnd) != NULL;
    close_table(0);
    return ok;
}

int IsWindowVisible(int hwnd)
{
    Win *w;
    int ok;
    open_table();
    w = find(hwnd);
    ok = w && (w->style & WS_VISIBLE);
    close_table(0);
    return ok;
}

int GetActiveWindow(void)
{
    int i, hwnd = 0;
    open_table();
    for (i = 0; i < T.n; i++) if (child_of(&T.w[i], 0)) hwnd = T.w[i].hwnd;
    close_table(0);
    return hwnd;
}

int GetLastActivePopup(int hwnd)
{
    int i, popup = 0;
    open_table();
    if (find(hwnd)) popup = hwnd;
    for (i = 0; popup && i < T.n; i++)
        if (T.w[i].parent == hwnd && (T.w[i].style & (WS_CHILD | WS_VISIBLE)) == WS_VISIBLE) popup = T.w[i].hwnd;
    close_table(0);
    return popup;
}

/* cmd: GW_HWNDFIRST 0, GW_HWNDLAST 1, GW_HWNDNEXT 2, GW_HWNDPREV 3 (among its siblings), GW_OWNER 4, GW_CHILD 5 */
int GetWindow(int hwnd, int cmd)
{
    Win *w;
    int i, list[MAXWIN], n = 0, me = -1, found = 0;
    open_table();
    w = find(hwnd);
    if (w && cmd == 4)
        found = (w->style & WS_CHILD) ? 0 : w->parent;
    else if (w) {
        int level = cmd == 5 ? hwnd : (w->style & WS_CHILD) ? w->parent : 0;
        for (i = 0; i < T.n; i++)
            if (child_of(&T.w[i], level)) {
                if (&T.w[i] == w) me = n;
                list[n++] = T.w[i].hwnd;
            }
        if (n && (cmd == 0 || cmd == 5)) found = list[0];
        if (n && cmd == 1) found = list[n - 1];
        if (cmd == 2 && me >= 0 && me + 1 < n) found = list[me + 1];
        if (cmd == 3 && me > 0) found = list[me - 1];
    }
    close_table(0);
    return found;
}

int GetDC(int hwnd)
{
    (void)hwnd;
    return SCREEN_DC;
}

int ReleaseDC(int hwnd, int hdc)
{
    (void)hwnd;
    return hdc == SCREEN_DC;
}
