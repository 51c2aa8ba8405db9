/* Stand-in for kernel32.dll, a Windows DLL that can't be had here: the calls Module1 declares,
   with its types (VB Long is 64-bit, Integer 32-bit). The build makes it into libkernel32.so
   beside VeldeRo.exe. The profile calls read and write real INI files. */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

static char *trim(char *s)
{
    char *e = s + strlen(s);
    while (isspace((unsigned char)*s)) s++;
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

/* 1 when line is the header of section app, 0 for another header, -1 for no header. */
static int header(const char *line, const char *app)
{
    char buf[1024], *s, *e;
    snprintf(buf, sizeof buf, "%s", line);
    s = trim(buf);
    if (*s != '[' || !(e = strchr(s, ']'))) return -1;
    *e = 0;
    return strcasecmp(trim(s + 1), app) == 0;
}

/* The value of line when it sets key, else NULL; it points into buf. */
static char *value(const char *line, const char *key, char *buf, size_t size)
{
    char *eq;
    snprintf(buf, size, "%s", line);
    if (!(eq = strchr(buf, '='))) return NULL;
    *eq = 0;
    return strcasecmp(trim(buf), key) == 0 ? trim(eq + 1) : NULL;
}

int64_t GetPrivateProfileStringA(const char *app, const char *key, const char *def,
                                 char *ret, int32_t size, const char *file)
{
    char line[1024], buf[1024], *v = NULL;
    int in = 0, h;
    FILE *f = fopen(file, "r");
    while (f && !v && fgets(line, sizeof line, f))
        if ((h = header(line, app)) >= 0) in = h;
        else if (in) v = value(line, key, buf, sizeof buf);
    if (f) fclose(f);
    snprintf(ret, size, "%s", v ? v : def ? def : "");
    return strlen(ret);
}

int32_t WritePrivateProfileStringA(const char *app, const char *key, const char *val, const char *file)
{
    char *text = NULL, *line, *next, buf[1024];
    size_t len = 0;
    int in = 0, done = 0, h;
    FILE *f = fopen(file, "r");
    if (f) {
        text = malloc(1 << 20);
        len = fread(text, 1, (1 << 20) - 1, f);
        text[len] = 0;
        fclose(f);
    }
    if (!(f = fopen(file, "w"))) { free(text); return 0; }
    for (line = text; line && line < text + len; line = next) {
        if ((next = strchr(line, '\n'))) *next++ = 0;
        if ((h = header(line, app)) >= 0) {
            if (in && !done) done = fprintf(f, "%s=%s\n", key, val);
            in = h;
        } else if (in && !done && value(line, key, buf, sizeof buf)) {
            done = fprintf(f, "%s=%s\n", key, val);
            continue;
        }
        fprintf(f, "%s\n", line);
    }
    if (!done && !in) fprintf(f, "[%s]\n", app);
    if (!done) fprintf(f, "%s=%s\n", key, val);
    fclose(f);
    free(text);
    return 1;
}

/* The SpVoice stand-in speaks at once, so its completion event is always set. */
uint32_t WaitForSingleObject(intptr_t handle, uint32_t milliseconds)
{
    return 0;
}
