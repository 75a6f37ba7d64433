/* Stand-in for the two kernel32.dll exports the launcher calls for its INI files,
   GetPrivateProfileStringA and WritePrivateProfileStringA, keeping Windows' INI rules: [section]
   lines and key=value lines, names compared without case, blanks around them dropped.
   Mono maps kernel32.dll to the process's own symbols, so this is loaded with LD_PRELOAD.
   The path comes raw from the launcher: backslashes in it are folder separators. */
#include <ctype.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

static FILE *open_ini(const char *path, const char *mode)
{
    char *unix_path = strdup(path), *c;
    for (c = unix_path; *c; c++)
        if (*c == '\\') *c = '/';
    FILE *f = fopen(unix_path, mode);
    free(unix_path);
    return f;
}

/* The whole file as one string, empty when it does not exist. */
static char *load(const char *path)
{
    FILE *f = open_ini(path, "rb");
    if (!f) return strdup("");
    fseek(f, 0, SEEK_END);
    long size = ftell(f);
    rewind(f);
    char *text = malloc(size + 1);
    text[fread(text, 1, size, f)] = 0;
    fclose(f);
    return text;
}

static void trim(const char **start, const char **end)
{
    while (*start < *end && isspace((unsigned char)**start)) (*start)++;
    while (*end > *start && isspace((unsigned char)(*end)[-1])) (*end)--;
}

static int same(const char *start, const char *end, const char *name)
{
    return (size_t)(end - start) == strlen(name) && strncasecmp(start, name, end - start) == 0;
}

struct place {
    const char *line, *next;        /* the key's line and the one after it */
    const char *value, *value_end;  /* its value, without blanks around it */
    const char *section_end;        /* after the section's last line that is not empty */
};

/* Looks for key in section; returns 1 when found. section_end stays NULL without the section. */
static int find(const char *text, const char *section, const char *key, struct place *at)
{
    int inside = 0;
    memset(at, 0, sizeof *at);
    for (const char *line = text; *line;) {
        const char *end = strchr(line, '\n');
        const char *next = end ? end + 1 : line + strlen(line);
        const char *start = line;
        end = end ? end : next;
        trim(&start, &end);
        if (start < end && *start == '[') {
            const char *name = start + 1, *close = memchr(start, ']', end - start);
            if (close) {
                trim(&name, &close);
                inside = same(name, close, section);
                if (inside) at->section_end = next;
            }
        } else if (inside && start < end) {
            const char *equals = memchr(start, '=', end - start), *name_end = equals;
            at->section_end = next;
            if (equals) {
                trim(&start, &name_end);
                if (same(start, name_end, key)) {
                    at->line = line;
                    at->next = next;
                    at->value = equals + 1;
                    at->value_end = end;
                    trim(&at->value, &at->value_end);
                    return 1;
                }
            }
        }
        line = next;
    }
    return 0;
}

unsigned int GetPrivateProfileStringA(const char *section, const char *key, const char *fallback,
                                      char *buffer, unsigned int size, const char *path)
{
    char *text = load(path);
    struct place at;
    const char *value = fallback ? fallback : "", *value_end;
    if (section && key && find(text, section, key, &at)) {
        value = at.value;
        value_end = at.value_end;
    } else {
        value_end = value + strlen(value);
        while (value_end > value && value_end[-1] == ' ') value_end--;
    }
    size_t length = 0;
    if (size > 0) {
        length = (size_t)(value_end - value) < size - 1 ? (size_t)(value_end - value) : size - 1;
        memcpy(buffer, value, length);
        buffer[length] = 0;
    }
    free(text);
    return (unsigned int)length;
}

/* With section, key and value all null (the launcher's flush alias passes them as 32-bit zeros)
   Windows only flushes its cache; this stand-in keeps none, so there is nothing to do. */
int WritePrivateProfileStringA(const char *section, const char *key, const char *value, const char *path)
{
    if ((uint32_t)(uintptr_t)section == 0 || !key || !value) return 0;
    char *text = load(path);
    struct place at;
    const char *keep_to, *keep_from;
    const char *before = "";
    int found = find(text, section, key, &at);
    if (found) {
        keep_to = at.line;
        keep_from = at.next;
    } else {
        keep_to = keep_from = at.section_end ? at.section_end : text + strlen(text);
        if (keep_to > text && keep_to[-1] != '\n') before = "\r\n";
    }
    FILE *f = open_ini(path, "wb");
    if (!f) {
        free(text);
        return 0;
    }
    fwrite(text, 1, keep_to - text, f);
    fputs(before, f);
    if (!found && !at.section_end) fprintf(f, "[%s]\r\n", section);
    fprintf(f, "%s=%s\r\n", key, value);
    fputs(keep_from, f);
    fclose(f);
    free(text);
    return 1;
}
