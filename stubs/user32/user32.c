/* Stand-in for Windows' user32.dll: the members that the program's Console calls.
   Its windows are a table in a folder ($USER32_WINDOWS, else /tmp/user32-windows):
   a subfolder per window, named by its handle, holding the files class, parent, text and messages. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <stdint.h>
#include <dirent.h>

static char *path(char *buf, intptr_t hwnd, const char *file)
{
    const char *dir = getenv("USER32_WINDOWS");
    sprintf(buf, "%s/%ld/%s", dir ? dir : "/tmp/user32-windows", (long)hwnd, file);
    return buf;
}

static long readfile(intptr_t hwnd, const char *file, char *out, long max)
{
    char p[4096];
    FILE *f = fopen(path(p, hwnd, file), "rb");
    if (!f) return -1;
    long n = fread(out, 1, max, f);
    fclose(f);
    out[n] = 0;
    return n;
}

intptr_t FindWindowExA(intptr_t parent, intptr_t after, const char *cls, const char *title)
{
    const char *dir = getenv("USER32_WINDOWS");
    DIR *d = opendir(dir ? dir : "/tmp/user32-windows");
    if (!d) return 0;
    static char buf[65536];
    intptr_t found = 0;
    struct dirent *e;
    while ((e = readdir(d))) {
        intptr_t h = atol(e->d_name);
        if (h <= after || (found && h >= found)) continue;
        if (readfile(h, "parent", buf, 64) < 0 || atol(buf) != parent) continue;
        if (cls && (readfile(h, "class", buf, 1024) < 0 || strcmp(buf, cls))) continue;
        if (title && (readfile(h, "text", buf, sizeof buf - 1) < 0 || strcmp(buf, title))) continue;
        found = h;
    }
    closedir(d);
    return found;
}

intptr_t FindWindowA(const char *cls, const char *title)
{
    return FindWindowExA(0, 0, cls, title);
}

intptr_t SendMessageA(intptr_t hwnd, unsigned msg, uintptr_t wParam, intptr_t lParam)
{
    char p[4096];
    static char text[1 << 20];
    long n = readfile(hwnd, "text", text, sizeof text - 1);
    if (n < 0) return 0;
    FILE *f;
    switch (msg) {
    case 0xC: /* WM_SETTEXT */
        if (!(f = fopen(path(p, hwnd, "text"), "wb"))) return 0;
        fputs((const char *)lParam, f);
        fclose(f);
        return 1;
    case 0xE: /* WM_GETTEXTLENGTH */
        return n;
    case 0xD: /* WM_GETTEXT */
        if (wParam == 0) return 0;
        if (n > (long)wParam - 1) n = wParam - 1;
        memcpy((char *)lParam, text, n);
        ((char *)lParam)[n] = 0;
        return n;
    default:
        if (!(f = fopen(path(p, hwnd, "messages"), "ab"))) return 0;
        fprintf(f, "%u %lu\n", msg, (unsigned long)wParam);
        fclose(f);
        return 0;
    }
}
