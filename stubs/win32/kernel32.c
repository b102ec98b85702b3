/* Stand-in for the Windows kernel32.dll functions that CommonLib declares. The INI functions
   read and write the INI file for real, as Windows does: sections and keys match without regard
   to case, values are trimmed, a missing key gives the default, a NULL section lists the
   sections and a NULL key the keys of a section (each ending in NUL, the list in a second NUL),
   and a value too long for the buffer is cut. A NULL key deletes a section, a NULL value a key.
   GetShortPathNameA gives the path unchanged: there are no short names here. */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

int32_t GetShortPathNameA(const char *lpszLongPath, char *lpszShortPath, int32_t cchBuffer) {
    int32_t len = (int32_t)strlen(lpszLongPath);
    if (len + 1 > cchBuffer) return len + 1;
    memcpy(lpszShortPath, lpszLongPath, len + 1);
    return len;
}

typedef struct { char **lines; int n; } Ini;

static char *trim(char *s) {
    while (isspace((unsigned char)*s)) s++;
    char *e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

static void load(const char *path, Ini *ini) {
    ini->lines = NULL; ini->n = 0;
    FILE *f = fopen(path, "r");
    if (!f) return;
    char buf[4096];
    while (fgets(buf, sizeof buf, f)) {
        buf[strcspn(buf, "\r\n")] = 0;
        ini->lines = realloc(ini->lines, sizeof(char *) * (ini->n + 1));
        ini->lines[ini->n++] = strdup(buf);
    }
    fclose(f);
}

static void release(Ini *ini) {
    for (int i = 0; i < ini->n; i++) free(ini->lines[i]);
    free(ini->lines);
}

/* The section name of a "[name]" line, or NULL. */
static int section_of(const char *line, char *out, size_t size) {
    char tmp[4096];
    snprintf(tmp, sizeof tmp, "%s", line);
    char *t = trim(tmp);
    size_t len = strlen(t);
    if (len < 2 || t[0] != '[' || t[len - 1] != ']') return 0;
    t[len - 1] = 0;
    snprintf(out, size, "%s", trim(t + 1));
    return 1;
}

/* The key of a "key=value" line (not a comment), with its value. */
static int key_of(const char *line, char *key, size_t ksize, char *value, size_t vsize) {
    char tmp[4096];
    snprintf(tmp, sizeof tmp, "%s", line);
    char *t = trim(tmp);
    if (*t == ';' || *t == 0) return 0;
    char *eq = strchr(t, '=');
    if (!eq) return 0;
    *eq = 0;
    snprintf(key, ksize, "%s", trim(t));
    snprintf(value, vsize, "%s", trim(eq + 1));
    return 1;
}

/* Copies a list of NUL-ended names, ended by a second NUL, cut to fit as Windows does. */
static int32_t copy_list(char **items, int n, char *buf, int32_t size) {
    if (size < 2) { if (size > 0) buf[0] = 0; return 0; }
    int32_t pos = 0;
    for (int i = 0; i < n; i++) {
        int32_t len = (int32_t)strlen(items[i]);
        if (pos + len + 2 > size) {
            int32_t fit = size - 2 - pos;
            if (fit > 0) { memcpy(buf + pos, items[i], fit); pos += fit; }
            buf[pos] = 0; buf[pos + 1] = 0;
            return size - 2;
        }
        memcpy(buf + pos, items[i], len + 1);
        pos += len + 1;
    }
    buf[pos] = 0;
    if (pos == 0) buf[1 < size ? 1 : 0] = 0;
    return pos;
}

static int32_t copy_value(const char *value, char *buf, int32_t size) {
    if (size <= 0) return 0;
    int32_t len = (int32_t)strlen(value);
    if (len > size - 1) len = size - 1;
    memcpy(buf, value, len);
    buf[len] = 0;
    return len;
}

int32_t GetPrivateProfileString(const char *section, const char *key, const char *def, char *buf, int32_t size, const char *path) {
    Ini ini; load(path, &ini);
    char sec[4096], k[4096], v[4096];
    char **found = NULL; int nfound = 0; const char *value = NULL; int in = 0;
    for (int i = 0; i < ini.n; i++) {
        if (section_of(ini.lines[i], sec, sizeof sec)) {
            in = section && strcasecmp(sec, section) == 0;
            if (!section) { found = realloc(found, sizeof(char *) * (nfound + 1)); found[nfound++] = strdup(sec); }
        } else if (in && key_of(ini.lines[i], k, sizeof k, v, sizeof v)) {
            if (!key) { found = realloc(found, sizeof(char *) * (nfound + 1)); found[nfound++] = strdup(k); }
            else if (!value && strcasecmp(k, key) == 0) value = strdup(v);
        }
    }
    int32_t r;
    if (!section || !key) r = copy_list(found, nfound, buf, size);
    else {
        char d[4096];
        snprintf(d, sizeof d, "%s", def ? def : "");
        r = copy_value(value ? value : trim(d), buf, size);
    }
    for (int i = 0; i < nfound; i++) free(found[i]);
    free(found); free((void *)value); release(&ini);
    return r;
}

int64_t WritePrivateProfileString(const char *section, const char *key, const char *value, const char *path) {
    if (!section || !path) return 0;
    Ini ini; load(path, &ini);
    FILE *f = fopen(path, "w");
    if (!f) { release(&ini); return 0; }
    char sec[4096], k[4096], v[4096];
    int in = 0, done = 0;
    for (int i = 0; i < ini.n; i++) {
        if (section_of(ini.lines[i], sec, sizeof sec)) {
            if (in && !done && key && value) { fprintf(f, "%s=%s\n", key, value); done = 1; }
            in = strcasecmp(sec, section) == 0;
            if (in && !key) continue;
        } else if (in) {
            if (!key) continue;
            if (key_of(ini.lines[i], k, sizeof k, v, sizeof v) && strcasecmp(k, key) == 0) {
                if (value && !done) { fprintf(f, "%s=%s\n", key, value); done = 1; }
                continue;
            }
        }
        fprintf(f, "%s\n", ini.lines[i]);
    }
    if (key && value && !done) {
        if (!in) fprintf(f, "[%s]\n", section);
        fprintf(f, "%s=%s\n", key, value);
    }
    fclose(f);
    release(&ini);
    return 1;
}
