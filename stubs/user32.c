/* Stand-in for the parts of Windows' user32.dll and shell32.dll that moderStart calls.
   It is no desktop: its windows, the keys held down and the taskbar's appbar state are lines of the
   plain text file named by USER32_DESKTOP, read at each call and rewritten by each call that changes
   a window (see README.md). Mono reaches it through the dllmap in src/App.config. */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define MAX_LINES 256

typedef struct {
    long handle, parent;
    int left, top, width, height;
    long style;
    char cls[128];
    char *caption;
    int line;
} Window;

typedef struct { int left, top, right, bottom; } RECT;

/* Mirrors APPBARDATA as Taskbar.vb declares it. */
typedef struct {
    unsigned cbSize;
    intptr_t hWnd;
    unsigned uCallbackMessage;
    unsigned uEdge;
    RECT rc;
    int lParam;
} APPBARDATA;

static char lines[MAX_LINES][512];
static int line_count;
static Window windows[MAX_LINES];
static int window_count;
static char keys_down[512];
static int has_appbar, appbar_edge, appbar_state;

static void load(void)
{
    const char *path = getenv("USER32_DESKTOP");
    FILE *file = path ? fopen(path, "r") : NULL;
    line_count = window_count = has_appbar = 0;
    keys_down[0] = 0;
    if (!file)
        return;
    while (line_count < MAX_LINES && fgets(lines[line_count], sizeof lines[0], file)) {
        char *line = lines[line_count];
        Window *w = &windows[window_count];
        int caption_at = 0;
        line[strcspn(line, "\r\n")] = 0;
        if (sscanf(line, "window %li %li %d %d %d %d %li %127s %n", &w->handle, &w->parent, &w->left,
                   &w->top, &w->width, &w->height, &w->style, w->cls, &caption_at) == 8) {
            w->caption = line + caption_at;
            w->line = line_count;
            window_count++;
        } else if (sscanf(line, "appbar %d %d", &appbar_edge, &appbar_state) == 2) {
            has_appbar = 1;
        } else if (strncmp(line, "keys ", 5) == 0) {
            snprintf(keys_down, sizeof keys_down, " %s ", line + 5);
        }
        line_count++;
    }
    fclose(file);
}

/* Writes the window's line anew, then the whole file. */
static void save(Window *w)
{
    char caption[512];
    FILE *file = fopen(getenv("USER32_DESKTOP"), "w");
    snprintf(caption, sizeof caption, "%s", w->caption);
    snprintf(lines[w->line], sizeof lines[0], "window %ld %ld %d %d %d %d 0x%lX %s%s%s", w->handle,
             w->parent, w->left, w->top, w->width, w->height, w->style, w->cls, *caption ? " " : "", caption);
    if (!file)
        return;
    for (int i = 0; i < line_count; i++)
        fprintf(file, "%s\n", lines[i]);
    fclose(file);
}

static Window *window_of(long handle)
{
    for (int i = 0; handle && i < window_count; i++)
        if (windows[i].handle == handle)
            return &windows[i];
    return NULL;
}

static Window *find(long handle)
{
    load();
    return window_of(handle);
}

/* The first child of parent (0: the top level) after the window 'after' that matches each
   argument that is not null. */
static long find_child(long parent, long after, const char *cls, const char *caption)
{
    int past_after = after == 0;
    load();
    for (int i = 0; i < window_count; i++) {
        Window *w = &windows[i];
        if (w->parent != parent)
            continue;
        if (!past_after)
            past_after = w->handle == after;
        else if ((!cls || strcmp(cls, w->cls) == 0) && (!caption || strcmp(caption, w->caption) == 0))
            return w->handle;
    }
    return 0;
}

intptr_t FindWindow(const char *cls, const char *caption)
{
    return find_child(0, 0, cls, caption);
}

int FindWindowExA(int parent, int after, const char *cls, const char *caption)
{
    return find_child(parent, after, cls, caption);
}

int WindowFromPoint(int x, int y)
{
    long found = 0;
    load();
    for (int i = 0; i < window_count; i++) {
        Window *w = &windows[i];
        if (x >= w->left && x < w->left + w->width && y >= w->top && y < w->top + w->height)
            found = w->handle;
    }
    return found;
}

int GetAncestor(int hwnd, unsigned flags)
{
    Window *w = find(hwnd);
    if (flags != 2 || !w)
        return 0;
    while (window_of(w->parent))
        w = window_of(w->parent);
    return w->handle;
}

short GetAsyncKeyState(int vk)
{
    char key[16];
    load();
    snprintf(key, sizeof key, " %d ", vk);
    return strstr(keys_down, key) ? (short)0x8000 : 0;
}

int MoveWindow(intptr_t hwnd, int x, int y, int width, int height, int repaint)
{
    Window *w = find(hwnd);
    if (!w)
        return 0;
    w->left = x;
    w->top = y;
    w->width = width;
    w->height = height;
    save(w);
    return 1;
}

int GetWindowLong(intptr_t hwnd, int index)
{
    Window *w = find(hwnd);
    return w && index == -16 ? (int)w->style : 0;
}

int SetWindowLong(intptr_t hwnd, int index, intptr_t value)
{
    Window *w = find(hwnd);
    long old;
    if (!w || index != -16)
        return 0;
    old = w->style;
    w->style = (unsigned)value;
    save(w);
    return (int)old;
}

intptr_t SetParent(intptr_t child, intptr_t parent)
{
    Window *w = find(child);
    long old;
    if (!w)
        return 0;
    old = w->parent;
    w->parent = parent;
    save(w);
    return old;
}

intptr_t SHAppBarMessage(unsigned message, APPBARDATA *data)
{
    Window *w = find(data->hWnd);
    if (message == 4)
        return appbar_state;
    if (message != 5 || !w || !has_appbar)
        return 0;
    data->uEdge = appbar_edge;
    data->rc.left = w->left;
    data->rc.top = w->top;
    data->rc.right = w->left + w->width;
    data->rc.bottom = w->top + w->height;
    return 1;
}
