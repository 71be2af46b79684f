/* Stand-in for the Windows kernel32.dll (built as libkernel32.so, found by Mono beside the program).
 * Only what the code calls:
 *   GetPrivateProfileStringW, WritePrivateProfileStringW - INI files whose text is Shift-JIS (code page 932).
 *     Section and key names match without case; the first matching section counts. A missing key gives the
 *     default (trailing blanks cut); a value loses its surrounding blanks and one pair of enclosing quotes
 *     ("..." or '...'); the return is the number of UTF-16 characters copied (at most nSize - 1).
 *     A write replaces the first matching key ("Name=Value"), or adds it after the section's last line, or
 *     appends the section; a missing file is made. A NULL key deletes the section, a NULL value the key.
 *     A NULL section or key on read (the listing forms) is not supported: empty result, 0.
 *   Sleep, GetTickCount (milliseconds of CLOCK_MONOTONIC).
 * File names may use "\" as the code joins paths that way; it is read as "/". */
#include <errno.h>
#include <iconv.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <time.h>

/* Converts n bytes from code set 'from' to 'to'; what does not convert becomes '?'. The result ends in four
 * zero bytes and is freed by the caller; *outlen gets its length. */
static char *conv(const char *to, const char *from, const char *s, size_t n, size_t *outlen)
{
    int wide_in = !strcmp(from, "UTF-16LE"), wide_out = !strcmp(to, "UTF-16LE");
    size_t cap = n * 4 + 8, il = n, ol = cap - 4;
    char *o = calloc(cap, 1), *op = o, *ip = (char *)s;
    iconv_t cd = iconv_open(to, from);
    while (il && iconv(cd, &ip, &il, &op, &ol) == (size_t)-1 && errno != E2BIG) {
        size_t skip = wide_in ? 2 : 1;
        if (skip > il) skip = il;
        ip += skip, il -= skip;
        if (!strcmp(from, "UTF-8"))
            while (il && (*ip & 0xC0) == 0x80) ip++, il--;
        *op++ = '?', ol--;
        if (wide_out) *op++ = 0, ol--;
    }
    iconv_close(cd);
    *outlen = op - o;
    return o;
}

static size_t wlen(const uint16_t *s) { size_t n = 0; while (s[n]) n++; return n; }

static char *w2u(const uint16_t *s)   /* UTF-16 -> UTF-8, NULL stays NULL */
{
    size_t n;
    return s ? conv("UTF-8", "UTF-16LE", (const char *)s, wlen(s) * 2, &n) : NULL;
}

static char *path_of(const uint16_t *s)
{
    char *p = w2u(s), *c;
    for (c = p; c && *c; c++) if (*c == '\\') *c = '/';
    return p;
}

/* The file's text as UTF-8, each line ending in a newline; "" when there is no file. */
static char *read_ini(const char *path)
{
    FILE *f = fopen(path, "rb");
    char *raw = NULL, *t;
    size_t n = 0, m;
    if (f) {
        fseek(f, 0, SEEK_END);
        n = ftell(f);
        rewind(f);
        raw = malloc(n + 1);
        n = fread(raw, 1, n, f);
        fclose(f);
    }
    t = conv("UTF-8", "CP932", raw ? raw : "", n, &m);
    free(raw);
    if (m && t[m - 1] != '\n') strcpy(t + m, "\r\n");   /* conv leaves 4 spare bytes */
    return t;
}

static void trim(const char **b, const char **e)
{
    while (*b < *e && strchr(" \t\r\n", **b)) (*b)++;
    while (*e > *b && strchr(" \t\r\n", (*e)[-1])) (*e)--;
}

static int same(const char *b, const char *e, const char *name)
{
    return name && (size_t)(e - b) == strlen(name) && !strncasecmp(b, name, e - b);
}

/* A "[name]" line: does it name section app? */
static int is_section(const char *b, const char *e, const char *app)
{
    const char *c = memchr(b, ']', e - b);
    b++;
    if (c) e = c;
    trim(&b, &e);
    return same(b, e, app);
}

/* A "name=value" line naming the key: gives its '=' (else NULL) and puts the end of the name in *ne. */
static const char *is_key(const char *b, const char *e, const char *key, const char **ne)
{
    const char *eq = memchr(b, '=', e - b);
    if (!eq) return NULL;
    *ne = eq;
    trim(&b, ne);
    return same(b, *ne, key) ? eq : NULL;
}

static size_t line_len(const char *p) { const char *nl = strchr(p, '\n'); return nl ? (size_t)(nl - p + 1) : strlen(p); }

int GetPrivateProfileStringW(const uint16_t *app, const uint16_t *key, const uint16_t *def,
                             uint16_t *ret, int size, const uint16_t *file)
{
    char *a = w2u(app), *k = w2u(key), *path = path_of(file), *text = NULL, *w = NULL, *p;
    const char *vb = NULL, *ve = NULL, *eq, *ne;
    size_t n = 0, wn = 0;
    int in = 0;
    if (!ret || size <= 0) goto out;
    ret[0] = 0;
    if (!a || !k || !path) goto out;
    text = read_ini(path);
    for (p = text; *p && !vb; p += line_len(p)) {
        const char *b = p, *e = p + line_len(p);
        trim(&b, &e);
        if (b < e && *b == '[') {
            if (in) break;
            in = is_section(b, e, a);
        } else if (in && (eq = is_key(b, e, k, &ne))) {
            vb = eq + 1, ve = e;
            trim(&vb, &ve);
            if (ve - vb >= 2 && (*vb == '"' || *vb == '\'') && ve[-1] == *vb) vb++, ve--;
        }
    }
    if (vb) {
        w = conv("UTF-16LE", "UTF-8", vb, ve - vb, &wn);
        wn /= 2;
    } else if (def) {
        for (wn = wlen(def); wn && def[wn - 1] == ' '; wn--) ;
    }
    n = wn < (size_t)size - 1 ? wn : (size_t)size - 1;
    if (n && n < wn && ((vb ? ((uint16_t *)w)[n - 1] : def[n - 1]) & 0xFC00) == 0xD800) n--;   /* keep pairs whole */
    memcpy(ret, vb ? (uint16_t *)w : def, n * 2);
    ret[n] = 0;
out:
    free(a), free(k), free(path), free(text), free(w);
    return (int)n;
}

/* Puts "k=v" and a line break into o (n bytes long) at offset at; gives the new length. */
static size_t insert(char *o, size_t n, size_t at, const char *k, const char *v)
{
    size_t kl = strlen(k), vl = strlen(v), l = kl + vl + 3;
    memmove(o + at + l, o + at, n - at);
    memcpy(o + at, k, kl);
    o[at + kl] = '=';
    memcpy(o + at + kl + 1, v, vl);
    memcpy(o + at + l - 2, "\r\n", 2);
    return n + l;
}

int WritePrivateProfileStringW(const uint16_t *app, const uint16_t *key, const uint16_t *val, const uint16_t *file)
{
    char *a = w2u(app), *k = w2u(key), *v = w2u(val), *path = path_of(file), *text, *o, *p, *sj;
    const char *ne;
    size_t n = 0, ins = 0, sn;
    int in = 0, seen = 0, done = 0, changed = 0, ok = 1;
    FILE *f;
    if (!a || !path) { free(a), free(k), free(v), free(path); return 0; }
    text = read_ini(path);
    o = malloc(strlen(text) + 2 * (strlen(a) + (k ? strlen(k) : 0) + (v ? strlen(v) : 0)) + 64);
    for (p = text; *p; p += line_len(p)) {
        size_t len = line_len(p);
        const char *b = p, *e = p + len;
        int hdr;
        trim(&b, &e);
        hdr = b < e && *b == '[';
        if (hdr && in && k && v && !done) n = insert(o, n, ins, k, v), done = changed = 1;
        if (hdr) in = 0;
        if (hdr && !seen && is_section(b, e, a)) in = seen = 1;
        if (in && !k) { changed = 1; continue; }                 /* deleting the section */
        if (in && !hdr && !done && is_key(b, e, k, &ne)) {
            done = changed = 1;
            if (v) n += sprintf(o + n, "%.*s=%s\r\n", (int)(ne - b), b, v);
            continue;
        }
        memcpy(o + n, p, len);
        n += len;
        if (in && b < e) ins = n;
    }
    if (in && k && v && !done) n = insert(o, n, ins, k, v), changed = 1;
    if (!seen && k && v) { n += sprintf(o + n, "[%s]\r\n%s=%s\r\n", a, k, v); changed = 1; }
    if (changed) {
        sj = conv("CP932", "UTF-8", o, n, &sn);
        f = fopen(path, "wb");
        ok = f && fwrite(sj, 1, sn, f) == sn;
        if (f && fclose(f)) ok = 0;
        free(sj);
    }
    free(a), free(k), free(v), free(path), free(text), free(o);
    return ok;
}

void Sleep(int ms)
{
    struct timespec t = { ms / 1000, (ms % 1000) * 1000000L };
    if (ms >= 0) nanosleep(&t, NULL);
}

int GetTickCount(void)
{
    struct timespec t;
    clock_gettime(CLOCK_MONOTONIC, &t);
    return (int)(uint32_t)(t.tv_sec * 1000ULL + t.tv_nsec / 1000000);
}
