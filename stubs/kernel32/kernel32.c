/*
 * Stand-in for Windows' private-profile (ini) API of KERNEL32.DLL, which the programs call through
 * `Declare ... Lib "KERNEL32.DLL"` / DllImport. Mono on Linux has no kernel32; each program's
 * App.config maps KERNEL32.DLL to this library (libkernel32ini.so, built by the build beside the exe).
 *
 * Windows' semantics: sections and keys compared without regard to case, the first match wins,
 * values trimmed (one pair of surrounding quotes dropped), the default used for a missing key,
 * results cut to fit the caller's buffer; writing creates the file, section and key, a NULL value
 * deletes the key and a NULL key deletes the section. Paths with '\' are mapped to '/'.
 * Mono passes UTF-8 strings; the files are kept in Shift_JIS (CP932) as on a Japanese Windows.
 */
#include <ctype.h>
#include <iconv.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

static char *convert(const char *from, const char *to, const char *in, size_t len)
{
    iconv_t cd = iconv_open(to, from);
    size_t outsize = len * 4 + 1, outleft = outsize;
    char *out = calloc(outsize, 1), *op = out, *ip = (char *)in;
    size_t inleft = len;
    if (cd == (iconv_t)-1) {
        memcpy(out, in, len);
        return out;
    }
    if (iconv(cd, &ip, &inleft, &op, &outleft) == (size_t)-1) {
        /* not valid in the source encoding: keep the bytes as they are */
        memcpy(out, in, len);
        out[len] = 0;
    } else {
        *op = 0;
    }
    iconv_close(cd);
    return out;
}

static char *unix_path(const char *path)
{
    char *p = strdup(path), *c;
    for (c = p; *c; c++)
        if (*c == '\\')
            *c = '/';
    return p;
}

/* The file as UTF-8 text, or NULL when it cannot be read. */
static char *read_ini(const char *path)
{
    char *name = unix_path(path), *raw, *text;
    FILE *f = fopen(name, "rb");
    long len;
    free(name);
    if (!f)
        return NULL;
    fseek(f, 0, SEEK_END);
    len = ftell(f);
    fseek(f, 0, SEEK_SET);
    raw = calloc(len + 1, 1);
    len = (long)fread(raw, 1, len, f);
    fclose(f);
    text = convert("CP932", "UTF-8", raw, len);
    free(raw);
    return text;
}

static int write_ini(const char *path, const char *text)
{
    char *name = unix_path(path), *raw = convert("UTF-8", "CP932", text, strlen(text));
    FILE *f = fopen(name, "wb");
    free(name);
    if (!f) {
        free(raw);
        return 0;
    }
    fputs(raw, f);
    fclose(f);
    free(raw);
    return 1;
}

/* Splits the text into lines; returns their count, lines[] point into the (modified) text. */
static int split_lines(char *text, char ***lines)
{
    int n = 0, cap = 64;
    char *p = text;
    *lines = malloc(sizeof(char *) * cap);
    while (p && *p) {
        char *end = strchr(p, '\n');
        if (n == cap)
            *lines = realloc(*lines, sizeof(char *) * (cap *= 2));
        (*lines)[n++] = p;
        if (end) {
            if (end > p && end[-1] == '\r')
                end[-1] = 0;
            *end = 0;
            p = end + 1;
        } else {
            p = NULL;
        }
    }
    return n;
}

static char *trim(char *s)
{
    char *e;
    while (*s && isspace((unsigned char)*s))
        s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1]))
        *--e = 0;
    return s;
}

/* If the line is a section header, returns its name (in place), else NULL. */
static char *section_name(char *line)
{
    char *s = trim(line), *e;
    if (*s != '[')
        return NULL;
    e = strchr(s, ']');
    if (e)
        *e = 0;
    return trim(s + 1);
}

/* If the line is "key=value", splits it; returns the key, *value set. */
static char *key_value(char *line, char **value)
{
    char *eq = strchr(line, '=');
    if (!eq)
        return NULL;
    *eq = 0;
    *value = trim(eq + 1);
    return trim(line);
}

/* Looks up app/key; returns a malloc'd value or NULL. */
static char *lookup(const char *app, const char *key, const char *file)
{
    char *text = read_ini(file), **lines, *found = NULL;
    int n, i, in = 0;
    if (!text)
        return NULL;
    n = split_lines(text, &lines);
    for (i = 0; i < n && !found; i++) {
        char *sec, *val, *k, *line = lines[i];
        if (*trim(line) == ';')
            continue;
        if ((sec = section_name(line)) != NULL) {
            if (in)
                break;
            in = strcasecmp(sec, app) == 0;
        } else if (in && (k = key_value(line, &val)) != NULL && strcasecmp(k, key) == 0) {
            size_t len = strlen(val);
            if (len >= 2 && (val[0] == '"' || val[0] == '\'') && val[len - 1] == val[0]) {
                val[len - 1] = 0;
                val++;
            }
            found = strdup(val);
        }
    }
    free(lines);
    free(text);
    return found;
}

/* Copies whole UTF-8 characters into at most size - 1 bytes: Mono hands over a buffer of nSize + 1
   bytes for a StringBuilder of nSize characters, so Japanese text is cut sooner than on Windows.
   Returns the count of characters copied. */
static int copy_out(const char *src, char *buf, int size)
{
    int chars = 0;
    const char *p = src, *q;
    if (!buf || size <= 0)
        return 0;
    while (*p) {
        q = p + 1;
        while ((*q & 0xC0) == 0x80)
            q++;
        if (q - src > size - 1)
            break;
        p = q;
        chars++;
    }
    memcpy(buf, src, p - src);
    buf[p - src] = 0;
    return chars;
}

int GetPrivateProfileString(const char *app, const char *key, const char *def, char *buf, int size,
                            const char *file)
{
    char *val = (app && key && file) ? lookup(app, key, file) : NULL;
    int n;
    if (!val) {
        char *d = strdup(def ? def : "");
        n = copy_out(trim(d), buf, size);
        free(d);
        return n;
    }
    n = copy_out(val, buf, size);
    free(val);
    return n;
}

int GetPrivateProfileInt(const char *app, const char *key, int def, const char *file)
{
    char *val = (app && key && file) ? lookup(app, key, file) : NULL;
    int n;
    if (!val)
        return def;
    n = (int)strtol(val, NULL, 10);
    free(val);
    return n;
}

int WritePrivateProfileString(const char *app, const char *key, const char *value, const char *file)
{
    char *text, **lines, *out;
    int n, i, in = 0, done = 0, sec_seen = 0, ok;
    size_t cap, len = 0;
    if (!app || !file)
        return 0;
    text = read_ini(file);
    if (!text)
        text = strdup("");
    n = split_lines(text, &lines);
    cap = strlen(app) + (key ? strlen(key) : 0) + (value ? strlen(value) : 0) + 16;
    for (i = 0; i < n; i++)
        cap += strlen(lines[i]) + 2;
    out = calloc(cap, 1);
    for (i = 0; i < n; i++) {
        char copy[4096], *sec, *k, *val;
        int keep = 1;
        snprintf(copy, sizeof copy, "%s", lines[i]);
        if ((sec = section_name(copy)) != NULL) {
            if (in && !done && key && value) {
                len += sprintf(out + len, "%s=%s\r\n", key, value);
                done = 1;
            }
            in = strcasecmp(sec, app) == 0 && !sec_seen;
            if (in)
                sec_seen = 1;
            if (in && !key)
                keep = 0;
        } else if (in) {
            if (!key)
                keep = 0;
            else if (*trim(copy) != ';' && (k = key_value(copy, &val)) != NULL &&
                     strcasecmp(k, key) == 0 && !done) {
                if (value)
                    len += sprintf(out + len, "%s=%s\r\n", key, value);
                done = 1;
                keep = 0;
            }
        }
        if (keep)
            len += sprintf(out + len, "%s\r\n", lines[i]);
    }
    if (!done && key && value) {
        if (!sec_seen)
            len += sprintf(out + len, "[%s]\r\n", app);
        len += sprintf(out + len, "%s=%s\r\n", key, value);
    }
    ok = write_ini(file, out);
    free(out);
    free(lines);
    free(text);
    return ok;
}
