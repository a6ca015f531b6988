/* Stand-in for kernel32.dll's GetPrivateProfileStringA / WritePrivateProfileStringA, the INI
 * file calls of PelmeLin (App/IniFile.vb), for Mono on Linux (mapped by a dllmap in
 * PelmeLin.exe.config). Sections and keys match case-insensitively; '\' in file names is read
 * as '/'. Built by App.vbproj into libkernel32ini.so next to PelmeLin.exe. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

static char *unix_path(const char *name)
{
    char *p = strdup(name ? name : ""), *c;
    for (c = p; *c; c++)
        if (*c == '\\') *c = '/';
    return p;
}

static char *trim(char *s)
{
    char *e;
    while (isspace((unsigned char)*s)) s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

/* Reads the whole file into lines; returns the count (0 if the file is missing). */
static int read_lines(const char *file, char ***lines)
{
    FILE *f = fopen(file, "r");
    char buf[4096];
    int n = 0, cap = 16;
    *lines = malloc(cap * sizeof(char *));
    if (!f) return 0;
    while (fgets(buf, sizeof buf, f)) {
        buf[strcspn(buf, "\r\n")] = 0;
        if (n == cap) *lines = realloc(*lines, (cap *= 2) * sizeof(char *));
        (*lines)[n++] = strdup(buf);
    }
    fclose(f);
    return n;
}

/* Is this line "[section]" for the given name? */
static int is_section(const char *line, const char *section)
{
    char tmp[4096], *t;
    strncpy(tmp, line, sizeof tmp - 1);
    tmp[sizeof tmp - 1] = 0;
    t = trim(tmp);
    if (*t != '[') return 0;
    if (!section) return 1;
    t++;
    t[strcspn(t, "]")] = 0;
    return strcasecmp(trim(t), section) == 0;
}

/* The value of "key=value" if the line holds that key, else NULL (points into a static copy). */
static char *key_value(const char *line, const char *key)
{
    static char tmp[4096];
    char *eq;
    strncpy(tmp, line, sizeof tmp - 1);
    tmp[sizeof tmp - 1] = 0;
    eq = strchr(tmp, '=');
    if (!eq) return NULL;
    *eq = 0;
    if (strcasecmp(trim(tmp), key) != 0) return NULL;
    return trim(eq + 1);
}

int GetPrivateProfileStringA(const char *app, const char *key, const char *def, char *out, int size, const char *file)
{
    char **lines, *path = unix_path(file);
    const char *value = def ? def : "";
    int n = read_lines(path, &lines), i, in = 0, len;
    char found[4096];
    for (i = 0; i < n; i++) {
        if (is_section(lines[i], NULL)) { in = is_section(lines[i], app); continue; }
        if (in && key) {
            char *v = key_value(lines[i], key);
            if (v) { strncpy(found, v, sizeof found - 1); found[sizeof found - 1] = 0; value = found; break; }
        }
    }
    len = 0;
    if (size > 0) {
        len = (int)strlen(value);
        if (len > size - 1) len = size - 1;
        memcpy(out, value, len);
        out[len] = 0;
    }
    for (i = 0; i < n; i++) free(lines[i]);
    free(lines);
    free(path);
    return len;
}

int WritePrivateProfileStringA(const char *app, const char *key, const char *value, const char *file)
{
    char **lines, *path = unix_path(file);
    int n = read_lines(path, &lines), i, in = 0, sect = -1, end = -1, hit = -1;
    FILE *f;
    for (i = 0; i < n; i++) {
        if (is_section(lines[i], NULL)) {
            if (in) end = i;
            in = is_section(lines[i], app);
            if (in) sect = i, end = -1;
            continue;
        }
        if (in && key && hit < 0 && key_value(lines[i], key)) hit = i;
    }
    if (sect >= 0 && end < 0) end = n;
    f = fopen(path, "w");
    free(path);
    if (!f) return 0;
    for (i = 0; i < n; i++) {
        if (i == hit) {                       /* replace or, with no value, delete the key */
            if (value) fprintf(f, "%s=%s\n", key, value);
            continue;
        }
        if (!key && sect >= 0 && i >= sect && i < end) continue;   /* no key: delete the section */
        if (i == end && hit < 0 && key && value) fprintf(f, "%s=%s\n", key, value);
        fprintf(f, "%s\n", lines[i]);
    }
    if (end == n && hit < 0 && key && value) fprintf(f, "%s=%s\n", key, value);
    if (sect < 0 && key && value) fprintf(f, "[%s]\n%s=%s\n", app, key, value);
    fclose(f);
    for (i = 0; i < n; i++) free(lines[i]);
    free(lines);
    return 1;
}
