/* Stand-in for the profile-file API of kernel32.dll (Windows), used by clsRWini under Mono.
 * Reads and writes plain INI files: [section] lines and key=value lines, names matched without
 * regard to case. A backslash in the file name is read as a path separator. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

typedef struct { char **line; int count; } ini_t;

static void unix_path(const char *src, char *dst, size_t size)
{
    size_t i;
    for (i = 0; src[i] && i < size - 1; i++)
        dst[i] = src[i] == '\\' ? '/' : src[i];
    dst[i] = '\0';
}

static void ini_load(const char *file, ini_t *ini)
{
    char path[4096], buf[8192];
    FILE *fp;
    unix_path(file, path, sizeof path);
    ini->line = NULL;
    ini->count = 0;
    if (!(fp = fopen(path, "r"))) return;
    while (fgets(buf, sizeof buf, fp)) {
        buf[strcspn(buf, "\r\n")] = '\0';
        ini->line = realloc(ini->line, (ini->count + 1) * sizeof(char *));
        ini->line[ini->count++] = strdup(buf);
    }
    fclose(fp);
}

static void ini_free(ini_t *ini)
{
    while (ini->count > 0) free(ini->line[--ini->count]);
    free(ini->line);
}

/* Skips blanks, then compares a name that ends at stop or at trailing blanks. */
static const char *match_name(const char *s, const char *name, char stop)
{
    size_t n = strlen(name);
    while (isspace((unsigned char)*s)) s++;
    if (strncasecmp(s, name, n) != 0) return NULL;
    s += n;
    while (isspace((unsigned char)*s)) s++;
    return *s == stop ? s + 1 : NULL;
}

/* Index of the section line, or -1. */
static int find_section(ini_t *ini, const char *section)
{
    int i;
    for (i = 0; i < ini->count; i++) {
        const char *s = ini->line[i];
        while (isspace((unsigned char)*s)) s++;
        if (*s == '[' && match_name(s + 1, section, ']')) return i;
    }
    return -1;
}

/* Index of the key line within the section that starts at sec, or -1; *end gets the index
 * after the section's last non-blank line. */
static int find_key(ini_t *ini, int sec, const char *key, int *end)
{
    int i;
    *end = sec + 1;
    for (i = sec + 1; i < ini->count; i++) {
        const char *s = ini->line[i];
        while (isspace((unsigned char)*s)) s++;
        if (*s == '[') break;
        if (*s) *end = i + 1;
        if (match_name(s, key, '=')) return i;
    }
    return -1;
}

unsigned int GetPrivateProfileString(const char *section, const char *key, const char *def,
                                     char *ret, unsigned int size, const char *file)
{
    ini_t ini;
    char *val = NULL;
    int sec, k, end;
    size_t n;
    if (size == 0) return 0;
    ini_load(file, &ini);
    sec = find_section(&ini, section);
    if (sec >= 0 && (k = find_key(&ini, sec, key, &end)) >= 0) {
        val = strchr(ini.line[k], '=') + 1;
        while (isspace((unsigned char)*val)) val++;
        n = strlen(val);
        while (n > 0 && isspace((unsigned char)val[n - 1])) val[--n] = '\0';
    }
    if (!val) val = (char *)(def ? def : "");
    n = strlen(val);
    if (n > size - 1) n = size - 1;
    memcpy(ret, val, n);
    ret[n] = '\0';
    ini_free(&ini);
    return (unsigned int)n;
}

unsigned int WritePrivateProfileString(const char *section, const char *key, const char *val,
                                       const char *file)
{
    ini_t ini;
    char path[4096], *entry = NULL;
    FILE *fp;
    int sec, k = -1, end, i;
    ini_load(file, &ini);
    sec = find_section(&ini, section);
    if (sec >= 0) k = find_key(&ini, sec, key, &end);
    if (val) {
        entry = malloc(strlen(key) + strlen(val) + 2);
        sprintf(entry, "%s=%s", key, val);
    }
    if (k >= 0) {
        free(ini.line[k]);
        if (entry) {
            ini.line[k] = entry;
        } else {
            memmove(&ini.line[k], &ini.line[k + 1], (ini.count - k - 1) * sizeof(char *));
            ini.count--;
        }
    } else if (entry) {
        ini.line = realloc(ini.line, (ini.count + 2) * sizeof(char *));
        if (sec < 0) {
            ini.line[ini.count] = malloc(strlen(section) + 3);
            sprintf(ini.line[ini.count++], "[%s]", section);
            end = ini.count;
        }
        memmove(&ini.line[end + 1], &ini.line[end], (ini.count - end) * sizeof(char *));
        ini.line[end] = entry;
        ini.count++;
    }
    unix_path(file, path, sizeof path);
    if (!(fp = fopen(path, "w"))) {
        ini_free(&ini);
        return 0;
    }
    for (i = 0; i < ini.count; i++) fprintf(fp, "%s\n", ini.line[i]);
    fclose(fp);
    ini_free(&ini);
    return 1;
}
