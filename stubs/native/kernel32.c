/* Working replacement of the two kernel32 profile-string calls the SpectrumAnalyzer plug-in
   declares: GetPrivateProfileStringA and WritePrivateProfileStringA over a plain INI file.
   Windows-style paths are taken as they come, with every backslash read as '/'. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

static void unixpath(const char *in, char *out, size_t n)
{
    size_t i;
    for (i = 0; in[i] && i + 1 < n; i++) out[i] = in[i] == '\\' ? '/' : in[i];
    out[i] = 0;
}

static char *trim(char *s)
{
    char *e;
    while (isspace((unsigned char)*s)) s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

static char *readall(const char *path)
{
    FILE *f = fopen(path, "rb");
    long n;
    char *b;
    if (!f) return NULL;
    fseek(f, 0, SEEK_END); n = ftell(f); fseek(f, 0, SEEK_SET);
    b = malloc(n + 1);
    n = (long)fread(b, 1, n, f);
    b[n] = 0;
    fclose(f);
    return b;
}

int GetPrivateProfileStringA(const char *app, const char *key, const char *def,
                             char *ret, int size, const char *file)
{
    char path[4096], *buf, *line, *save, *found = NULL;
    int insec = 0;
    if (size <= 0) return 0;
    unixpath(file, path, sizeof path);
    buf = readall(path);
    for (line = buf ? strtok_r(buf, "\r\n", &save) : NULL; line && !found; line = strtok_r(NULL, "\r\n", &save)) {
        char *l = trim(line), *eq;
        if (*l == '[') {
            char *e = strchr(l, ']');
            if (e) *e = 0;
            insec = strcasecmp(trim(l + 1), app) == 0;
        } else if (insec && (eq = strchr(l, '=')) != NULL) {
            *eq = 0;
            if (strcasecmp(trim(l), key) == 0) found = trim(eq + 1);
        }
    }
    strncpy(ret, found ? found : (def ? def : ""), size - 1);
    ret[size - 1] = 0;
    free(buf);
    return (int)strlen(ret);
}

int WritePrivateProfileStringA(const char *app, const char *key, const char *val, const char *file)
{
    char path[4096], *buf, *p, *next;
    int insec = 0, done = 0;
    FILE *f;
    unixpath(file, path, sizeof path);
    buf = readall(path);
    f = fopen(path, "w");
    if (!f) { free(buf); return 0; }
    for (p = buf; p && *p; p = next) {
        char copy[4096], *l, *eq;
        size_t n = strcspn(p, "\n");
        next = p + n + (p[n] == '\n');
        snprintf(copy, sizeof copy, "%.*s", (int)n, p);
        l = trim(copy);
        if (*l == '[') {
            char *e = strchr(l, ']');
            if (insec && !done && key && val) { fprintf(f, "%s=%s\n", key, val); done = 1; }
            if (e) *e = 0;
            insec = strcasecmp(trim(l + 1), app) == 0;
            if (insec && !key) continue;          /* a NULL key deletes the section */
        } else if (insec && (!key || ((eq = strchr(l, '=')) && (*eq = 0, strcasecmp(trim(l), key) == 0)))) {
            if (key && val && !done) { fprintf(f, "%s=%s\n", key, val); done = 1; }
            continue;
        }
        fprintf(f, "%.*s\n", (int)(n && p[n - 1] == '\r' ? n - 1 : n), p);
    }
    if (key && val && !done) {
        if (!insec) fprintf(f, "[%s]\n", app);
        fprintf(f, "%s=%s\n", key, val);
    }
    fclose(f);
    free(buf);
    return 1;
}
