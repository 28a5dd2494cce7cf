/* Stand-in for the registry calls of Windows' advapi32.dll that CRegSettings declares.
 * The registry lives in files under the folder that the environment variable REGISTRY_STUB_DIR
 * names (by default ~/.registry-stub): a folder per hive (HKEY_CLASSES_ROOT, HKEY_CURRENT_USER,
 * HKEY_LOCAL_MACHINE), a folder per key, and a file per value, named "=" and the hex of its
 * lower-case name, holding its type, its name and its data. Names match without regard to case. */
#include <ctype.h>
#include <dirent.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>
#include <unistd.h>

#define ERROR_SUCCESS 0
#define ERROR_FILE_NOT_FOUND 2
#define ERROR_ACCESS_DENIED 5
#define ERROR_INVALID_HANDLE 6
#define ERROR_OUTOFMEMORY 14
#define ERROR_MORE_DATA 234
#define ERROR_NO_MORE_ITEMS 259
#define REG_SZ 1
#define PATH_SIZE 4096

static char *open_keys[256]; /* the folder of each open key; its handle is its index + 1 */

/* The folder of a hive or an open key; 0 for an unknown handle. */
static int key_folder(int hkey, char *out)
{
    static const char *hives[] = {"HKEY_CLASSES_ROOT", "HKEY_CURRENT_USER", "HKEY_LOCAL_MACHINE"};
    unsigned h = (unsigned)hkey - 0x80000000u;
    if (h < 3) {
        const char *root = getenv("REGISTRY_STUB_DIR");
        if (root && *root)
            snprintf(out, PATH_SIZE, "%s/%s", root, hives[h]);
        else
            snprintf(out, PATH_SIZE, "%s/.registry-stub/%s", getenv("HOME") ? getenv("HOME") : ".", hives[h]);
        return 1;
    }
    if (hkey < 1 || hkey > 256 || !open_keys[hkey - 1])
        return 0;
    snprintf(out, PATH_SIZE, "%s", open_keys[hkey - 1]);
    return 1;
}

static int is_folder(const char *path)
{
    struct stat st;
    return stat(path, &st) == 0 && S_ISDIR(st.st_mode);
}

static void make_folders(char *path)
{
    for (char *p = path + 1; *p; p++)
        if (*p == '/') {
            *p = 0;
            mkdir(path, 0755);
            *p = '/';
        }
    mkdir(path, 0755);
}

/* Follows the backslash-separated parts of sub from the folder in path, each matched without regard
 * to case; with create, makes the parts that are missing. 1 where the key is there at the end. */
static int walk(char *path, const char *sub, int create, int *created)
{
    if (create)
        make_folders(path);
    while (sub && *sub) {
        size_t len = strcspn(sub, "\\");
        if (len > 0) {
            char part[256] = "";
            snprintf(part, sizeof part, "%.*s", (int)len, sub);
            DIR *d = opendir(path);
            struct dirent *e;
            while (d && (e = readdir(d)))
                if (strcasecmp(e->d_name, part) == 0) {
                    strcpy(part, e->d_name);
                    break;
                }
            if (d)
                closedir(d);
            strncat(path, "/", PATH_SIZE - strlen(path) - 1);
            strncat(path, part, PATH_SIZE - strlen(path) - 1);
            if (!is_folder(path)) {
                if (!create || mkdir(path, 0755) != 0)
                    return 0;
                if (created)
                    *created = 1;
            }
        }
        sub += len;
        if (*sub)
            sub++;
    }
    return is_folder(path);
}

static int new_handle(const char *path, int *result)
{
    for (int i = 0; i < 256; i++)
        if (!open_keys[i]) {
            open_keys[i] = strdup(path);
            *result = i + 1;
            return ERROR_SUCCESS;
        }
    return ERROR_OUTOFMEMORY;
}

/* The file of a value: "=" and the hex of its lower-case name; a NULL name is the default value. */
static int value_file(int hkey, const char *name, char *out)
{
    if (!key_folder(hkey, out) || !is_folder(out))
        return 0;
    strncat(out, "/=", PATH_SIZE - strlen(out) - 1);
    for (const char *p = name ? name : ""; *p && strlen(out) < PATH_SIZE - 3; p++)
        sprintf(out + strlen(out), "%02x", (unsigned char)tolower((unsigned char)*p));
    return 1;
}

/* Reads a value file: its type, its name and its data (malloc'd, with room for one more byte). */
static int read_value(const char *file, int *type, char *name, unsigned char **data, int *size)
{
    FILE *f = fopen(file, "rb");
    if (!f)
        return 0;
    fseek(f, 0, SEEK_END);
    long n = ftell(f);
    fseek(f, 0, SEEK_SET);
    unsigned char *all = malloc(n + 1);
    if (fread(all, 1, n, f) != (size_t)n || n < 5) {
        fclose(f);
        free(all);
        return 0;
    }
    fclose(f);
    memcpy(type, all, 4);
    size_t len = strnlen((char *)all + 4, n - 4);
    snprintf(name, 256, "%s", (char *)all + 4);
    *size = (int)(n - 5 - len);
    *data = malloc(*size + 1);
    memcpy(*data, all + 5 + len, *size);
    free(all);
    return 1;
}

/* The sorted names of the subkeys (folders) or value files ("=" names) in a key's folder. */
static int list_entries(const char *path, int values, char ***names)
{
    char entry[PATH_SIZE + 256];
    int n = 0;
    *names = NULL;
    DIR *d = opendir(path);
    struct dirent *e;
    if (!d)
        return -1;
    while ((e = readdir(d))) {
        if (strcmp(e->d_name, ".") == 0 || strcmp(e->d_name, "..") == 0)
            continue;
        snprintf(entry, sizeof entry, "%s/%s", path, e->d_name);
        if (values ? (e->d_name[0] == '=' && !is_folder(entry)) : is_folder(entry)) {
            *names = realloc(*names, (n + 1) * sizeof(char *));
            (*names)[n++] = strdup(values ? entry : e->d_name);
        }
    }
    closedir(d);
    for (int i = 1; i < n; i++)
        for (int j = i; j > 0 && strcasecmp((*names)[j - 1], (*names)[j]) > 0; j--) {
            char *t = (*names)[j];
            (*names)[j] = (*names)[j - 1];
            (*names)[j - 1] = t;
        }
    return n;
}

static void free_entries(char **names, int n)
{
    for (int i = 0; i < n; i++)
        free(names[i]);
    free(names);
}

int RegOpenKeyExA(int hkey, const char *sub, int options, int sam, int *result)
{
    char path[PATH_SIZE];
    if (!key_folder(hkey, path))
        return ERROR_INVALID_HANDLE;
    if (!walk(path, sub, 0, NULL))
        return ERROR_FILE_NOT_FOUND;
    return new_handle(path, result);
}

int RegCreateKeyExA(int hkey, const char *sub, int reserved, const char *cls, int options, int sam,
                    int *security, int *result, int *disposition)
{
    char path[PATH_SIZE];
    int created = 0;
    if (!key_folder(hkey, path))
        return ERROR_INVALID_HANDLE;
    if (!walk(path, sub, 1, &created))
        return ERROR_ACCESS_DENIED;
    if (disposition)
        *disposition = created ? 1 : 2; /* REG_CREATED_NEW_KEY, REG_OPENED_EXISTING_KEY */
    return new_handle(path, result);
}

int RegCloseKey(int hkey)
{
    if (hkey >= 1 && hkey <= 256 && open_keys[hkey - 1]) {
        free(open_keys[hkey - 1]);
        open_keys[hkey - 1] = NULL;
    }
    return ERROR_SUCCESS;
}

/* With no buffer, reports the size of the data, which for REG_SZ counts its terminating null. */
int RegQueryValueExA(int hkey, const char *name, int *reserved, int *type, unsigned char *data, int *size)
{
    char file[PATH_SIZE], stored[256];
    unsigned char *value;
    int t, n;
    if (!value_file(hkey, name, file) || !read_value(file, &t, stored, &value, &n))
        return ERROR_FILE_NOT_FOUND;
    if (t == REG_SZ && (n == 0 || value[n - 1] != 0))
        value[n++] = 0;
    int rc = ERROR_SUCCESS;
    if (type)
        *type = t;
    if (data && size && *size < n)
        rc = ERROR_MORE_DATA;
    else if (data)
        memcpy(data, value, n);
    if (size)
        *size = n;
    free(value);
    return rc;
}

/* REG_SZ text is stored up to its terminating null, as the caller's byte count can differ from the
 * bytes that the run-time hands on for its characters. */
int RegSetValueExA(int hkey, const char *name, int reserved, int type, const unsigned char *data, int size)
{
    char file[PATH_SIZE];
    if (!value_file(hkey, name, file))
        return ERROR_INVALID_HANDLE;
    if (type == REG_SZ)
        size = data ? (int)strlen((const char *)data) + 1 : 0;
    FILE *f = fopen(file, "wb");
    if (!f)
        return ERROR_ACCESS_DENIED;
    fwrite(&type, 4, 1, f);
    fwrite(name ? name : "", 1, strlen(name ? name : "") + 1, f);
    if (size > 0)
        fwrite(data, 1, size, f);
    fclose(f);
    return ERROR_SUCCESS;
}

int RegDeleteValueA(int hkey, const char *name)
{
    char file[PATH_SIZE];
    if (!value_file(hkey, name, file) || unlink(file) != 0)
        return ERROR_FILE_NOT_FOUND;
    return ERROR_SUCCESS;
}

/* Deletes a key with its values; a key that still holds subkeys is refused, as on Windows NT. */
int RegDeleteKeyA(int hkey, const char *sub)
{
    char path[PATH_SIZE];
    char **names;
    int n;
    if (!key_folder(hkey, path))
        return ERROR_INVALID_HANDLE;
    if (!sub || !*sub || !walk(path, sub, 0, NULL))
        return ERROR_FILE_NOT_FOUND;
    n = list_entries(path, 0, &names);
    free_entries(names, n);
    if (n == 0) {
        n = list_entries(path, 1, &names);
        for (int i = 0; i < n; i++)
            unlink(names[i]);
        free_entries(names, n);
    }
    return rmdir(path) == 0 ? ERROR_SUCCESS : ERROR_ACCESS_DENIED;
}

/* Gives the name of the value at index; *length is the buffer's size in, the name's length out. */
int RegEnumValueA(int hkey, int index, char *name, int *length, int *reserved, int *type,
                  unsigned char *data, int *size)
{
    char path[PATH_SIZE], **files, stored[256];
    unsigned char *value;
    int t, n, count = key_folder(hkey, path) ? list_entries(path, 1, &files) : -1;
    if (count < 0)
        return ERROR_INVALID_HANDLE;
    int rc = ERROR_NO_MORE_ITEMS;
    if (index >= 0 && index < count && read_value(files[index], &t, stored, &value, &n)) {
        free(value);
        rc = ERROR_MORE_DATA;
        if ((int)strlen(stored) < *length) {
            strcpy(name, stored);
            rc = ERROR_SUCCESS;
        }
        *length = (int)strlen(stored);
    }
    free_entries(files, count);
    return rc;
}

int RegEnumKeyA(int hkey, int index, char *name, int size)
{
    char path[PATH_SIZE], **keys;
    int count = key_folder(hkey, path) ? list_entries(path, 0, &keys) : -1;
    if (count < 0)
        return ERROR_INVALID_HANDLE;
    int rc = ERROR_NO_MORE_ITEMS;
    if (index >= 0 && index < count) {
        rc = ERROR_MORE_DATA;
        if ((int)strlen(keys[index]) < size) {
            strcpy(name, keys[index]);
            rc = ERROR_SUCCESS;
        }
    }
    free_entries(keys, count);
    return rc;
}
