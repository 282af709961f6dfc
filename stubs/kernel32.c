/* Stand-in for KERNEL32.DLL's GetPrivateProfileString, which Linux does not have: the only
   member of it that the program calls. src/App.config maps KERNEL32.DLL to this library for Mono.
   Reads the named key of the named [section] of an INI file, names without regard to case. */
#include <stdio.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

static char *trim(char *s)
{
    char *end = s + strlen(s);
    while (isspace((unsigned char)*s)) s++;
    while (end > s && isspace((unsigned char)end[-1])) end--;
    *end = '\0';
    return s;
}

int GetPrivateProfileString(const char *section, const char *key, const char *def,
                            char *ret, int size, const char *fileName)
{
    char path[4096], line[4096];
    const char *value = def;
    int inSection = 0, n;
    FILE *f;

    /* The path keeps the Windows backslashes that the program puts in. */
    snprintf(path, sizeof path, "%s", fileName);
    for (char *p = path; *p; p++) if (*p == '\\') *p = '/';

    f = fopen(path, "r");
    while (f && fgets(line, sizeof line, f)) {
        char *s = trim(line), *eq;
        if (*s == '[') {
            char *close = strchr(s, ']');
            if (close) *close = '\0';
            inSection = strcasecmp(trim(s + 1), section) == 0;
        } else if (inSection && (eq = strchr(s, '=')) != NULL) {
            *eq = '\0';
            if (strcasecmp(trim(s), key) == 0) {
                value = trim(eq + 1);
                break;
            }
        }
    }

    n = (int)strlen(value);
    if (n > size - 1) n = size - 1;
    memcpy(ret, value, n);
    ret[n] = '\0';
    if (f) fclose(f);
    return n;
}
