/*
 * Stand-in for what the program asks of Windows, preloaded into Mono (LD_PRELOAD):
 *  - the profile API of kernel32.dll that claIniFile1_1 declares (GetPrivateProfileStringA,
 *    WritePrivateProfileStringA). Debian's Mono maps kernel32.dll to the symbols already in the
 *    process, so these are found. They do real INI work: sections and keys match without regard
 *    to case, a backslash in the file name is a path separator, writing creates the file, the
 *    section or the key, or replaces the value, and the flush call (all three names null) does
 *    nothing, as nothing is cached.
 *  - an ioctl wrapper for the serial link: a pseudo-terminal that plays the identifier reader
 *    refuses the modem-line requests (TIOCMGET, TIOCMSET, TIOCMBIS, TIOCMBIC) with ENOTTY, which
 *    Mono's SerialPort makes when it opens the port; the wrapper answers them instead.
 */
#define _GNU_SOURCE
#include <ctype.h>
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/ioctl.h>

/* Opens the file, a backslash in its name taken as a path separator. */
static FILE *open_file(const char *name, const char *mode)
{
    char *path = strdup(name), *p;
    FILE *f;

    for (p = path; *p; p++)
        if (*p == '\\')
            *p = '/';
    f = fopen(path, mode);
    free(path);
    return f;
}

/* The file's text, or an empty text when it can't be read. */
static char *read_file(const char *name)
{
    FILE *f = open_file(name, "rb");
    char *text;
    long size;

    if (!f)
        return calloc(1, 1);
    fseek(f, 0, SEEK_END);
    size = ftell(f);
    fseek(f, 0, SEEK_SET);
    text = calloc(1, size + 1);
    if (fread(text, 1, size, f) != (size_t)size)
        text[0] = 0;
    fclose(f);
    return text;
}

/* The part of [start, end) without white space at either end. */
static void trim(const char **start, const char **end)
{
    while (*start < *end && isspace((unsigned char)**start))
        (*start)++;
    while (*end > *start && isspace((unsigned char)(*end)[-1]))
        (*end)--;
}

static int same(const char *start, const char *end, const char *name)
{
    return strlen(name) == (size_t)(end - start) && strncasecmp(start, name, end - start) == 0;
}

/*
 * Finds the key's line in the section. *line and *next bound the key's line; where the key is
 * missing, *line and *next are where a new line goes (the section's end, or the text's end when
 * the section is missing too). Returns 2 when the key is found, 1 when only the section is, else 0.
 */
static int find(const char *text, const char *section, const char *key,
                const char **line, const char **next, const char **value, const char **value_end)
{
    const char *p = text, *e, *s, *eq;
    int in_section = 0, found_section = 0;

    *line = *next = text + strlen(text);
    for (; *p; p = e) {
        e = strchr(p, '\n');
        e = e ? e + 1 : p + strlen(p);
        s = p;
        eq = e;
        trim(&s, &eq);
        if (s < eq && *s == '[') {
            if (in_section)
                break;
            s++;
            if (eq[-1] == ']')
                eq--;
            trim(&s, &eq);
            in_section = same(s, eq, section);
            if (in_section) {
                found_section = 1;
                *line = *next = e;
            }
            continue;
        }
        if (!in_section)
            continue;
        if (s < eq)
            *line = *next = e;
        eq = memchr(s, '=', eq - s);
        if (eq) {
            const char *ks = s, *ke = eq;
            trim(&ks, &ke);
            if (same(ks, ke, key)) {
                *value = eq + 1;
                *value_end = e;
                trim(value, value_end);
                *line = p;
                *next = e;
                return 2;
            }
        }
    }
    return found_section;
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *def,
                             char *buffer, int size, const char *file)
{
    char *text = read_file(file);
    const char *line, *next, *value = def ? def : "", *value_end;
    int n;

    value_end = value + strlen(value);
    find(text, section, key, &line, &next, &value, &value_end);
    n = value_end - value;
    if (n > size - 1)
        n = size > 0 ? size - 1 : 0;
    if (size > 0) {
        memcpy(buffer, value, n);
        buffer[n] = 0;
    }
    free(text);
    return n;
}

int WritePrivateProfileStringA(const char *section, const char *key, const char *value, const char *file)
{
    char *text;
    const char *line, *next, *v, *ve;
    FILE *f;
    int found;

    if (!section && !key && !value)
        return 1;
    text = read_file(file);
    found = find(text, section, key, &line, &next, &v, &ve);
    f = open_file(file, "wb");
    if (!f) {
        free(text);
        return 0;
    }
    fwrite(text, 1, line - text, f);
    if (line > text && line[-1] != '\n')
        fputs("\r\n", f);
    if (found == 0 && value)
        fprintf(f, "[%s]\r\n", section);
    if (value)
        fprintf(f, "%s=%s\r\n", key, value);
    fputs(next, f);
    fclose(f);
    free(text);
    return 1;
}

/* The modem lines of each descriptor whose device refuses them. */
static int modem_lines[1024];

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, ...);
    va_list args;
    void *arg;
    int result, saved_errno;

    va_start(args, request);
    arg = va_arg(args, void *);
    va_end(args);
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    saved_errno = errno;
    result = real_ioctl(fd, request, arg);
    if (result != -1 || errno != ENOTTY || fd < 0 || fd >= 1024)
        return result;
    switch (request) {
    case TIOCMGET:
        *(int *)arg = modem_lines[fd];
        break;
    case TIOCMSET:
        modem_lines[fd] = *(int *)arg;
        break;
    case TIOCMBIS:
        modem_lines[fd] |= *(int *)arg;
        break;
    case TIOCMBIC:
        modem_lines[fd] &= ~*(int *)arg;
        break;
    default:
        return result;
    }
    errno = saved_errno;
    return 0;
}
