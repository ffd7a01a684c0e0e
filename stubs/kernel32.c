/* Stand-in for kernel32's INI file functions, which Mono can't load from Windows: Mono finds
   "kernel32" and "kernel32.dll" as libkernel32.so. GetPrivateProfileStringA and
   WritePrivateProfileStringA work on real files of [section] and key=value lines, names compared
   without case, with "\" in a file's path read as a path separator. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

static char *unix_path(const char *name)
{
    char *path = strdup(name), *p;
    for (p = path; *p; p++)
        if (*p == '\\') *p = '/';
    return path;
}

static char *trim(char *s)
{
    char *end;
    while (isspace((unsigned char)*s)) s++;
    end = s + strlen(s);
    while (end > s && isspace((unsigned char)end[-1])) *--end = '\0';
    return s;
}

/* Tells whether the trimmed line s is a [section] header, and if so, whether it names section. */
static int header(char *s, const char *section, int *match)
{
    char *close = strchr(s, ']');
    if (*s != '[' || !close) return 0;
    *close = '\0';
    *match = strcasecmp(trim(s + 1), section) == 0;
    return 1;
}

/* Tells whether the trimmed line s is a key=value line for key, and if so, points value at it. */
static int entry(char *s, const char *key, char **value)
{
    char *eq = strchr(s, '=');
    if (!eq) return 0;
    *eq = '\0';
    *value = trim(eq + 1);
    return strcasecmp(trim(s), key) == 0;
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *def, char *buf, int size,
                             const char *file)
{
    char line[4096], *path = unix_path(file), *value = NULL, *found;
    FILE *f = fopen(path, "r");
    int in_section = 0, n;
    free(path);
    while (f && !value && fgets(line, sizeof line, f)) {
        char *s = trim(line);
        if (!header(s, section, &in_section) && in_section && entry(s, key, &found)) value = found;
    }
    if (!value) value = (char *)(def ? def : "");
    n = (int)strlen(value);
    if (n > size - 1) n = size > 0 ? size - 1 : 0;
    if (size > 0) {
        memcpy(buf, value, n);
        buf[n] = '\0';
    }
    if (f) fclose(f);
    return n;
}

int WritePrivateProfileStringA(const char *section, const char *key, const char *value, const char *file)
{
    char *path = unix_path(file), *text = NULL, *line, *next, *found;
    FILE *f = fopen(path, "r");
    int in_section = 0, seen = 0, done = 0, match;
    long n;
    if (f) {
        fseek(f, 0, SEEK_END);
        n = ftell(f);
        rewind(f);
        text = calloc(n + 1, 1);
        n = (long)fread(text, 1, n, f);
        fclose(f);
    }
    f = fopen(path, "w");
    free(path);
    if (!f) {
        free(text);
        return 0;
    }
    for (line = text; line && *line; line = next) {
        char copy[4096], *s;
        next = strchr(line, '\n');
        next = next ? next + 1 : line + strlen(line);
        snprintf(copy, sizeof copy, "%.*s", (int)(next - line), line);
        s = trim(copy);
        if (header(s, section, &match)) {
            if (in_section && !done) done = fprintf(f, "%s=%s\n", key, value) > 0;
            in_section = match;
            seen |= match;
        } else if (in_section && !done && entry(s, key, &found)) {
            done = fprintf(f, "%s=%s\n", key, value) > 0;
            continue;
        }
        fwrite(line, 1, next - line, f);
    }
    if (!done) {
        if (text && *text && text[strlen(text) - 1] != '\n') fputc('\n', f);
        if (!seen) fprintf(f, "[%s]\n", section);
        fprintf(f, "%s=%s\n", key, value);
    }
    free(text);
    return fclose(f) == 0;
}
