/* Stand-in for kernel32, the Windows DLL whose two INI functions src/Module2.vb declares: built
   into libkernel32.so for Mono on Linux. The INI parsing and writing is Debian's iniparser's. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <unistd.h>
#include <iniparser/iniparser.h>

/* Paths come with backslashes; read them as Mono does with MONO_IOMAP=all. */
static char *unix_path(const char *path)
{
    char *copy = strdup(path), *c;
    for (c = copy; *c; c++)
        if (*c == '\\')
            *c = '/';
    return copy;
}

/* The file's entries, or none where the file is missing. */
static dictionary *load(const char *path)
{
    dictionary *d = access(path, F_OK) == 0 ? iniparser_load(path) : NULL;
    return d ? d : dictionary_new(0);
}

/* iniparser names a key "section:key". */
static char *entry(const char *section, const char *key)
{
    char *name = malloc(strlen(section) + strlen(key) + 2);
    sprintf(name, "%s:%s", section, key);
    return name;
}

int GetPrivateProfileString(const char *section, const char *key, const char *def,
                            char *buffer, int size, const char *file)
{
    char *path = unix_path(file), *name = entry(section, key);
    dictionary *d = load(path);
    const char *value = iniparser_getstring(d, name, def);
    int copied = 0;
    if (size > 0) {
        copied = (int)strlen(value);
        if (copied >= size)
            copied = size - 1;
        memcpy(buffer, value, copied);
        buffer[copied] = '\0';
    }
    iniparser_freedict(d);
    free(name);
    free(path);
    return copied;
}

int WritePrivateProfileStringA(const char *section, const char *key, const char *value,
                               const char *file)
{
    char *path = unix_path(file), *name = entry(section, key);
    dictionary *d = load(path);
    FILE *out = NULL;
    int ok = iniparser_set(d, section, NULL) == 0 && iniparser_set(d, name, value) == 0
             && (out = fopen(path, "w")) != NULL;
    if (ok) {
        iniparser_dump_ini(d, out);
        ok = fclose(out) == 0;
    }
    iniparser_freedict(d);
    free(name);
    free(path);
    return ok;
}
