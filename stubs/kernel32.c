/* Stand-in for the two profile functions of Windows' KERNEL32.DLL that aftamaini.vb declares,
   GetPrivateProfileString and WritePrivateProfileString, which are not on this machine. The
   program's config file maps KERNEL32.DLL to this library. It keeps Windows' INI format:
   "[section]" and "key=value" lines, names matched without regard to case. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

/* The program joins paths with "\"; this machine's separator is "/". */
static FILE *open_profile(const char *name, const char *mode)
{
    char path[4096];
    size_t i;
    for (i = 0; name[i] && i < sizeof path - 1; i++)
        path[i] = name[i] == '\\' ? '/' : name[i];
    path[i] = 0;
    return fopen(path, mode);
}

static char *trim(char *s)
{
    char *end;
    if (strncmp(s, "\xEF\xBB\xBF", 3) == 0) s += 3; /* a UTF-8 byte order mark */
    while (*s == ' ' || *s == '\t') s++;
    end = s + strlen(s);
    while (end > s && strchr(" \t\r\n", end[-1])) *--end = 0;
    return s;
}

/* Mono hands each string argument of a VB Declare back to the caller's variable after the call,
   decoding exactly as many bytes as the string has UTF-16 characters, and throws when those bytes
   end inside a multi-byte UTF-8 character. Zeroing them from the last whole character on keeps
   the call from throwing; the variables handed back are ByVal copies the program drops. */
static void end_on_whole_character(char *s)
{
    size_t units = 0, bytes, cut;
    if (!s) return;
    for (bytes = 0; s[bytes]; bytes++)
        if (((unsigned char)s[bytes] & 0xC0) != 0x80) units += (unsigned char)s[bytes] >= 0xF0 ? 2 : 1;
    if (units == bytes) return;
    for (cut = units; cut > 0 && ((unsigned char)s[cut] & 0xC0) == 0x80; cut--)
        ;
    memset(s + cut, 0, units - cut);
}

/* The value of key in section, or NULL. line is the caller's buffer. */
static char *find_value(FILE *f, const char *section, const char *key, char *line, int size)
{
    int in_section = 0;
    while (fgets(line, size, f)) {
        char *s = trim(line), *eq;
        if (*s == '[') {
            char *close = strchr(s, ']');
            if (close) *close = 0;
            in_section = strcasecmp(trim(s + 1), section) == 0;
        } else if (in_section && (eq = strchr(s, '=')) != NULL) {
            *eq = 0;
            if (strcasecmp(trim(s), key) == 0) return trim(eq + 1);
        }
    }
    return NULL;
}

/* Copies at most size - 1 bytes of the value, or of def when the key is missing, and returns
   the count copied. */
int GetPrivateProfileString(const char *section, const char *key, const char *def,
                            char *buffer, int size, const char *file)
{
    char line[4096];
    const char *value = NULL;
    int n;
    FILE *f = open_profile(file, "r");
    if (f) {
        value = find_value(f, section, key, line, sizeof line);
        fclose(f);
    }
    if (!value) value = def ? def : "";
    n = size <= 0 ? 0 : (int)strlen(value);
    if (n > size - 1) n = size - 1;
    if (size > 0) {
        memcpy(buffer, value, n);
        buffer[n] = 0;
    }
    end_on_whole_character((char *)section);
    end_on_whole_character((char *)key);
    end_on_whole_character((char *)def);
    end_on_whole_character((char *)file);
    return n;
}

/* Sets key=value in section, adding the file, the section or the key where missing.
   Returns nonzero on success. */
int WritePrivateProfileString(const char *section, const char *key, const char *value,
                              const char *file)
{
    char line[4096], copy[4096];
    char *old = NULL;
    size_t len = 0, cap = 0;
    int in_section = 0, done = 0, written = 0;
    FILE *f = open_profile(file, "r");

    if (f) {
        while (fgets(line, sizeof line, f)) {
            char *s, *eq;
            size_t n;
            strcpy(copy, line);
            s = trim(copy);
            if (*s == '[') {
                char *close = strchr(s, ']');
                if (close) *close = 0;
                if (in_section && !done) {
                    n = (size_t)snprintf(NULL, 0, "%s=%s\r\n", key, value);
                    if (len + n + 1 > cap) old = realloc(old, cap = (len + n + 1) * 2);
                    sprintf(old + len, "%s=%s\r\n", key, value);
                    len += n;
                    done = 1;
                }
                in_section = strcasecmp(trim(s + 1), section) == 0;
            } else if (in_section && !done && (eq = strchr(s, '=')) != NULL) {
                *eq = 0;
                if (strcasecmp(trim(s), key) == 0) {
                    snprintf(line, sizeof line, "%s=%s\r\n", key, value);
                    done = 1;
                }
            }
            n = strlen(line);
            if (len + n + 1 > cap) old = realloc(old, cap = (len + n + 1) * 2);
            memcpy(old + len, line, n + 1);
            len += n;
        }
        fclose(f);
    }
    f = open_profile(file, "w");
    if (f) {
        if (len) fwrite(old, 1, len, f);
        if (!done) {
            if (len && old[len - 1] != '\n') fputs("\r\n", f);
            if (!in_section) fprintf(f, "[%s]\r\n", section);
            fprintf(f, "%s=%s\r\n", key, value);
        }
        written = fclose(f) == 0;
    }
    free(old);
    end_on_whole_character((char *)section);
    end_on_whole_character((char *)key);
    end_on_whole_character((char *)value);
    end_on_whole_character((char *)file);
    return written;
}
