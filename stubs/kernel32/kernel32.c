/*
 * Stands in for kernel32.dll (Windows API) on this machine: the members the program calls.
 *   GetPrivateProfileStringA, GetPrivateProfileIntA, WritePrivateProfileStringA: a real INI file
 *     reader and writer ([section] lines, key=value lines, names compared without regard to case).
 *   GetLastError: the error number of the last failed call into a stand-in on this thread
 *     (the stand-ins set it with SetLastError). The numbers are this machine's errno values.
 *   FormatMessageA: the system's text for such a number (strerror).
 * Strings are UTF-8 (Mono's "Ansi"); a '\' in a file name is taken as '/'.
 */
#define _GNU_SOURCE
#include <ctype.h>
#include <errno.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

static __thread unsigned int last_error;

unsigned int GetLastError(void) { return last_error; }
void SetLastError(unsigned int e) { last_error = e; }

static FILE *open_file(const char *name, const char *mode)
{
    char *path = strdup(name), *p;
    for (p = path; *p; p++)
        if (*p == '\\') *p = '/';
    FILE *f = fopen(path, mode);
    free(path);
    return f;
}

/* Reads a whole file into a NUL-terminated buffer; NULL when it cannot be read. */
static char *load(const char *name)
{
    char *text = NULL;
    FILE *f = open_file(name, "rb");
    if (f) {
        size_t n = 0, got;
        text = malloc(4097);
        while ((got = fread(text + n, 1, 4096, f)) > 0)
            text = realloc(text, (n += got) + 4097);
        text[n] = 0;
        fclose(f);
    }
    return text;
}

/* What find() learns about a section and key: the value, the key's whole line, and where the
   section ends (a new key goes there). */
struct hit {
    int section;
    char *val, *vend, *line, *lend, *secend;
};

static void find(char *text, const char *sec, const char *key, struct hit *h)
{
    int in = 0;
    memset(h, 0, sizeof *h);
    for (char *p = text; *p && !h->line;) {
        char *e = p + strcspn(p, "\n"), *next = *e ? e + 1 : e, *s = p, *x = e;
        while (s < x && isspace((unsigned char)*s)) s++;
        while (x > s && isspace((unsigned char)x[-1])) x--;
        if (*s == '[') {
            char *c = memchr(s, ']', x - s);
            if (in) break;
            in = c && (size_t)(c - s - 1) == strlen(sec) && strncasecmp(s + 1, sec, c - s - 1) == 0;
            h->section |= in;
        } else if (in && *s != ';') {
            char *q = memchr(s, '=', x - s), *k = q;
            while (k && k > s && isspace((unsigned char)k[-1])) k--;
            if (q && (size_t)(k - s) == strlen(key) && strncasecmp(s, key, k - s) == 0) {
                for (q++; q < x && isspace((unsigned char)*q); q++);
                if (x - q >= 2 && (*q == '"' || *q == '\'') && x[-1] == *q) q++, x--;
                h->val = q, h->vend = x, h->line = p, h->lend = next;
            }
        }
        if (in) h->secend = next;
        p = next;
    }
}

int GetPrivateProfileStringA(const char *app, const char *key, const char *def, char *buf,
                             int size, const char *file)
{
    char *text = load(file);
    struct hit h = {0};
    if (text) find(text, app, key, &h);
    const char *v = h.val ? h.val : def ? def : "";
    int n = h.val ? (int)(h.vend - h.val) : (int)strlen(v);
    if (n > size - 1) n = size - 1;
    memcpy(buf, v, n);
    buf[n] = 0;
    free(text);
    return n;
}

int GetPrivateProfileIntA(const char *app, const char *key, int def, const char *file)
{
    char *text = load(file);
    struct hit h = {0};
    if (text) find(text, app, key, &h);
    int v = h.val ? (int)strtol(h.val, NULL, 10) : def;
    free(text);
    return v;
}

/* Sets key=value in the section, adding the section or the key where missing. */
int WritePrivateProfileStringA(const char *app, const char *key, const char *val, const char *file)
{
    char *text = load(file);
    struct hit h;
    if (!text) text = calloc(1, 1);
    find(text, app, key, &h);
    char *at = h.line ? h.line : h.section ? h.secend : text + strlen(text);
    char *rest = h.line ? h.lend : at;
    FILE *f = open_file(file, "wb");
    if (!f) return SetLastError(errno), free(text), 0;
    fwrite(text, 1, at - text, f);
    if (!h.line && at > text && at[-1] != '\n') fputs("\r\n", f);
    if (!h.section) fprintf(f, "[%s]\r\n", app);
    fprintf(f, "%s=%s\r\n", key, val);
    fputs(rest, f);
    free(text);
    return fclose(f) == 0;
}

int FormatMessageA(int flags, void *source, int id, int lang, char *buf, int size, void *args)
{
    char tmp[256];
    const char *s = strerror_r(id, tmp, sizeof tmp);
    int n = (int)strlen(s);
    if (n > size - 1) n = size - 1;
    memcpy(buf, s, n);
    buf[n] = 0;
    return n;
}
