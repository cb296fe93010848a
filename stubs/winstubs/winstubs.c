/* Stand-in for the Windows DLL entry points the program declares (kernel32 GetPrivateProfileStringW /
   WritePrivateProfileStringW, winmm timeGetTime), built as libwinstubs.so and mapped by <dllmap> in app.config.
   Mono passes each Declare String as a UTF-8 char* (even for "Declare Unicode") and copies buffers back. */
#include <ctype.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <time.h>

/* Windows path -> this system's path ('\' becomes '/'); caller frees. */
static char *unix_path(const char *file)
{
    char *p = strdup(file ? file : "");
    for (char *c = p; p && *c; c++)
        if (*c == '\\') *c = '/';
    return p;
}

/* Whole file as a NUL-terminated string, or NULL when it cannot be read. */
static char *read_all(const char *path, long *len)
{
    FILE *f = fopen(path, "rb");
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    *len = ftell(f);
    fseek(f, 0, SEEK_SET);
    char *buf = malloc(*len + 1);
    if (buf && fread(buf, 1, *len, f) != (size_t)*len) { free(buf); buf = NULL; }
    if (buf) buf[*len] = 0;
    fclose(f);
    return buf;
}

/* Bounds of s[0..n) with surrounding blanks removed. */
static void trim(const char **s, size_t *n)
{
    while (*n && isspace((unsigned char)**s)) { (*s)++; (*n)--; }
    while (*n && isspace((unsigned char)(*s)[*n - 1])) (*n)--;
}

/* Does line [s, s+n) say "[section]"? */
static int is_section(const char *s, size_t n, const char *name, int *any)
{
    trim(&s, &n);
    *any = n >= 2 && s[0] == '[' && s[n - 1] == ']';
    if (!*any) return 0;
    s++; n -= 2;
    trim(&s, &n);
    return strlen(name) == n && strncasecmp(s, name, n) == 0;
}

/* If line [s, s+n) is "key=value", give the value's bounds. */
static int is_key(const char *s, size_t n, const char *key, const char **val, size_t *vn)
{
    const char *eq = memchr(s, '=', n);
    if (!eq) return 0;
    const char *k = s;
    size_t kn = eq - s;
    trim(&k, &kn);
    if (strlen(key) != kn || strncasecmp(k, key, kn) != 0) return 0;
    *val = eq + 1;
    *vn = n - (eq + 1 - s);
    trim(val, vn);
    return 1;
}

int32_t GetPrivateProfileStringW(const char *app, const char *key, const char *def, char *ret, int32_t size,
                                 const char *file)
{
    if (!ret || size <= 0) return 0;
    const char *found = NULL;
    size_t fn = 0;
    long len = 0;
    char *path = unix_path(file);
    char *text = (app && key) ? read_all(path, &len) : NULL;
    free(path);
    int in_sec = 0, any;
    for (char *line = text; line && *line;) {
        char *end = strchr(line, '\n');
        size_t n = end ? (size_t)(end - line) : strlen(line);
        int here = is_section(line, n, app, &any);
        if (any) in_sec = here;
        else if (in_sec && is_key(line, n, key, &found, &fn)) break;
        line = end ? end + 1 : NULL;
    }
    if (!found || fn == 0) { found = def ? def : ""; fn = strlen(found); }
    if (fn > (size_t)size - 1) fn = size - 1;
    memcpy(ret, found, fn);
    ret[fn] = 0;
    free(text);
    int32_t chars = 0; /* characters, not UTF-8 continuation bytes */
    for (size_t i = 0; i < fn; i++)
        if (((unsigned char)ret[i] & 0xC0) != 0x80) chars++;
    return chars;
}

int32_t WritePrivateProfileStringW(const char *app, const char *key, const char *value, const char *file)
{
    if (!app || !key || !file) return 0;
    long len = 0;
    char *path = unix_path(file);
    char *text = read_all(path, &len);
    if (!text) { text = strdup(""); len = 0; }
    FILE *out = fopen(path, "wb");
    free(path);
    if (!out) { free(text); return 0; }
    if (!value) value = "";
    int in_sec = 0, seen_sec = 0, done = 0, any;
    const char *v;
    size_t vn;
    for (char *line = text; line && *line;) {
        char *end = strchr(line, '\n');
        size_t n = end ? (size_t)(end - line) : strlen(line); /* without the '\n' */
        size_t c = (n && line[n - 1] == '\r') ? n - 1 : n;   /* without the line ending */
        int here = is_section(line, c, app, &any);
        if (any) {
            if (in_sec && !done) { fprintf(out, "%s=%s\r\n", key, value); done = 1; }
            in_sec = here;
            seen_sec |= here;
        } else if (in_sec && !done && is_key(line, c, key, &v, &vn)) {
            /* keep "key = " as written, replace the value, keep the line ending */
            fprintf(out, "%.*s%s%.*s", (int)(v - line), line, value, (int)(n - c), line + c);
            if (end) fputc('\n', out);
            done = 1;
            line = end ? end + 1 : NULL;
            continue;
        }
        fwrite(line, 1, end ? n + 1 : n, out);
        line = end ? end + 1 : NULL;
    }
    if (!done) {
        if (len > 0 && text[len - 1] != '\n') fputs("\r\n", out);
        if (!seen_sec) fprintf(out, "[%s]\r\n", app);
        fprintf(out, "%s=%s\r\n", key, value);
    }
    free(text);
    return fclose(out) == 0;
}

uint32_t timeGetTime(void)
{
    struct timespec ts;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    return (uint32_t)((int64_t)ts.tv_sec * 1000 + ts.tv_nsec / 1000000);
}
