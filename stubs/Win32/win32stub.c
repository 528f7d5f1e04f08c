/*
 * Stand-in for the Windows DLL functions that the suite declares (kernel32, user32, winmm), so
 * that they run under Mono on Linux: libwin32stub.so, to which Win32.targets maps the DLL names.
 *
 * kernel32  GetPrivateProfileString(A), WritePrivateProfileString(A), GetPrivateProfileSectionA:
 *           INI files, as Windows reads and writes them. (WritePrivateProfileSectionA is left out:
 *           no part calls it, and Mono cuts a string at its first NUL, so its list of lines
 *           can't arrive.)
 * user32    CharToOemA, OemToCharA: code page 1252 (ANSI, German Windows) <-> 850 (OEM).
 *           ReleaseCapture, SendMessageA, AnimateWindow: return as Windows does. Native code can't
 *           reach Mono's windows, so the drag they start (WM_NCLBUTTONDOWN) doesn't happen here.
 * winmm     PlaySound: plays nothing and returns success.
 *
 * Strings: Mono hands an ANSI string to native code as UTF-8, where Windows works in the ANSI
 * code page (1252). The INI functions work in 1252 as Windows does: files are read and written
 * in 1252 with CRLF lines, and text goes back as UTF-8. A buffer holds nSize bytes, so a text
 * with many non-ASCII characters is cut a little shorter than on Windows; the returned counts
 * are characters, as the callers' Substring(0, count) takes them.
 * VB's Declare passes a ByVal String as a buffer that Mono copies back after the call, taking as
 * many bytes as the string has characters; a non-ASCII argument would then end inside a UTF-8
 * sequence and throw. So each string argument is left as one ASCII byte a character ('?' for
 * the others): the callers' copies of them are thrown away.
 * The file name is taken as the callers pass it: backslashes become slashes, a relative name is
 * relative to the current folder, and a file or folder differing only in case is the same one.
 */
#include <dirent.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>

#define EXPORT __attribute__((visibility("default")))

/* Code page 1252: the characters of 0x80..0x9F; the other bytes are the same in Unicode. */
static const unsigned short cp1252_hi[32] = {
    0x20AC, 0x0081, 0x201A, 0x0192, 0x201E, 0x2026, 0x2020, 0x2021, 0x02C6, 0x2030, 0x0160, 0x2039, 0x0152, 0x008D, 0x017D, 0x008F,
    0x0090, 0x2018, 0x2019, 0x201C, 0x201D, 0x2022, 0x2013, 0x2014, 0x02DC, 0x2122, 0x0161, 0x203A, 0x0153, 0x009D, 0x017E, 0x0178,
};

/* Code page 850: the characters of 0x80..0xFF. */
static const unsigned short cp850_hi[128] = {
    0x00C7, 0x00FC, 0x00E9, 0x00E2, 0x00E4, 0x00E0, 0x00E5, 0x00E7, 0x00EA, 0x00EB, 0x00E8, 0x00EF, 0x00EE, 0x00EC, 0x00C4, 0x00C5,
    0x00C9, 0x00E6, 0x00C6, 0x00F4, 0x00F6, 0x00F2, 0x00FB, 0x00F9, 0x00FF, 0x00D6, 0x00DC, 0x00F8, 0x00A3, 0x00D8, 0x00D7, 0x0192,
    0x00E1, 0x00ED, 0x00F3, 0x00FA, 0x00F1, 0x00D1, 0x00AA, 0x00BA, 0x00BF, 0x00AE, 0x00AC, 0x00BD, 0x00BC, 0x00A1, 0x00AB, 0x00BB,
    0x2591, 0x2592, 0x2593, 0x2502, 0x2524, 0x00C1, 0x00C2, 0x00C0, 0x00A9, 0x2563, 0x2551, 0x2557, 0x255D, 0x00A2, 0x00A5, 0x2510,
    0x2514, 0x2534, 0x252C, 0x251C, 0x2500, 0x253C, 0x00E3, 0x00C3, 0x255A, 0x2554, 0x2569, 0x2566, 0x2560, 0x2550, 0x256C, 0x00A4,
    0x00F0, 0x00D0, 0x00CA, 0x00CB, 0x00C8, 0x0131, 0x00CD, 0x00CE, 0x00CF, 0x2518, 0x250C, 0x2588, 0x2584, 0x00A6, 0x00CC, 0x2580,
    0x00D3, 0x00DF, 0x00D4, 0x00D2, 0x00F5, 0x00D5, 0x00B5, 0x00FE, 0x00DE, 0x00DA, 0x00DB, 0x00D9, 0x00FD, 0x00DD, 0x00AF, 0x00B4,
    0x00AD, 0x00B1, 0x2017, 0x00BE, 0x00B6, 0x00A7, 0x00F7, 0x00B8, 0x00B0, 0x00A8, 0x00B7, 0x00B9, 0x00B3, 0x00B2, 0x25A0, 0x00A0,
};

/* ------------------------------------------------------------------ code pages */

static unsigned from_cp1252(unsigned char c)
{
    return c >= 0x80 && c < 0xA0 ? cp1252_hi[c - 0x80] : c;
}

static unsigned char to_cp1252(unsigned u)
{
    if (u < 0x80 || (u >= 0xA0 && u < 0x100)) return (unsigned char)u;
    for (int i = 0; i < 32; i++)
        if (cp1252_hi[i] == u) return (unsigned char)(0x80 + i);
    return '?';
}

static unsigned from_cp850(unsigned char c)
{
    return c < 0x80 ? c : cp850_hi[c - 0x80];
}

static unsigned char to_cp850(unsigned u)
{
    if (u < 0x80) return (unsigned char)u;
    for (int i = 0; i < 128; i++)
        if (cp850_hi[i] == u) return (unsigned char)(0x80 + i);
    return '?';
}

/* The next character of a UTF-8 text; *units gets its length in UTF-16 units. */
static unsigned utf8_next(const unsigned char **p, int *units)
{
    const unsigned char *s = *p;
    unsigned u = *s++;
    int more = u >= 0xF0 ? 3 : u >= 0xE0 ? 2 : u >= 0xC0 ? 1 : 0;
    if (more) u &= 0x3F >> more;
    else if (u >= 0x80) u = 0xFFFD;
    for (; more && (*s & 0xC0) == 0x80; more--) u = (u << 6) | (*s++ & 0x3F);
    *p = s;
    *units = u >= 0x10000 ? 2 : 1;
    return u;
}

/* Writes u as UTF-8 to out, which has room for `room` bytes; returns the bytes used, 0 if none fit. */
static int utf8_put(char *out, size_t room, unsigned u)
{
    int n = u < 0x80 ? 1 : u < 0x800 ? 2 : 3;
    if ((size_t)n > room) return 0;
    if (n == 1) out[0] = (char)u;
    else if (n == 2) { out[0] = (char)(0xC0 | u >> 6); out[1] = (char)(0x80 | (u & 0x3F)); }
    else { out[0] = (char)(0xE0 | u >> 12); out[1] = (char)(0x80 | ((u >> 6) & 0x3F)); out[2] = (char)(0x80 | (u & 0x3F)); }
    return n;
}

/* A string argument (UTF-8) as a new 1252 string; NULL stays NULL. */
static char *ansi(const char *s)
{
    if (!s) return NULL;
    char *r = malloc(strlen(s) + 1), *o = r;
    const unsigned char *p = (const unsigned char *)s;
    int units;
    while (*p) *o++ = (char)to_cp1252(utf8_next(&p, &units));
    *o = 0;
    return r;
}

/* Leaves a string argument as one ASCII byte a UTF-16 unit (see the top). */
static void settle(char *s)
{
    if (!s) return;
    const unsigned char *p = (const unsigned char *)s;
    char *o = s;
    int units;
    while (*p) {
        unsigned u = utf8_next(&p, &units);
        if (u < 0x80) *o++ = (char)u;
        else while (units--) *o++ = '?';
    }
    *o = 0;
}

/* Output to a caller's buffer: 1252 text in, UTF-8 out, whole characters only. */
typedef struct { char *p; size_t room; } outbuf;

/* Copies t while `reserve` bytes stay free; returns the characters copied. */
static size_t put(outbuf *o, const char *t, size_t reserve)
{
    size_t n = 0;
    for (; t[n]; n++) {
        if (o->room <= reserve) break;
        int b = utf8_put(o->p, o->room - reserve, from_cp1252((unsigned char)t[n]));
        if (!b) break;
        o->p += b;
        o->room -= b;
    }
    return n;
}

/* A value into a buffer of size bytes: cut to fit, NUL-terminated; returns its characters. */
static int put_string(char *buf, int size, const char *t)
{
    if (!buf || size <= 0) return 0;
    outbuf o = { buf, (size_t)size };
    size_t n = put(&o, t, 1);
    *o.p = 0;
    return (int)n;
}

/* A list of strings, each NUL-terminated, and a NUL after the last. Where the buffer is too
 * small, the last string is cut and followed by two NULs, and the count leaves out both. */
static int put_list(char *buf, int size, char **items, int count)
{
    if (!buf || size <= 0) return 0;
    if (size == 1) { buf[0] = 0; return 0; }
    outbuf o = { buf, (size_t)size };
    int chars = 0;
    for (int i = 0; i < count; i++) {
        size_t n = put(&o, items[i], 2);
        *o.p++ = 0;
        o.room--;
        chars += (int)n + 1;
        if (items[i][n]) { *o.p = 0; return chars - 1; }
    }
    *o.p = 0;
    if (!count) buf[1] = 0;
    return chars;
}

/* ------------------------------------------------------------------ INI files */

/* The path as the callers pass it (UTF-8): backslashes as slashes, letter case as found. */
static char *ini_path(const char *f)
{
    char *p = strdup(f);
    struct stat st;
    for (char *c = p; *c; c++)
        if (*c == '\\') *c = '/';
    if (stat(p, &st) == 0) return p;
    for (char *start = p; *start; start++) {
        char *end = start + strcspn(start, "/");
        char keep = *end;
        *end = 0;
        int found = end == start || stat(p, &st) == 0;
        if (!found) {
            char *dir = start > p ? strndup(p, start - p) : strdup(".");
            DIR *d = opendir(dir);
            struct dirent *e;
            while (d && !found && (e = readdir(d)))
                if (!strcasecmp(e->d_name, start)) {
                    memcpy(start, e->d_name, end - start);
                    found = 1;
                }
            if (d) closedir(d);
            free(dir);
        }
        *end = keep;
        if (!found || !keep) break;
        start = end;
    }
    return p;
}

typedef struct { char **line; int n, cap; } ini;

static void ini_insert(ini *f, int at, char *line)
{
    if (f->n == f->cap) {
        f->cap = f->cap ? f->cap * 2 : 32;
        f->line = realloc(f->line, f->cap * sizeof *f->line);
    }
    memmove(f->line + at + 1, f->line + at, (f->n - at) * sizeof *f->line);
    f->line[at] = line;
    f->n++;
}

static void ini_remove(ini *f, int from, int to)
{
    for (int i = from; i < to; i++) free(f->line[i]);
    memmove(f->line + from, f->line + to, (f->n - to) * sizeof *f->line);
    f->n -= to - from;
}

static void ini_free(ini *f)
{
    ini_remove(f, 0, f->n);
    free(f->line);
}

/* Reads the file's lines; 0 if there is no such file. */
static int ini_load(const char *path, ini *f)
{
    memset(f, 0, sizeof *f);
    FILE *fp = fopen(path, "rb");
    if (!fp) return 0;
    char *line = NULL;
    size_t cap = 0;
    ssize_t len;
    while ((len = getline(&line, &cap, fp)) > 0) {
        while (len && (line[len - 1] == '\n' || line[len - 1] == '\r')) line[--len] = 0;
        ini_insert(f, f->n, strdup(line));
    }
    free(line);
    fclose(fp);
    return 1;
}

static int ini_save(const char *path, const ini *f)
{
    FILE *fp = fopen(path, "wb");
    if (!fp) return 0;
    for (int i = 0; i < f->n; i++) fprintf(fp, "%s\r\n", f->line[i]);
    return fclose(fp) == 0;
}

/* A letter of code page 1252 in lower case, for comparing names as Windows does. */
static unsigned char fold(unsigned char c)
{
    if ((c >= 'A' && c <= 'Z') || (c >= 0xC0 && c <= 0xDE && c != 0xD7)) return c + 0x20;
    if (c == 0x8A || c == 0x8C || c == 0x8E) return c + 0x10;
    if (c == 0x9F) return 0xFF;
    return c;
}

static const char *skip_blank(const char *s)
{
    while (*s == ' ' || *s == '\t') s++;
    return s;
}

/* The length of s[0..n) without trailing blanks. */
static size_t trim_end(const char *s, size_t n)
{
    while (n && (s[n - 1] == ' ' || s[n - 1] == '\t')) n--;
    return n;
}

/* Whether s[0..n) and the name (blanks around it ignored) are the same, in any case. */
static int same_name(const char *s, size_t n, const char *name)
{
    name = skip_blank(name);
    size_t m = trim_end(name, strlen(name));
    if (m != n) return 0;
    for (size_t i = 0; i < n; i++)
        if (fold((unsigned char)s[i]) != fold((unsigned char)name[i])) return 0;
    return 1;
}

/* The name of a "[name]" line (start and length), or 0 if the line isn't one. */
static int section_name(const char *line, const char **name, size_t *len)
{
    line = skip_blank(line);
    if (*line != '[') return 0;
    *name = skip_blank(line + 1);
    const char *end = strchr(*name, ']');
    *len = trim_end(*name, end ? (size_t)(end - *name) : strlen(*name));
    return 1;
}

/* The key of a "key=value" line (start and length), or 0 for a blank or comment line. */
static int key_name(const char *line, const char **key, size_t *len)
{
    line = skip_blank(line);
    if (!*line || *line == ';' || *line == '[') return 0;
    const char *eq = strchr(line, '=');
    *key = line;
    *len = trim_end(line, eq ? (size_t)(eq - line) : strlen(line));
    return 1;
}

/* The line of the section's header, or -1; *end gets the line where the section ends. */
static int find_section(const ini *f, const char *name, int *end)
{
    const char *s;
    size_t n;
    for (int i = 0; i < f->n; i++)
        if (section_name(f->line[i], &s, &n) && same_name(s, n, name)) {
            int j = i + 1;
            while (j < f->n && !section_name(f->line[j], &s, &n)) j++;
            *end = j;
            return i;
        }
    return -1;
}

static int find_key(const ini *f, int from, int to, const char *key)
{
    const char *k;
    size_t n;
    for (int i = from; i < to; i++)
        if (key_name(f->line[i], &k, &n) && same_name(k, n, key)) return i;
    return -1;
}

/* Where a new line of the section goes: after its last line that isn't blank. */
static int section_tail(const ini *f, int sect, int end)
{
    while (end > sect + 1 && !*skip_blank(f->line[end - 1])) end--;
    return end;
}

static char *join3(const char *a, const char *b, const char *c)
{
    char *r = malloc(strlen(a) + strlen(b) + strlen(c) + 1);
    strcat(strcat(strcpy(r, a), b), c);
    return r;
}

static int get_string(const char *path, const char *app, const char *key, const char *def, char *buf, int size)
{
    ini f;
    int end, sect, r;
    ini_load(path, &f);
    sect = app ? find_section(&f, app, &end) : -1;
    if (!app || !key) {
        /* no section: the names of all sections; no key: the keys of the section */
        char **items = malloc((f.n + 1) * sizeof *items);
        int count = 0, from = 0, to = f.n;
        const char *s;
        size_t n;
        if (app) from = sect + 1, to = sect >= 0 ? end : 0;
        for (int i = from; i < to; i++)
            if (app ? key_name(f.line[i], &s, &n) : section_name(f.line[i], &s, &n))
                items[count++] = strndup(s, n);
        r = put_list(buf, size, items, count);
        while (count) free(items[--count]);
        free(items);
    } else {
        int line = sect >= 0 ? find_key(&f, sect + 1, end, key) : -1;
        const char *eq = line >= 0 ? strchr(f.line[line], '=') : NULL;
        char *value;
        if (line >= 0) {
            /* the value without blanks around it and without quotes around the whole */
            const char *v = eq ? skip_blank(eq + 1) : "";
            size_t n = trim_end(v, strlen(v));
            if (n >= 2 && (v[0] == '"' || v[0] == '\'') && v[n - 1] == v[0]) v++, n -= 2;
            value = strndup(v, n);
        } else {
            /* the default without trailing blanks */
            def = def ? def : "";
            value = strndup(def, trim_end(def, strlen(def)));
        }
        r = put_string(buf, size, value);
        free(value);
    }
    ini_free(&f);
    return r;
}

static int write_string(const char *path, const char *app, const char *key, const char *value)
{
    ini f;
    int end, sect, line, changed = 1, ok = 1;
    ini_load(path, &f);
    sect = find_section(&f, app, &end);
    if (!key) {
        /* no key: the whole section goes */
        if (sect >= 0) ini_remove(&f, sect, end); else changed = 0;
    } else if (!value) {
        /* no value: the key goes */
        line = sect >= 0 ? find_key(&f, sect + 1, end, key) : -1;
        if (line >= 0) ini_remove(&f, line, line + 1); else changed = 0;
    } else if (sect < 0) {
        ini_insert(&f, f.n, join3("[", app, "]"));
        ini_insert(&f, f.n, join3(key, "=", value));
    } else if ((line = find_key(&f, sect + 1, end, key)) >= 0) {
        const char *k;
        size_t n;
        key_name(f.line[line], &k, &n);
        char *name = strndup(k, n);
        free(f.line[line]);
        f.line[line] = join3(name, "=", value);
        free(name);
    } else {
        ini_insert(&f, section_tail(&f, sect, end), join3(key, "=", value));
    }
    if (changed) ok = ini_save(path, &f);
    ini_free(&f);
    return ok;
}

EXPORT int GetPrivateProfileStringA(char *lpAppName, char *lpKeyName, char *lpDefault, char *lpReturnedString, int nSize, char *lpFileName)
{
    char *app = ansi(lpAppName), *key = ansi(lpKeyName), *def = ansi(lpDefault);
    char *path = lpFileName ? ini_path(lpFileName) : NULL;
    int r = path ? get_string(path, app, key, def, lpReturnedString, nSize) : 0;
    settle(lpAppName), settle(lpKeyName), settle(lpDefault), settle(lpFileName);
    free(app), free(key), free(def), free(path);
    return r;
}

EXPORT int WritePrivateProfileStringA(char *lpAppName, char *lpKeyName, char *lpString, char *lpFileName)
{
    char *app = ansi(lpAppName), *key = ansi(lpKeyName), *value = ansi(lpString);
    char *path = lpFileName ? ini_path(lpFileName) : NULL;
    int r;
    if (!app) r = !key && !value; /* all NULL: flushes the cache, which there isn't here */
    else r = path ? write_string(path, app, key, value) : 0;
    settle(lpAppName), settle(lpKeyName), settle(lpString), settle(lpFileName);
    free(app), free(key), free(value), free(path);
    return r;
}

EXPORT int GetPrivateProfileSectionA(char *lpAppName, char *lpReturnedString, int nSize, char *lpFileName)
{
    char *app = ansi(lpAppName), *path = lpFileName ? ini_path(lpFileName) : NULL;
    int r = 0;
    if (app && path) {
        /* the section's lines, all but blank and comment lines */
        ini f;
        int end, sect, count = 0;
        const char *k;
        size_t n;
        ini_load(path, &f);
        sect = find_section(&f, app, &end);
        char **items = malloc((f.n + 1) * sizeof *items);
        for (int i = sect + 1; sect >= 0 && i < end; i++)
            if (key_name(f.line[i], &k, &n)) items[count++] = (char *)k;
        r = put_list(lpReturnedString, nSize, items, count);
        free(items);
        ini_free(&f);
    } else if (lpReturnedString && nSize > 0) {
        r = put_list(lpReturnedString, nSize, NULL, 0);
    }
    settle(lpAppName), settle(lpFileName);
    free(app), free(path);
    return r;
}

EXPORT int GetPrivateProfileString(char *, char *, char *, char *, int, char *) __attribute__((alias("GetPrivateProfileStringA")));
EXPORT int WritePrivateProfileString(char *, char *, char *, char *) __attribute__((alias("WritePrivateProfileStringA")));

/* ------------------------------------------------------------------ OEM text */

/* src converted into dst (as long as dst's text, or src's where they are the same), as the
 * caller sees it on Windows: the ANSI bytes, mapped by `map`, read back as ANSI. Mono copies
 * dst back by its count of characters, so a result that isn't ASCII comes back cut here. */
static int convert(char *src, char *dst, unsigned (*map)(unsigned char))
{
    if (!src || !dst) return 0;
    size_t room = strlen(dst == src ? src : dst);
    char *text = ansi(src);
    outbuf o = { dst, room + 1 };
    for (const char *t = text; *t; t++) {
        unsigned char c = to_cp1252(map((unsigned char)*t));
        int b = o.room > 1 ? utf8_put(o.p, o.room - 1, from_cp1252(c)) : 0;
        if (!b) break;
        o.p += b, o.room -= b;
    }
    *o.p = 0;
    free(text);
    if (src != dst) settle(src);
    return 1;
}

static unsigned ansi_to_oem(unsigned char c) { return from_cp1252(to_cp850(from_cp1252(c))); }
static unsigned oem_to_ansi(unsigned char c) { return from_cp850(c); }

EXPORT int CharToOemA(char *lpszSrc, char *lpszDst) { return convert(lpszSrc, lpszDst, ansi_to_oem); }
EXPORT int OemToCharA(char *lpszSrc, char *lpszDst) { return convert(lpszSrc, lpszDst, oem_to_ansi); }

/* ------------------------------------------------------------------ windows, sound */

EXPORT int ReleaseCapture(void) { return 1; }
EXPORT int SendMessageA(int hWnd, int Msg, int wParam, int lParam) { return 0; }
EXPORT int AnimateWindow(int hWnd, int dwTime, int dwFlags) { return 1; }

EXPORT int PlaySoundA(char *pszSound, int hmod, int fdwSound) { return 1; }
EXPORT int PlaySound(char *, int, int) __attribute__((alias("PlaySoundA")));
EXPORT int PlaySoundW(char *, int, int) __attribute__((alias("PlaySoundA")));
