/* STAND-IN for the three Win32 profile functions PrileRa.IniFile imports from kernel32, working
 * on real INI text files as Windows does: section and key names match without regard to case,
 * a missing key gives the default, a null key removes the section and a null value removes the
 * key, section names come back NUL-separated and cut to the buffer, and the file is created on
 * the first write. Built as libkernel32.so and mapped by a Mono dllmap (PrileRa.dll.config). */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

typedef struct { char **line; int n; } ini_t;

static char *trim(char *s) {
    while (isspace((unsigned char)*s)) s++;
    char *e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

static void load(ini_t *ini, const char *path) {
    ini->line = NULL; ini->n = 0;
    FILE *f = fopen(path, "r");
    if (!f) return;
    char buf[4096];
    while (fgets(buf, sizeof buf, f)) {
        buf[strcspn(buf, "\r\n")] = 0;
        ini->line = realloc(ini->line, sizeof(char *) * (ini->n + 1));
        ini->line[ini->n++] = strdup(buf);
    }
    fclose(f);
}

static int save(ini_t *ini, const char *path) {
    FILE *f = fopen(path, "w");
    if (!f) return 0;
    for (int i = 0; i < ini->n; i++) fprintf(f, "%s\r\n", ini->line[i]);
    fclose(f);
    return 1;
}

static void release(ini_t *ini) {
    for (int i = 0; i < ini->n; i++) free(ini->line[i]);
    free(ini->line);
}

/* The section name of a "[name]" line copied into out, else 0. */
static int section_of(const char *line, char *out, size_t size) {
    char tmp[4096];
    snprintf(tmp, sizeof tmp, "%s", line);
    char *s = trim(tmp);
    if (*s != '[') return 0;
    char *e = strchr(s, ']');
    if (!e) return 0;
    *e = 0;
    snprintf(out, size, "%s", trim(s + 1));
    return 1;
}

/* Index of the section's header line, or -1. */
static int find_section(ini_t *ini, const char *section) {
    char name[4096];
    for (int i = 0; i < ini->n; i++)
        if (section_of(ini->line[i], name, sizeof name) && strcasecmp(name, section) == 0) return i;
    return -1;
}

/* Index of the first line after the section's last line. */
static int section_end(ini_t *ini, int header) {
    char name[4096];
    int i = header + 1;
    while (i < ini->n && !section_of(ini->line[i], name, sizeof name)) i++;
    return i;
}

/* Index of the key's line inside the section, or -1; *value points into the line. */
static int find_key(ini_t *ini, int header, const char *key, char **value) {
    int end = section_end(ini, header);
    for (int i = header + 1; i < end; i++) {
        char *eq = strchr(ini->line[i], '=');
        if (!eq) continue;
        char name[4096];
        snprintf(name, sizeof name, "%.*s", (int)(eq - ini->line[i]), ini->line[i]);
        if (strcasecmp(trim(name), key) == 0) {
            if (value) *value = eq + 1;
            return i;
        }
    }
    return -1;
}

static void remove_lines(ini_t *ini, int from, int to) {
    for (int i = from; i < to; i++) free(ini->line[i]);
    memmove(ini->line + from, ini->line + to, sizeof(char *) * (ini->n - to));
    ini->n -= to - from;
}

static void insert_line(ini_t *ini, int at, char *text) {
    ini->line = realloc(ini->line, sizeof(char *) * (ini->n + 1));
    memmove(ini->line + at + 1, ini->line + at, sizeof(char *) * (ini->n - at));
    ini->line[at] = text;
    ini->n++;
}

static int copy_out(char *buf, int size, const char *text) {
    if (size <= 0) return 0;
    int len = (int)strlen(text);
    if (len > size - 1) len = size - 1;
    memcpy(buf, text, len);
    buf[len] = 0;
    return len;
}

int GetPrivateProfileString(const char *section, const char *key, const char *def, char *buf, int size, const char *path) {
    ini_t ini;
    load(&ini, path);
    char value[4096];
    snprintf(value, sizeof value, "%s", def ? def : "");
    int header = section ? find_section(&ini, section) : -1;
    char *found;
    if (header >= 0 && key && find_key(&ini, header, key, &found) >= 0) {
        char tmp[4096];
        snprintf(tmp, sizeof tmp, "%s", found);
        snprintf(value, sizeof value, "%s", trim(tmp));
    }
    release(&ini);
    return copy_out(buf, size, value);
}

long WritePrivateProfileString(const char *section, const char *key, const char *value, const char *path) {
    if (!section) return 0;
    ini_t ini;
    load(&ini, path);
    int header = find_section(&ini, section);
    if (!key) {
        if (header >= 0) remove_lines(&ini, header, section_end(&ini, header));
    } else {
        int at = header >= 0 ? find_key(&ini, header, key, NULL) : -1;
        if (!value) {
            if (at >= 0) remove_lines(&ini, at, at + 1);
        } else {
            char *line = malloc(strlen(key) + strlen(value) + 2);
            sprintf(line, "%s=%s", key, value);
            if (header < 0) {
                char *head = malloc(strlen(section) + 3);
                sprintf(head, "[%s]", section);
                insert_line(&ini, ini.n, head);
                header = ini.n - 1;
            }
            if (at >= 0) {
                free(ini.line[at]);
                ini.line[at] = line;
            } else {
                insert_line(&ini, section_end(&ini, header), line);
            }
        }
    }
    int ok = save(&ini, path);
    release(&ini);
    return ok;
}

int GetPrivateProfileSectionNames(char *buf, int size, const char *path) {
    if (size < 2) return 0;
    ini_t ini;
    load(&ini, path);
    int used = 0;
    char name[4096];
    for (int i = 0; i < ini.n; i++) {
        if (!section_of(ini.line[i], name, sizeof name)) continue;
        int len = (int)strlen(name);
        if (used + len + 1 > size - 1) { /* cut to the buffer, ending in two NULs */
            len = size - 2 - used;
            if (len > 0) memcpy(buf + used, name, len);
            buf[size - 2] = 0;
            buf[size - 1] = 0;
            release(&ini);
            return size - 2;
        }
        memcpy(buf + used, name, len + 1);
        used += len + 1;
    }
    buf[used] = 0;
    release(&ini);
    return used;
}
