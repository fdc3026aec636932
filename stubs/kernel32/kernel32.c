/* Stand-in for Windows' kernel32: the two INI file calls that FileToImage's Module1 declares,
   GetPrivateProfileStringA and WritePrivateProfileStringA, built as libkernel32.so for Mono. */
#define _GNU_SOURCE
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

/* Where [section] stands in an INI text: its first line, the end of its last non-blank line,
   and the line of key under it with that line's end and the start of its value. */
struct spot { char *section, *section_end, *line, *line_end, *value; };

static const char *trim(const char *s, size_t *len)
{
    while (*len && isspace((unsigned char)*s)) s++, (*len)--;
    while (*len && isspace((unsigned char)s[*len - 1])) (*len)--;
    return s;
}

/* Whether s[0..len), trimmed, is name, regardless of case. */
static int same(const char *s, size_t len, const char *name)
{
    s = trim(s, &len);
    return len == strlen(name) && strncasecmp(s, name, len) == 0;
}

/* The whole file, NUL-ended, or an empty text where it can't be read. */
static char *slurp(const char *file)
{
    FILE *f = fopen(file, "rb");
    long n = 0;
    if (f && fseek(f, 0, SEEK_END) == 0) n = ftell(f), rewind(f);
    char *text = malloc(n > 0 ? n + 1 : 1);
    n = f && n > 0 ? (long)fread(text, 1, n, f) : 0;
    text[n] = 0;
    if (f) fclose(f);
    return text;
}

static void find(char *text, const char *section, const char *key, struct spot *at)
{
    int in = 0;
    memset(at, 0, sizeof *at);
    for (char *p = text; *p; p = *p ? p + 1 : p) {
        char *end = strchrnul(p, '\n');
        size_t len = end - p;
        const char *t = trim(p, &len);
        const char *close = len && *t == '[' ? memchr(t, ']', len) : NULL;
        if (close) {
            in = !at->section && same(t + 1, close - t - 1, section);
            if (in) at->section = p, at->section_end = end;
        } else if (in && len) {
            const char *eq = memchr(t, '=', len);
            at->section_end = end;
            if (eq && !at->line && same(t, eq - t, key)) at->line = p, at->line_end = end, at->value = (char *)eq + 1;
        }
        p = end;
    }
}

long GetPrivateProfileStringA(const char *section, const char *key, const char *def, char *buffer, int size, const char *file)
{
    char *text = slurp(file);
    struct spot at;
    size_t len = strlen(def);
    const char *value = def;
    find(text, section, key, &at);
    if (at.line) len = at.line_end - at.value, value = trim(at.value, &len);
    if (size <= 0) len = 0;
    else if (len > (size_t)size - 1) len = size - 1;
    memcpy(buffer, value, len);
    if (size > 0) buffer[len] = 0;
    free(text);
    return (long)len;
}

long WritePrivateProfileStringA(const char *section, const char *key, const char *value, const char *file)
{
    char *text = slurp(file);
    struct spot at;
    FILE *f;
    find(text, section, key, &at);
    f = fopen(file, "wb");
    if (f && at.line)
        fprintf(f, "%.*s%s=%s%s", (int)(at.line - text), text, key, value, at.line_end);
    else if (f && at.section)
        fprintf(f, "%.*s\n%s=%s%s", (int)(at.section_end - text), text, key, value, at.section_end);
    else if (f)
        fprintf(f, "%s%s[%s]\n%s=%s\n", text, *text && text[strlen(text) - 1] != '\n' ? "\n" : "", section, key, value);
    free(text);
    return f && fclose(f) == 0;
}
