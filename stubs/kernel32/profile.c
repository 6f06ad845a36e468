/*
 * Stand-in for two calls of Windows' kernel32.dll, GetPrivateProfileStringA and
 * WritePrivateProfileStringA, built as libkernel32.so for running CAP under Mono off Windows.
 *
 * Why: CAP's INI class (CAP/src/Configuration/DataConnection.vb) declares both with
 * `Declare ... Lib "kernel32"`, and there is no kernel32 on Linux (DllNotFoundException).
 * Mono looks for "kernel32" as libkernel32.so beside the calling assembly, so this library is
 * copied next to CAP.dll (see kernel32.targets).
 *
 * What it does, as Windows' profile API does for the calls CAP makes:
 * - Reads and writes real INI text files: "[Section]" headers, "key=value" lines, ";" comments.
 *   Section and key names match case-insensitively; names and values are trimmed of blanks, and a
 *   value enclosed in matching single or double quotes loses them when read.
 * - Get: a missing file, section or key gives the default (NULL means "", trailing blanks cut).
 *   A NULL section lists the section names, a NULL key the keys of the section, each ending in
 *   a NUL with one more NUL after the last. Too small a buffer: a string is cut and the return
 *   is nSize - 1, a list is cut and the return is nSize - 2.
 * - Write: a NULL key deletes the whole section, a NULL value deletes the key; otherwise the key
 *   is set (added at the end of its section, the section added at the end of the file, the file
 *   created when missing). Other lines, comments and the file's line ends are kept.
 * - Paths: backslashes are separators (the INI class builds DataPath & "\CAP.INI").
 *
 * Calling convention and marshalling: on x86-64 and arm64 Linux there is one C convention, which
 * Mono uses for Declare's Winapi. The VB compiler passes each ByVal String of a Declare by
 * reference as VBByRefStr: Mono hands over a NUL-terminated copy in the "ANSI" encoding (UTF-8 on
 * Linux), Nothing as NULL, and afterwards copies the buffer back at the string's length, NULs
 * inside included, so the lists reach the caller whole. (Mono 6.8 then throws
 * NullReferenceException for an argument that was Nothing, after this code has run.) The Declare
 * gives WritePrivateProfileString's result as Long (64 bits), so it is returned as int64_t here.
 */
#define _GNU_SOURCE
#include <errno.h>
#include <limits.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

#define EXPORT __attribute__((visibility("default")))

/* ---- paths ---- */

/* Backslashes become slashes: what MONO_IOMAP=all does for the File.Exists the INI class calls
 * first (Mono 6.8 maps separators only, neither case nor drive letters). 0 for NULL or "". */
static int to_path(const char *in, char *out, size_t outsz)
{
    size_t n = in ? strlen(in) : 0;
    if (n == 0 || n >= outsz)
        return 0;
    for (size_t i = 0; i <= n; i++)
        out[i] = in[i] == '\\' ? '/' : in[i];
    return 1;
}

/* ---- reading a file into lines ---- */

typedef struct {
    char *text;    /* the whole file; lines point into it */
    char **lines;  /* each without its line end */
    size_t count;
    const char *eol;   /* the file's line end, CRLF (as Windows writes) for a new file */
    int ends_in_eol;   /* whether the last line had one */
} IniFile;

static void ini_free(IniFile *f)
{
    free(f->text);
    free(f->lines);
    memset(f, 0, sizeof *f);
}

static void ini_empty(IniFile *f)
{
    memset(f, 0, sizeof *f);
    f->eol = "\r\n";
}

/* 1: read; 0: no such file; -1: not readable (f is empty unless 1). */
static int ini_load(const char *path, IniFile *f)
{
    ini_empty(f);
    FILE *fp = fopen(path, "rb");
    if (!fp)
        return errno == ENOENT ? 0 : -1;
    size_t cap = 4096, len = 0, r;
    char *t = malloc(cap);
    while (t && (r = fread(t + len, 1, cap - len - 1, fp)) > 0) {
        len += r;
        if (len + 1 >= cap) {
            char *nt = realloc(t, cap *= 2);
            if (!nt)
                free(t);
            t = nt;
        }
    }
    int bad = ferror(fp);
    fclose(fp);
    size_t maxlines = 1;
    for (size_t i = 0; t && i < len; i++)
        maxlines += t[i] == '\n';
    char **lines = t && !bad ? malloc(maxlines * sizeof *lines) : NULL;
    if (!lines) {
        free(t);
        return -1;
    }
    t[len] = 0;
    f->text = t;
    f->lines = lines;
    if (len > 0 && !strstr(t, "\r\n"))
        f->eol = "\n";
    f->ends_in_eol = len > 0 && t[len - 1] == '\n';
    for (char *s = t; s < t + len;) {
        char *e = memchr(s, '\n', (size_t)(t + len - s));
        char *next = e ? e + 1 : t + len;
        if (!e)
            e = t + len;
        if (e > s && e[-1] == '\r')
            e--;
        *e = 0;
        f->lines[f->count++] = s;
        s = next;
    }
    return 1;
}

static int blank_line(const char *s)
{
    return s[strspn(s, " \t")] == 0;
}

/* ---- parsing one line ---- */

enum { L_OTHER, L_SECTION, L_KEY };

typedef struct {
    const char *name;
    size_t nlen;
    const char *value;
    size_t vlen;
} Parsed;

static int is_blank(char c) { return c == ' ' || c == '\t' || c == '\r' || c == '\n' || c == '\f' || c == '\v'; }

static void trim(const char **s, size_t *len)
{
    while (*len && is_blank(**s)) {
        (*s)++;
        (*len)--;
    }
    while (*len && is_blank((*s)[*len - 1]))
        (*len)--;
}

static int parse_line(const char *line, Parsed *p)
{
    const char *s = line;
    size_t len = strlen(s);
    trim(&s, &len);
    if (len == 0 || *s == ';')
        return L_OTHER;
    if (*s == '[') {
        const char *close = memchr(s, ']', len);
        p->name = s + 1;
        p->nlen = close ? (size_t)(close - s - 1) : len - 1;
        trim(&p->name, &p->nlen);
        return L_SECTION;
    }
    const char *eq = memchr(s, '=', len);
    p->name = s;
    p->nlen = eq ? (size_t)(eq - s) : len;
    trim(&p->name, &p->nlen);
    if (eq) {
        p->value = eq + 1;
        p->vlen = len - (size_t)(eq + 1 - s);
        trim(&p->value, &p->vlen);
        if (p->vlen >= 2 && (p->value[0] == '"' || p->value[0] == '\'') && p->value[p->vlen - 1] == p->value[0]) {
            p->value++;
            p->vlen -= 2;
        }
    } else {
        p->value = "";
        p->vlen = 0;
    }
    return L_KEY;
}

static int name_is(const Parsed *p, const char *want)
{
    const char *w = want;
    size_t wl = strlen(want);
    trim(&w, &wl);
    return p->nlen == wl && strncasecmp(p->name, w, wl) == 0;
}

/* Line range [*first, *end) of the section's entries (after its header); 0 when absent. */
static int find_section(const IniFile *f, const char *section, size_t *header, size_t *end)
{
    Parsed p;
    for (size_t i = 0; i < f->count; i++) {
        if (parse_line(f->lines[i], &p) == L_SECTION && name_is(&p, section)) {
            size_t j = i + 1;
            while (j < f->count && parse_line(f->lines[j], &p) != L_SECTION)
                j++;
            *header = i;
            *end = j;
            return 1;
        }
    }
    return 0;
}

static long find_key(const IniFile *f, size_t from, size_t end, const char *key, Parsed *out)
{
    for (size_t i = from; i < end; i++)
        if (parse_line(f->lines[i], out) == L_KEY && name_is(out, key))
            return (long)i;
    return -1;
}

/* ---- filling the caller's buffer ---- */

static uint32_t put_string(char *ret, uint32_t size, const char *s, size_t len)
{
    if (len >= size)
        len = size - 1;
    memcpy(ret, s, len);
    ret[len] = 0;
    return (uint32_t)len;
}

typedef struct {
    char *ret;
    uint32_t size, pos;
    int full;
} List;

static void list_add(List *l, const char *s, size_t len)
{
    if (l->full)
        return;
    if (l->size < 2) {
        l->full = 1;
        return;
    }
    if ((size_t)l->pos + len + 2 > l->size) {
        /* The last string is cut and followed by two NULs; the result is nSize - 2. */
        size_t room = l->size - 2 - l->pos;
        memcpy(l->ret + l->pos, s, room);
        l->pos = l->size - 2;
        l->full = 1;
        return;
    }
    memcpy(l->ret + l->pos, s, len);
    l->pos += (uint32_t)len;
    l->ret[l->pos++] = 0;
}

static uint32_t list_end(List *l)
{
    if (l->size == 1) {
        l->ret[0] = 0;
        return 0;
    }
    l->ret[l->pos] = 0;
    if (l->pos + 1 < l->size)
        l->ret[l->pos + 1] = 0;
    return l->pos;
}

static int seen_before(const IniFile *f, size_t upto, int kind, const Parsed *p, size_t from)
{
    Parsed q;
    for (size_t i = from; i < upto; i++)
        if (parse_line(f->lines[i], &q) == kind && q.nlen == p->nlen && strncasecmp(q.name, p->name, p->nlen) == 0)
            return 1;
    return 0;
}

EXPORT uint32_t GetPrivateProfileStringA(const char *lpAppName, const char *lpKeyName, const char *lpDefault,
                                         char *lpReturnedString, uint32_t nSize, const char *lpFileName)
{
    if (!lpReturnedString || nSize == 0)
        return 0;

    char path[PATH_MAX];
    IniFile f;
    if (!to_path(lpFileName, path, sizeof path))
        ini_empty(&f);
    else
        ini_load(path, &f);

    uint32_t n;
    Parsed p;
    if (!lpAppName || !lpKeyName) {
        List l = {lpReturnedString, nSize, 0, 0};
        size_t from = 0, end = f.count, header;
        if (!lpAppName) {
            for (size_t i = 0; i < f.count; i++)
                if (parse_line(f.lines[i], &p) == L_SECTION && !seen_before(&f, i, L_SECTION, &p, 0))
                    list_add(&l, p.name, p.nlen);
        } else if (find_section(&f, lpAppName, &header, &end)) {
            from = header + 1;
            for (size_t i = from; i < end; i++)
                if (parse_line(f.lines[i], &p) == L_KEY && !seen_before(&f, i, L_KEY, &p, from))
                    list_add(&l, p.name, p.nlen);
        }
        n = list_end(&l);
    } else {
        size_t header, end;
        if (find_section(&f, lpAppName, &header, &end) && find_key(&f, header + 1, end, lpKeyName, &p) >= 0) {
            n = put_string(lpReturnedString, nSize, p.value, p.vlen);
        } else {
            const char *d = lpDefault ? lpDefault : "";
            size_t dl = strlen(d);
            while (dl && d[dl - 1] == ' ')
                dl--;
            n = put_string(lpReturnedString, nSize, d, dl);
        }
    }
    ini_free(&f);
    return n;
}

/* ---- writing ---- */

/* Rewrites the file without lines [skip_from, skip_to) and with up to two lines put before line
 * insert_at (f->count: at the end). */
static int ini_save(const char *path, const IniFile *f, size_t skip_from, size_t skip_to,
                    size_t insert_at, const char *insert1, const char *insert2)
{
    FILE *fp = fopen(path, "wb");
    if (!fp)
        return 0;
    for (size_t i = 0; i <= f->count; i++) {
        if (i == insert_at) {
            fprintf(fp, "%s%s", insert1, f->eol);
            if (insert2)
                fprintf(fp, "%s%s", insert2, f->eol);
        }
        if (i < f->count && (i < skip_from || i >= skip_to)) {
            /* A last line without a line end keeps none, unless something follows it. */
            int last = (i + 1 == f->count);
            fputs(f->lines[i], fp);
            if (!last || insert_at == f->count || f->ends_in_eol)
                fputs(f->eol, fp);
        }
    }
    int ok = !ferror(fp);
    return fclose(fp) == 0 && ok;
}

EXPORT int64_t WritePrivateProfileStringA(const char *lpAppName, const char *lpKeyName, const char *lpString,
                                          const char *lpFileName)
{
    char path[PATH_MAX];
    if (!lpAppName)
        return !lpKeyName && !lpString; /* all NULL: flush the (absent) cache */
    if (!to_path(lpFileName, path, sizeof path))
        return 0;

    IniFile f;
    if (ini_load(path, &f) < 0)
        return 0; /* never overwrite a file that could not be read */
    size_t header, end, none = (size_t)-1;
    int have = find_section(&f, lpAppName, &header, &end);
    int ok = 1;

    if (!lpKeyName) {
        /* Delete the section with all its lines. */
        if (have)
            ok = ini_save(path, &f, header, end, none, NULL, NULL);
    } else if (!lpString) {
        /* Delete the key. */
        Parsed p;
        long at = have ? find_key(&f, header + 1, end, lpKeyName, &p) : -1;
        if (at >= 0)
            ok = ini_save(path, &f, (size_t)at, (size_t)at + 1, none, NULL, NULL);
    } else {
        Parsed p;
        long at = have ? find_key(&f, header + 1, end, lpKeyName, &p) : -1;
        char *line = NULL;
        if (at >= 0) {
            /* Replace the value, keeping the key's spelling in the file. */
            if (asprintf(&line, "%.*s=%s", (int)p.nlen, p.name, lpString) < 0)
                line = NULL;
            ok = line && ini_save(path, &f, (size_t)at, (size_t)at + 1, (size_t)at, line, NULL);
        } else if (asprintf(&line, "%s=%s", lpKeyName, lpString) < 0) {
            line = NULL;
            ok = 0;
        } else if (have) {
            /* Add after the section's last non-blank line. */
            size_t pos = end;
            while (pos > header + 1 && blank_line(f.lines[pos - 1]))
                pos--;
            ok = ini_save(path, &f, none, none, pos, line, NULL);
        } else {
            char *head = NULL;
            if (asprintf(&head, "[%s]", lpAppName) < 0)
                head = NULL;
            ok = head && ini_save(path, &f, none, none, f.count, head, line);
            free(head);
        }
        free(line);
    }
    ini_free(&f);
    return ok ? 1 : 0;
}
