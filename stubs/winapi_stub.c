/*
 * Stand-in for the Windows DLLs that digi2thw calls (kernel32, user32) and for THW's DLL
 * (THWDLL.dll), so that the program runs under Mono on Linux.  Not part of the Windows build.
 *
 *  kernel32: Get/WritePrivateProfileStringA as a real INI reader/writer ("\" read as "/"),
 *            Sleep, SetLocalTime (only writes the requested time to $DIGI2THW_SETTIME_FILE).
 *  user32:   a stand-in desktop read from the text file named by $DIGI2THW_DESKTOP, re-read on
 *            every call.  One top-level window a line "Class<TAB>Title"; its child windows on
 *            the lines below it, each "<TAB>Class<TAB>Text".  A window's handle is 1000 plus its
 *            line number.  SendMessageA WM_COPYDATA to any window appends dwData and the
 *            payload to $DIGI2THW_THW_RECORD (the THW stand-in).
 *  THWDLL:   Hamlog.hdb kept as a plain text file, one record a line, fields 1..16 tab-separated.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <stdint.h>
#include <unistd.h>
#include <time.h>

#define MAXLINE 4096
#define MAXWIN 512

/* ---------------------------------------------------------------- paths */
static void unix_path(const char *in, char *out, size_t size)
{
    size_t i;
    for (i = 0; in && in[i] && i + 1 < size; i++)
        out[i] = in[i] == '\\' ? '/' : in[i];
    out[i] = 0;
}

static void chomp(char *s)
{
    size_t n = strlen(s);
    while (n > 0 && (s[n - 1] == '\n' || s[n - 1] == '\r'))
        s[--n] = 0;
}

static int copy_out(char *buf, int size, const char *src)
{
    int n;
    if (!buf || size <= 0)
        return 0;
    n = (int)strlen(src);
    if (n > size - 1)
        n = size - 1;
    memcpy(buf, src, n);
    buf[n] = 0;
    return n;
}

/* ---------------------------------------------------------------- kernel32: INI */
typedef struct { char *lines[2048]; int n; } inifile;

static void ini_load(const char *file, inifile *f)
{
    char path[MAXLINE], line[MAXLINE];
    FILE *fp;
    f->n = 0;
    unix_path(file, path, sizeof path);
    if (!(fp = fopen(path, "r")))
        return;
    while (f->n < 2048 && fgets(line, sizeof line, fp)) {
        chomp(line);
        f->lines[f->n++] = strdup(line);
    }
    fclose(fp);
}

static void ini_free(inifile *f)
{
    for (int i = 0; i < f->n; i++)
        free(f->lines[i]);
    f->n = 0;
}

/* "[name]" -> 1 when it names the section (case-insensitive) */
static int is_section(const char *line, const char *app)
{
    size_t n = strlen(app);
    return line[0] == '[' && strncasecmp(line + 1, app, n) == 0 && line[n + 1] == ']';
}

/* "key=value" -> value when key matches (case-insensitive), else NULL */
static const char *key_value(const char *line, const char *key)
{
    size_t n = strlen(key);
    if (strncasecmp(line, key, n) == 0 && line[n] == '=')
        return line + n + 1;
    return NULL;
}

int GetPrivateProfileStringA(const char *app, const char *key, const char *def, char *buf, int size,
                             const char *file)
{
    inifile f;
    int in = 0, r = -1;
    ini_load(file, &f);
    for (int i = 0; i < f.n && r < 0 && app && key; i++) {
        if (f.lines[i][0] == '[')
            in = is_section(f.lines[i], app);
        else if (in && key_value(f.lines[i], key))
            r = copy_out(buf, size, key_value(f.lines[i], key));
    }
    if (r < 0)
        r = copy_out(buf, size, def ? def : "");
    ini_free(&f);
    return r;
}

int WritePrivateProfileStringA(const char *app, const char *key, const char *val, const char *file)
{
    inifile f;
    char path[MAXLINE];
    int sec = -1, end, at = -1, k = -1;
    FILE *fp;
    if (!app)
        return 0;
    ini_load(file, &f);
    for (int i = 0; i < f.n && sec < 0; i++)
        if (is_section(f.lines[i], app))
            sec = i;
    end = f.n;
    for (int i = sec + 1; sec >= 0 && i < f.n; i++)
        if (f.lines[i][0] == '[') {
            end = i;
            break;
        }
    for (int i = sec + 1; sec >= 0 && key && i < end && k < 0; i++)
        if (key_value(f.lines[i], key))
            k = i;
    /* a new key goes after the section's last non-blank line */
    if (sec >= 0)
        for (at = end; at > sec + 1 && f.lines[at - 1][0] == 0; at--)
            ;
    unix_path(file, path, sizeof path);
    if (!(fp = fopen(path, "w"))) {
        ini_free(&f);
        return 0;
    }
    for (int i = 0; i < f.n; i++) {
        if (!key && sec >= 0 && i >= sec && i < end)
            continue;                                  /* key NULL: the section goes */
        if (i == at && k < 0 && key && val)
            fprintf(fp, "%s=%s\n", key, val);
        if (i == k) {
            if (val)
                fprintf(fp, "%s=%s\n", key, val);     /* val NULL: the key goes */
            continue;
        }
        fprintf(fp, "%s\n", f.lines[i]);
    }
    if (at == f.n && k < 0 && key && val)
        fprintf(fp, "%s=%s\n", key, val);
    if (sec < 0 && key && val)
        fprintf(fp, "[%s]\n%s=%s\n", app, key, val);
    fclose(fp);
    ini_free(&f);
    return 1;
}

void Sleep(int ms)
{
    usleep((useconds_t)ms * 1000);
}

typedef struct {
    short wYear, wMonth, wDayOfWeek, wDay, wHour, wMinute, wSecond, wMilliseconds;
} SYSTEMTIME;

int SetLocalTime(const SYSTEMTIME *t)
{
    const char *path = getenv("DIGI2THW_SETTIME_FILE");
    FILE *fp = fopen(path ? path : "settime.txt", "a");
    if (!fp)
        return 0;
    fprintf(fp, "%04d/%02d/%02d %02d:%02d:%02d.%03d\n", t->wYear, t->wMonth, t->wDay, t->wHour,
            t->wMinute, t->wSecond, t->wMilliseconds);
    fclose(fp);
    return 1;
}

/* ---------------------------------------------------------------- user32: the desktop */
typedef struct { intptr_t h; int parent; char cls[256]; char text[1024]; } window;
static window wins[MAXWIN];
static int nwin;

static void desktop_load(void)
{
    const char *path = getenv("DIGI2THW_DESKTOP");
    char line[MAXLINE];
    int top = -1, no = 0;
    FILE *fp;
    nwin = 0;
    if (!path || !(fp = fopen(path, "r")))
        return;
    while (nwin < MAXWIN && fgets(line, sizeof line, fp)) {
        char *p = line, *tab;
        window *w = &wins[nwin];
        no++;
        chomp(line);
        if (!*line)
            continue;
        w->parent = -1;
        if (*p == '\t') {
            if (top < 0)
                continue;
            w->parent = top;
            p++;
        }
        tab = strchr(p, '\t');
        if (tab)
            *tab = 0;
        snprintf(w->cls, sizeof w->cls, "%.255s", p);
        snprintf(w->text, sizeof w->text, "%.1023s", tab ? tab + 1 : "");
        w->h = 1000 + no;
        if (w->parent < 0)
            top = nwin;
        nwin++;
    }
    fclose(fp);
}

static window *find_handle(intptr_t h)
{
    desktop_load();
    for (int i = 0; i < nwin; i++)
        if (wins[i].h == h)
            return &wins[i];
    return NULL;
}

typedef int (*enumproc)(intptr_t, intptr_t);

int EnumWindows(enumproc proc, intptr_t lparam)
{
    intptr_t hs[MAXWIN];
    int n = 0;
    desktop_load();
    for (int i = 0; i < nwin; i++)
        if (wins[i].parent < 0)
            hs[n++] = wins[i].h;
    for (int i = 0; i < n; i++)
        if (!proc(hs[i], lparam))
            break;
    return 1;
}

int EnumChildWindows(intptr_t parent, enumproc proc, intptr_t lparam)
{
    intptr_t hs[MAXWIN];
    int n = 0;
    desktop_load();
    for (int i = 0; i < nwin; i++)
        if (wins[i].parent >= 0 && wins[wins[i].parent].h == parent)
            hs[n++] = wins[i].h;
    for (int i = 0; i < n; i++)
        if (!proc(hs[i], lparam))
            break;
    return 1;
}

int IsWindowVisible(intptr_t h)
{
    return find_handle(h) != NULL;
}

int GetWindowTextA(intptr_t h, char *buf, int max)
{
    window *w = find_handle(h);
    return copy_out(buf, max, w ? w->text : "");
}

int GetWindowText(intptr_t h, char *buf, int max)
{
    return GetWindowTextA(h, buf, max);
}

int GetClassNameA(intptr_t h, char *buf, int max)
{
    window *w = find_handle(h);
    return copy_out(buf, max, w ? w->cls : "");
}

int GetWindowThreadProcessId(intptr_t h, int *pid)
{
    (void)h;
    if (pid)
        *pid = (int)getpid();
    return 1;
}

static int matches(const window *w, const char *cls, const char *title)
{
    return (!cls || strcmp(w->cls, cls) == 0) && (!title || strcmp(w->text, title) == 0);
}

intptr_t FindWindowA(const char *cls, const char *title)
{
    desktop_load();
    for (int i = 0; i < nwin; i++)
        if (wins[i].parent < 0 && matches(&wins[i], cls, title))
            return wins[i].h;
    return 0;
}

intptr_t FindWindowExA(intptr_t parent, intptr_t after, const char *cls, const char *title)
{
    int seen = after == 0;
    desktop_load();
    for (int i = 0; i < nwin; i++) {
        int top = wins[i].parent < 0;
        if (parent ? (!top && wins[wins[i].parent].h == parent) : top) {
            if (seen && matches(&wins[i], cls, title))
                return wins[i].h;
            if (wins[i].h == after)
                seen = 1;
        }
    }
    return 0;
}

/* the id-th child window (1-based) */
intptr_t GetDlgItem(intptr_t parent, intptr_t id)
{
    int n = 0;
    desktop_load();
    for (int i = 0; i < nwin; i++)
        if (wins[i].parent >= 0 && wins[wins[i].parent].h == parent && ++n == id)
            return wins[i].h;
    return 0;
}

int SetForegroundWindow(intptr_t h)
{
    (void)h;
    return 1;
}

typedef struct { uintptr_t dwData; uint32_t cbData; const char *lpData; } COPYDATASTRUCT;

intptr_t SendMessageA(intptr_t h, unsigned msg, intptr_t wparam, intptr_t lparam)
{
    if (msg == 0x0D) {                             /* WM_GETTEXT */
        window *w = find_handle(h);
        return copy_out((char *)lparam, (int)wparam, w ? w->text : "");
    }
    if (msg == 0x4A && lparam) {                   /* WM_COPYDATA: the THW stand-in */
        const COPYDATASTRUCT *cds = (const COPYDATASTRUCT *)lparam;
        const char *path = getenv("DIGI2THW_THW_RECORD");
        FILE *fp = fopen(path ? path : "thw_record.txt", "a");
        if (!fp)
            return 0;
        fprintf(fp, "dwData=0x%lX\n%s\n<end>\n", (unsigned long)cds->dwData,
                cds->lpData ? cds->lpData : "");
        fclose(fp);
        return 1;
    }
    return 0;
}

/* ---------------------------------------------------------------- THW's DLL: Hamlog.hdb */
#define NSLOT 16
#define NITEM 17
typedef struct { int used; char path[MAXLINE]; char *item[NITEM]; } hdb;
static hdb slots[NSLOT];

static int slot_open(const char *path)
{
    for (int i = 0; i < NSLOT; i++)
        if (!slots[i].used) {
            slots[i].used = 1;
            unix_path(path, slots[i].path, sizeof slots[i].path);
            return i + 1;
        }
    return 0;
}

static hdb *slot(int th)
{
    return th >= 1 && th <= NSLOT && slots[th - 1].used ? &slots[th - 1] : NULL;
}

static void slot_clear(hdb *d)
{
    for (int i = 0; i < NITEM; i++) {
        free(d->item[i]);
        d->item[i] = NULL;
    }
}

int InitHamlogDLL(void) { return 1; }
int DoneHamlogDLL(void) { return 1; }
int SetDbsShare(int share) { (void)share; return 1; }

int HamlogOpen(int *th, const char *path, int mode)
{
    (void)mode;
    *th = slot_open(path);
    return *th ? 1 : 0;
}

int HamlogClose(int th, int mode)
{
    hdb *d = slot(th);
    (void)mode;
    if (!d)
        return 0;
    slot_clear(d);
    d->used = 0;
    return 1;
}

int dbf_open(const char *path, int *th) { return HamlogOpen(th, path, 0); }
int dbf_close(int th) { return HamlogClose(th, 0); }

int dbf_rcount(int th)
{
    hdb *d = slot(th);
    char line[MAXLINE];
    int n = 0;
    FILE *fp;
    if (!d || !(fp = fopen(d->path, "r")))
        return 0;
    while (fgets(line, sizeof line, fp))
        n++;
    fclose(fp);
    return n;
}

int THWVB_SetBuffer(int th, const char *data, int item)
{
    hdb *d = slot(th);
    if (!d || item < 1 || item >= NITEM)
        return 0;
    free(d->item[item]);
    d->item[item] = strdup(data ? data : "");
    for (char *p = d->item[item]; *p; p++)
        if (*p == '\t' || *p == '\n' || *p == '\r')
            *p = ' ';
    return 1;
}

int THW_append(int th, int items, int mode)
{
    hdb *d = slot(th);
    FILE *fp;
    (void)mode;
    if (!d || !(fp = fopen(d->path, "a")))
        return 0;
    for (int i = 1; i <= items && i < NITEM; i++)
        fprintf(fp, "%s%s", i > 1 ? "\t" : "", d->item[i] ? d->item[i] : "");
    fprintf(fp, "\n");
    fclose(fp);
    slot_clear(d);
    return 1;
}

int THW_read(int th, int recno, int mode)
{
    hdb *d = slot(th);
    char line[MAXLINE];
    int n = 0;
    FILE *fp;
    (void)mode;
    if (!d || !(fp = fopen(d->path, "r")))
        return 0;
    while (fgets(line, sizeof line, fp))
        if (++n == recno)
            break;
    fclose(fp);
    if (n != recno)
        return 0;
    chomp(line);
    slot_clear(d);
    char *p = line;
    for (int i = 1; i < NITEM && p; i++) {
        char *tab = strchr(p, '\t');
        if (tab)
            *tab = 0;
        d->item[i] = strdup(p);
        p = tab ? tab + 1 : NULL;
    }
    return 1;
}

int THWVB_ReadBuffer(char *buf, int size, int th, int item)
{
    hdb *d = slot(th);
    return copy_out(buf, size, d && item >= 1 && item < NITEM && d->item[item] ? d->item[item] : "");
}
