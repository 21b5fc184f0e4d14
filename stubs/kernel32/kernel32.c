/* Stand-in for the Windows API: the two INI functions of KERNEL32.DLL that comCls1 declares
 * (GetPrivateProfileStringA, WritePrivateProfileStringA), for Mono where no Windows DLL is
 * to be had. src/App.config maps KERNEL32.DLL to this library. Mono hands the "A" functions
 * UTF-8, so the file is UTF-8 text; section and key names are compared without case. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

/* The whole file as a string, or NULL when it can't be read. */
static char *read_file(const char *path)
{
    FILE *f = fopen(path, "rb");
    char *text;
    long size;
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    size = ftell(f);
    rewind(f);
    text = malloc(size + 1);
    size = (long)fread(text, 1, size, f);
    text[size] = '\0';
    fclose(f);
    return text;
}

static const char *skip_space(const char *s)
{
    while (*s == ' ' || *s == '\t') s++;
    return s;
}

/* Whether s to e, spaces around it aside, is name. */
static int same_name(const char *s, const char *e, const char *name)
{
    size_t n = strlen(name);
    s = skip_space(s);
    while (e > s && isspace((unsigned char)e[-1])) e--;
    return (size_t)(e - s) == n && strncasecmp(s, name, n) == 0;
}

/* 1 when line is a section header; *match then tells whether it names app. */
static int header(const char *line, const char *app, int *match)
{
    const char *s = skip_space(line), *e;
    if (*s != '[' || !(e = strchr(s, ']'))) return 0;
    *match = same_name(s + 1, e, app);
    return 1;
}

/* The value that line gives key, or NULL when it sets another key. */
static const char *value_of(const char *line, const char *key)
{
    const char *eq = strchr(line, '=');
    return eq && same_name(line, eq, key) ? skip_space(eq + 1) : NULL;
}

int GetPrivateProfileStringA(const char *app, const char *key, const char *def,
                             char *ret, int size, const char *file)
{
    char *text = read_file(file), *line, *next;
    const char *value = def ? def : "", *found;
    int in = 0, n;
    if (size <= 0) {
        free(text);
        return 0;
    }
    for (line = text; line; line = next) {
        if ((next = strchr(line, '\n'))) *next++ = '\0';
        if (!header(line, app, &in) && in && (found = value_of(line, key))) {
            value = found;
            break;
        }
    }
    n = (int)strlen(value);
    while (n > 0 && isspace((unsigned char)value[n - 1])) n--;
    if (n > size - 1) {
        n = size - 1;
        /* no UTF-8 sequence is cut in two */
        while (n > 0 && ((unsigned char)value[n] & 0xC0) == 0x80) n--;
    }
    memcpy(ret, value, n);
    ret[n] = '\0';
    free(text);
    return n;
}

/* Sets key in section app; a NULL key removes the section, a NULL str removes the key. */
int WritePrivateProfileStringA(const char *app, const char *key, const char *str, const char *file)
{
    char *text = read_file(file), *line, *next;
    int in = 0, was, found = 0, done = 0;
    FILE *out = fopen(file, "wb");
    if (!out) {
        free(text);
        return 0;
    }
    for (line = text; line && *line; line = next) {
        if ((next = strchr(line, '\n'))) *next++ = '\0';
        was = in;
        if (header(line, app, &in)) {
            if (was && key && str && !done) fprintf(out, "%s=%s\n", key, str);
            if (was) done = 1;
            if (in) found = 1;
            if (in && !key) continue;
        } else if (in && (!key || value_of(line, key))) {
            if (key && str && !done) fprintf(out, "%s=%s\n", key, str);
            done = 1;
            continue;
        }
        fprintf(out, "%s\n", line);
    }
    if (key && str && !done) {
        if (!found) fprintf(out, "[%s]\n", app);
        fprintf(out, "%s=%s\n", key, str);
    }
    fclose(out);
    free(text);
    return 1;
}
