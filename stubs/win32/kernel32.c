/* Stand-in for kernel32.dll: the INI, file and version calls that GaldeMex's Declares use. */
#include <dirent.h>
#include <glob.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>
#include <unistd.h>

/* As Windows finds a file: a folder or name whose exact spelling is missing takes the entry that matches it ignoring case. */
static void match_case(char *path)
{
    char folder[4096], *name, *end, keep;
    DIR *dir;
    struct dirent *entry;
    for (name = path;; name = end + 1) {
        end = name + strcspn(name, "/");
        keep = *end;
        *end = 0;
        if (*name && access(path, F_OK) != 0) {
            snprintf(folder, sizeof folder, "%.*s", (int)(name - path), path);
            dir = opendir(*folder ? folder : ".");
            while (dir && (entry = readdir(dir)))
                if (strcasecmp(entry->d_name, name) == 0) {
                    memcpy(name, entry->d_name, end - name);
                    break;
                }
            if (dir)
                closedir(dir);
        }
        *end = keep;
        if (!keep)
            break;
    }
}

/* Windows path to a Unix one: backslashes become '/', the spelling is matched as above; a bare name stays in the current folder. */
static void unix_path(char *dst, const char *src, size_t size)
{
    char *p;
    snprintf(dst, size, "%s", src);
    for (p = dst; *p; p++)
        if (*p == '\\')
            *p = '/';
    match_case(dst);
}

static char *read_file(const char *path)
{
    FILE *f = fopen(path, "rb");
    char *text;
    long n;
    if (!f)
        return NULL;
    fseek(f, 0, SEEK_END);
    n = ftell(f);
    rewind(f);
    text = malloc(n + 1);
    n = fread(text, 1, n, f);
    text[n] = 0;
    fclose(f);
    return text;
}

static char *trim(char *s)
{
    char *end;
    while (*s == ' ' || *s == '\t')
        s++;
    end = s + strlen(s);
    while (end > s && (end[-1] == ' ' || end[-1] == '\t' || end[-1] == '\r'))
        *--end = 0;
    return s;
}

/* Next line of text (cut at '\n', which it replaces by 0); *rest moves past it. NULL at the end. */
static char *next_line(char **rest)
{
    char *line = *rest, *nl;
    if (!line || !*line)
        return NULL;
    nl = strchr(line, '\n');
    if (nl) {
        *nl = 0;
        *rest = nl + 1;
    } else {
        *rest = line + strlen(line);
    }
    return line;
}

/* "[name]" gives name (cut in place), anything else NULL. */
static char *section_name(char *line)
{
    char *end;
    if (*line != '[')
        return NULL;
    end = strchr(line, ']');
    if (end)
        *end = 0;
    return trim(line + 1);
}

/* "key=value" gives key (cut in place) and *value, anything else NULL. */
static char *key_name(char *line, char **value)
{
    char *eq = strchr(line, '=');
    if (*line == ';' || !eq)
        return NULL;
    *eq = 0;
    *value = trim(eq + 1);
    return trim(line);
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *def, char *buf, int size, const char *file)
{
    char path[4096], *text, *rest, *line, *name, *value, *found = NULL;
    int in_section = 0, n;
    if (size <= 0)
        return 0;
    unix_path(path, file, sizeof path);
    text = rest = read_file(path);
    while (section && key && !found && (line = next_line(&rest))) {
        line = trim(line);
        if ((name = section_name(line)))
            in_section = strcasecmp(name, section) == 0;
        else if (in_section && (name = key_name(line, &value)) && strcasecmp(name, key) == 0)
            found = value;
    }
    if (found) {
        n = strlen(found);
        if (n >= 2 && (found[0] == '"' || found[0] == '\'') && found[n - 1] == found[0]) {
            found++;
            n -= 2;
        }
    } else {
        found = (char *)(def ? def : "");
        n = strlen(found);
        while (n > 0 && found[n - 1] == ' ')
            n--;
    }
    if (n > size - 1)
        n = size - 1;
    memcpy(buf, found, n);
    buf[n] = 0;
    free(text);
    return n;
}

/* Sets key=value in the section (made if missing), or deletes the key when value is NULL; the rest of the file stays. */
int WritePrivateProfileStringA(const char *section, const char *key, const char *value, const char *file)
{
    char path[4096], *text, *rest, *line, *copy, *name, *v;
    int in_section = 0, done = 0;
    FILE *f;
    if (!section || !key)
        return 0;
    unix_path(path, file, sizeof path);
    text = rest = read_file(path);
    f = fopen(path, "wb");
    if (!f) {
        free(text);
        return 0;
    }
    while ((line = next_line(&rest))) {
        copy = strdup(line);
        if ((name = section_name(trim(copy)))) {
            if (in_section && !done && value)
                fprintf(f, "%s=%s\r\n", key, value);
            if (in_section)
                done = 1;
            in_section = strcasecmp(name, section) == 0;
        } else if (in_section && !done && (name = key_name(trim(copy), &v)) && strcasecmp(name, key) == 0) {
            if (value)
                fprintf(f, "%s=%s\r\n", key, value);
            done = 1;
            free(copy);
            continue;
        }
        free(copy);
        fprintf(f, "%s\n", line);
    }
    if (!done && value) {
        if (!in_section)
            fprintf(f, "[%s]\r\n", section);
        fprintf(f, "%s=%s\r\n", key, value);
    }
    free(text);
    return fclose(f) == 0;
}

/* WIN32_FIND_DATAA as General.vb declares it. */
struct find_data {
    unsigned attributes;
    unsigned times[6];
    unsigned size_high, size_low;
    unsigned reserved[2];
    char name[260];
    char alternate[14];
};

/* Wildcards allowed; a match (file or folder) gives handle 1, none gives -1 (INVALID_HANDLE_VALUE). */
int FindFirstFileA(const char *pattern, struct find_data *data)
{
    char path[4096];
    const char *base;
    struct stat st;
    glob_t g;
    unix_path(path, pattern, sizeof path);
    if (glob(path, 0, NULL, &g) != 0)
        return -1;
    memset(data, 0, sizeof *data);
    if (stat(g.gl_pathv[0], &st) == 0) {
        data->attributes = S_ISDIR(st.st_mode) ? 0x10 : 0x80;
        data->size_low = (unsigned)st.st_size;
        data->size_high = (unsigned)((unsigned long long)st.st_size >> 32);
    }
    base = strrchr(g.gl_pathv[0], '/');
    snprintf(data->name, sizeof data->name, "%s", base ? base + 1 : g.gl_pathv[0]);
    globfree(&g);
    return 1;
}

int FindClose(int handle)
{
    return handle != -1;
}

int CopyFileA(const char *from, const char *to, int fail_if_exists)
{
    char src[4096], dst[4096], chunk[65536];
    FILE *in, *out;
    size_t n;
    int ok = 1;
    unix_path(src, from, sizeof src);
    unix_path(dst, to, sizeof dst);
    if (fail_if_exists && access(dst, F_OK) == 0)
        return 0;
    in = fopen(src, "rb");
    if (!in)
        return 0;
    out = fopen(dst, "wb");
    if (!out) {
        fclose(in);
        return 0;
    }
    while ((n = fread(chunk, 1, sizeof chunk, in)) > 0)
        if (fwrite(chunk, 1, n, out) != n)
            ok = 0;
    fclose(in);
    return fclose(out) == 0 && ok;
}

int DeleteFileA(const char *name)
{
    char path[4096];
    unix_path(path, name, sizeof path);
    return unlink(path) == 0;
}

/* OSVERSIONINFOA as General.vb declares it; answers as Windows XP (5.1.2600). The size field is not checked:
   under Mono, Len(os) gives 24, while the marshalled structure has its full 148 bytes. */
struct os_version_info {
    unsigned size, major, minor, build, platform;
    char service_pack[128];
};

int GetVersionExA(struct os_version_info *info)
{
    info->major = 5;
    info->minor = 1;
    info->build = 2600;
    info->platform = 2;
    snprintf(info->service_pack, sizeof info->service_pack, "Service Pack 3");
    return 1;
}
