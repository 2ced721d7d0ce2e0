/* Stand-in for Windows' INI-file calls in kernel32.dll (GetPrivateProfileString,
 * WritePrivateProfileString), built as libprofilestrings.so and mapped by the program's .config
 * (<dllmap dll="kernel32">). Paths may hold backslashes; they become slashes. Section and key
 * names match without regard to case. Strings are 8-bit (Mono marshals them as UTF-8). Also the
 * string and memory copies the patch manager's (UnvPtchM) callback makes: lstrlenA, lstrcpyA,
 * RtlMoveMemory. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

static char *unix_path(const char *path)
{
    char *copy = strdup(path ? path : "");
    for (char *c = copy; *c; c++)
        if (*c == '\\')
            *c = '/';
    return copy;
}

static char *trim(char *s)
{
    while (isspace((unsigned char)*s)) s++;
    char *e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

/* Copies the value of [section] key into out (size chars with the NUL); the default when absent. */
int GetPrivateProfileString(const char *section, const char *key, const char *def, char *out, int size, const char *file)
{
    const char *value = def ? def : "";
    char line[4096], found[4096];
    int in_section = 0, have = 0;
    char *path = unix_path(file);
    FILE *f = fopen(path, "r");
    free(path);
    if (f) {
        while (!have && fgets(line, sizeof line, f)) {
            char *l = trim(line);
            if (*l == '[') {
                char *end = strchr(l, ']');
                if (end) *end = 0;
                in_section = strcasecmp(trim(l + 1), section ? section : "") == 0;
            } else if (in_section && key) {
                char *eq = strchr(l, '=');
                if (eq) {
                    *eq = 0;
                    if (strcasecmp(trim(l), key) == 0) {
                        strncpy(found, trim(eq + 1), sizeof found - 1);
                        found[sizeof found - 1] = 0;
                        value = found;
                        have = 1;
                    }
                }
            }
        }
        fclose(f);
    }
    if (size <= 0) return 0;
    /* Copies only the value (no padding): callers may pass a size larger than their buffer. */
    size_t n = strlen(value);
    if (n > (size_t)size - 1) n = (size_t)size - 1;
    memcpy(out, value, n);
    out[n] = 0;
    return (int)n;
}

int GetPrivateProfileStringA(const char *s, const char *k, const char *d, char *o, int n, const char *f) { return GetPrivateProfileString(s, k, d, o, n, f); }

/* Sets [section] key=value, adding the section or key when missing; a NULL value removes the key. */
int WritePrivateProfileString(const char *section, const char *key, const char *value, const char *file)
{
    char *path = unix_path(file);
    FILE *f = fopen(path, "r");
    size_t cap = 1 << 16, len = 0;
    char *outbuf = malloc(cap), line[4096];
    int in_section = 0, section_seen = 0, done = 0;
    outbuf[0] = 0;
#define APPEND(str) do { size_t n_ = strlen(str); while (len + n_ + 1 > cap) outbuf = realloc(outbuf, cap *= 2); memcpy(outbuf + len, str, n_ + 1); len += n_; } while (0)
    if (f) {
        while (fgets(line, sizeof line, f)) {
            char copy[4096];
            strcpy(copy, line);
            char *l = trim(copy);
            if (*l == '[') {
                if (in_section && !done && value && key) { APPEND(key); APPEND("="); APPEND(value); APPEND("\n"); done = 1; }
                char *end = strchr(l, ']');
                if (end) *end = 0;
                in_section = strcasecmp(trim(l + 1), section) == 0;
                if (in_section) section_seen = 1;
            } else if (in_section && key) {
                char *eq = strchr(l, '=');
                if (eq) {
                    *eq = 0;
                    if (strcasecmp(trim(l), key) == 0) {
                        if (value && !done) { APPEND(key); APPEND("="); APPEND(value); APPEND("\n"); }
                        done = 1;
                        continue;
                    }
                }
            }
            APPEND(line);
            if (len && outbuf[len - 1] != '\n') APPEND("\n");
        }
        fclose(f);
    }
    if (!done && value && key) {
        if (!section_seen) { APPEND("["); APPEND(section); APPEND("]\n"); }
        else if (!in_section) { /* the section ended earlier: add it again at the end */ APPEND("["); APPEND(section); APPEND("]\n"); }
        APPEND(key); APPEND("="); APPEND(value); APPEND("\n");
    }
    f = fopen(path, "w");
    free(path);
    if (!f) { free(outbuf); return 0; }
    fputs(outbuf, f);
    fclose(f);
    free(outbuf);
    return 1;
}

int WritePrivateProfileStringA(const char *s, const char *k, const char *v, const char *f) { return WritePrivateProfileString(s, k, v, f); }

int lstrlenA(const char *s) { return s ? (int)strlen(s) : 0; }
char *lstrcpyA(char *dest, const char *src) { return strcpy(dest, src ? src : ""); }
void RtlMoveMemory(void *dest, const void *src, size_t n) { memmove(dest, src, n); }
