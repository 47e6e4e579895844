/*
 * Stand-in for KERNEL32.DLL (Windows), built as a shared library and preloaded with LD_PRELOAD.
 * Mono maps kernel32.dll to __Internal, so these symbols are found there; strings arrive as UTF-8.
 * Only the members the program calls: GetPrivateProfileString (GF_Str_ReadTextFile) and
 * WritePrivateProfileString (GS_WriteTextFile), with plain INI-file behaviour.
 * A path "C:\..." maps into the folder named by the environment variable SHOPCHANGE_DRIVE_C;
 * backslashes become slashes.
 */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

static void map_path(const char *in, char *out, size_t size)
{
    const char *drive = getenv("SHOPCHANGE_DRIVE_C");
    size_t n = 0;
    if (drive && (in[0] == 'C' || in[0] == 'c') && in[1] == ':') {
        n = snprintf(out, size, "%s", drive);
        in += 2;
    }
    for (; *in && n + 1 < size; in++)
        out[n++] = (*in == '\\') ? '/' : *in;
    out[n] = '\0';
}

static char *trim(char *s)
{
    char *e;
    while (isspace((unsigned char)*s)) s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = '\0';
    return s;
}

/* The section name when line is "[name]", else NULL. */
static char *section_of(char *line)
{
    char *s = trim(line), *e;
    if (*s != '[' || !(e = strchr(s, ']'))) return NULL;
    *e = '\0';
    return trim(s + 1);
}

unsigned int GetPrivateProfileString(const char *app, const char *key, const char *def,
                                     char *ret, unsigned int size, const char *file)
{
    char path[4096], line[4096], copy[4096], *name, *eq;
    const char *value = def ? def : "";
    int in_section = 0;
    size_t n;
    FILE *f;

    if (size == 0) return 0;
    map_path(file, path, sizeof path);
    if ((f = fopen(path, "r")) != NULL) {
        while (fgets(line, sizeof line, f)) {
            if ((name = section_of(strcpy(copy, line))) != NULL) {
                in_section = strcasecmp(name, app) == 0;
            } else if (in_section && (eq = strchr(line, '=')) != NULL) {
                *eq = '\0';
                if (strcasecmp(trim(line), key) == 0) {
                    value = trim(eq + 1);
                    break;
                }
            }
        }
        fclose(f);
    }
    n = strlen(value);
    if (n > size - 1) {
        n = size - 1;
        while (n > 0 && ((unsigned char)value[n] & 0xC0) == 0x80) n--; /* whole UTF-8 characters */
    }
    memmove(ret, value, n);
    ret[n] = '\0';
    return (unsigned int)n;
}

int WritePrivateProfileString(const char *app, const char *key, const char *str, const char *file)
{
    char path[4096], line[4096], copy[4096], *name, *eq;
    char *out = NULL;
    size_t out_size = 0;
    int in_section = 0, seen_section = 0, done = 0;
    FILE *f, *mem;

    if (!app || !key || !str) return 0;
    map_path(file, path, sizeof path);
    mem = open_memstream(&out, &out_size);
    if ((f = fopen(path, "r")) != NULL) {
        while (fgets(line, sizeof line, f)) {
            if ((name = section_of(strcpy(copy, line))) != NULL) {
                if (in_section && !done) { fprintf(mem, "%s=%s\n", key, str); done = 1; }
                in_section = strcasecmp(name, app) == 0;
                seen_section |= in_section;
            } else if (in_section && !done && (eq = strchr(copy, '=')) != NULL) {
                *eq = '\0';
                if (strcasecmp(trim(copy), key) == 0) {
                    fprintf(mem, "%s=%s\n", key, str);
                    done = 1;
                    continue;
                }
            }
            fputs(line, mem);
        }
        fclose(f);
    }
    if (!done) {
        if (!seen_section) fprintf(mem, "[%s]\n", app);
        fprintf(mem, "%s=%s\n", key, str);
    }
    fclose(mem);
    if ((f = fopen(path, "w")) == NULL) { free(out); return 0; }
    fwrite(out, 1, out_size, f);
    fclose(f);
    free(out);
    return 1;
}
