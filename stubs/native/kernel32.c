/* Stands in for kernel32's GetPrivateProfileStringA: reads a value from a real ini file (the parts call no other INI function). */
#include <ctype.h>
#include <stdio.h>
#include <string.h>
#include <strings.h>

static char *trim(char *s)
{
    char *e;
    while (isspace((unsigned char)*s)) s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

/* Section and key match without case; the value is trimmed and loses matching outer quotes; a missing one gives def. */
int GetPrivateProfileStringA(const char *app, const char *key, const char *def, char *buf, int size, const char *file)
{
    char path[4096], line[4096], val[4096], *s, *e, *v = NULL;
    int in_section = 0;
    size_t len;
    FILE *fp;

    if (!buf || size <= 0) return 0;
    snprintf(path, sizeof path, "%s", file ? file : "");
    for (s = path; *s; s++) if (*s == '\\') *s = '/';
    if (app && key && (fp = fopen(path, "r"))) {
        while (!v && fgets(line, sizeof line, fp)) {
            s = trim(line);
            if (*s == '[' && (e = strchr(s, ']'))) { *e = 0; in_section = strcasecmp(trim(s + 1), app) == 0; continue; }
            if (!in_section || *s == ';' || !(e = strchr(s, '='))) continue;
            *e = 0;
            if (strcasecmp(trim(s), key) != 0) continue;
            snprintf(val, sizeof val, "%s", e + 1);
            v = trim(val);
            len = strlen(v);
            if (len >= 2 && (v[0] == '"' || v[0] == '\'') && v[len - 1] == v[0]) { v[len - 1] = 0; v++; }
        }
        fclose(fp);
    }
    if (!v) { snprintf(val, sizeof val, "%s", def ? def : ""); v = trim(val); }
    len = strlen(v);
    if ((int)len > size - 1) len = size - 1;
    memcpy(buf, v, len);
    buf[len] = 0;
    return (int)len;
}
