/* Stand-in for the two INI functions of Windows' kernel32 that modINI declares, so that the helper
 * reads and writes setup.ini under Mono. Mono hands the strings over as UTF-8 char *, and a '\' in
 * a file name is taken as a folder separator, as Windows does.
 * Build: gcc -shared -fPIC -o stubs/libkernel32.so stubs/kernel32.c */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

/* Reads the whole file into a new buffer; NULL when it cannot be opened. */
static char *load(const char *name, char *path, long *len)
{
    FILE *f;
    char *buf, *p;

    snprintf(path, 4096, "%s", name);
    for (p = path; *p; p++)
        if (*p == '\\')
            *p = '/';
    *len = 0;
    f = fopen(path, "rb");
    if (!f)
        return NULL;
    fseek(f, 0, SEEK_END);
    *len = ftell(f);
    rewind(f);
    buf = malloc(*len + 1);
    *len = fread(buf, 1, *len, f);
    buf[*len] = 0;
    fclose(f);
    return buf;
}

static void trim(const char **s, const char **e)
{
    while (*s < *e && isspace((unsigned char)**s))
        (*s)++;
    while (*e > *s && isspace((unsigned char)(*e)[-1]))
        (*e)--;
}

static int same(const char *s, const char *e, const char *name)
{
    size_t n = strlen(name);
    return (size_t)(e - s) == n && strncasecmp(s, name, n) == 0;
}

/* Looks for key in section. Found: returns 1, the value in [*vs, *ve) and the key's line, trimmed,
 * in [*ls, *le). *end is where a new key of the section goes, -1 when there is no such section. */
static int find(const char *buf, long len, const char *sec, const char *key, const char **vs,
                const char **ve, const char **ls, const char **le, long *end)
{
    const char *p = buf, *stop = buf + len;
    int in = 0;

    *end = -1;
    while (p < stop) {
        const char *nl = memchr(p, '\n', stop - p);
        const char *next = nl ? nl + 1 : stop;
        const char *s = p, *e = nl ? nl : stop;

        trim(&s, &e);
        if (s < e && *s == '[') {
            const char *ns = s + 1, *ne = memchr(s, ']', e - s);

            if (!ne)
                ne = e;
            trim(&ns, &ne);
            in = same(ns, ne, sec);
            if (in)
                *end = next - buf;
        } else if (in && s < e) {
            const char *ks = s, *ke = memchr(s, '=', e - s);

            if (ke) {
                *vs = ke + 1;
                *ve = e;
                trim(&ks, &ke);
                if (same(ks, ke, key)) {
                    trim(vs, ve);
                    *ls = s;
                    *le = e;
                    return 1;
                }
            }
            *end = next - buf;
        }
        p = next;
    }
    return 0;
}

int GetPrivateProfileStringW(const char *sec, const char *key, const char *def, char *out,
                             int size, const char *file)
{
    char path[4096];
    long len, end, n;
    const char *vs, *ve, *ls, *le;
    char *buf = load(file, path, &len);

    if (!buf || !find(buf, len, sec, key, &vs, &ve, &ls, &le, &end)) {
        vs = def;
        ve = def + strlen(def);
    }
    n = ve - vs;
    if (n > size - 1)
        n = size - 1;
    memcpy(out, vs, n);
    out[n] = 0;
    free(buf);
    return n;
}

int WritePrivateProfileStringW(const char *sec, const char *key, const char *val, const char *file)
{
    char path[4096];
    long len, end, at, cut;
    const char *vs, *ve, *ls, *le;
    char *buf = load(file, path, &len);
    int found;
    FILE *f = fopen(path, "wb");

    if (!buf)
        buf = calloc(1, 1);
    found = find(buf, len, sec, key, &vs, &ve, &ls, &le, &end);
    if (!f) {
        free(buf);
        return 0;
    }
    at = found ? ls - buf : end >= 0 ? end : len;
    cut = found ? le - buf : at;
    fwrite(buf, 1, at, f);
    if (!found && at > 0 && buf[at - 1] != '\n')
        fputs("\r\n", f);
    if (end < 0)
        fprintf(f, "[%s]\r\n", sec);
    fprintf(f, found ? "%s=%s" : "%s=%s\r\n", key, val);
    fwrite(buf + cut, 1, len - cut, f);
    free(buf);
    return fclose(f) == 0;
}
