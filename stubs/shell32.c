/* Stand-in for Windows' shell32.dll, which is not to be had here: SHFileOperationA alone, as the
   editor calls it after a join. FO_DELETE with FOF_ALLOWUNDO moves each named file to the
   freedesktop trash ($XDG_DATA_HOME/Trash, else ~/.local/share/Trash); without it the file is
   deleted. Returns 0 on success, non-zero on failure. */
#include <errno.h>
#include <limits.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>
#include <time.h>
#include <unistd.h>
#include <fcntl.h>

#define FO_DELETE 3
#define FOF_ALLOWUNDO 0x40

/* The structure as Mono marshals the editor's SHFILEOPSTRUCT on 64-bit. */
typedef struct {
    int hwnd;
    int wFunc;
    const char *pFrom;
    const char *pTo;
    short fFlags;
    int fAnyOperationsAborted;
    int hNameMappings;
    const char *lpszProgressTitle;
} SHFILEOPSTRUCT;

static int make_dirs(char *path)
{
    char *p;
    for (p = path + 1; *p; p++) {
        if (*p == '/') {
            *p = 0;
            if (mkdir(path, 0700) != 0 && errno != EEXIST) return -1;
            *p = '/';
        }
    }
    return mkdir(path, 0700) != 0 && errno != EEXIST ? -1 : 0;
}

static int trash(const char *path)
{
    char trash_dir[PATH_MAX], dir[PATH_MAX], full[PATH_MAX], name[PATH_MAX];
    char target[PATH_MAX], info[PATH_MAX], date[32];
    const char *data = getenv("XDG_DATA_HOME"), *base, *c;
    time_t now = time(NULL);
    FILE *out;
    int n, fd = -1;

    if (data && *data) snprintf(trash_dir, sizeof trash_dir, "%s/Trash", data);
    else snprintf(trash_dir, sizeof trash_dir, "%s/.local/share/Trash", getenv("HOME"));
    snprintf(dir, sizeof dir, "%s/files", trash_dir);
    if (make_dirs(dir) != 0) return -1;
    snprintf(dir, sizeof dir, "%s/info", trash_dir);
    if (make_dirs(dir) != 0) return -1;
    if (!realpath(path, full)) return -1;
    base = strrchr(full, '/') + 1;
    /* A name already in the trash gets a number: "clip.mpg", then "clip.mpg.2", ... */
    for (n = 1; fd < 0 && n < 1000; n++) {
        if (n == 1) snprintf(name, sizeof name, "%s", base);
        else snprintf(name, sizeof name, "%s.%d", base, n);
        snprintf(info, sizeof info, "%s/info/%s.trashinfo", trash_dir, name);
        fd = open(info, O_WRONLY | O_CREAT | O_EXCL, 0600);
    }
    if (fd < 0) return -1;
    strftime(date, sizeof date, "%Y-%m-%dT%H:%M:%S", localtime(&now));
    out = fdopen(fd, "w");
    fputs("[Trash Info]\nPath=", out);
    for (c = full; *c; c++) {
        if (strchr("/-_.~", *c) || (*c >= '0' && *c <= '9') || ((*c | 32) >= 'a' && (*c | 32) <= 'z'))
            fputc(*c, out);
        else
            fprintf(out, "%%%02X", (unsigned char)*c);
    }
    fprintf(out, "\nDeletionDate=%s\n", date);
    fclose(out);
    snprintf(target, sizeof target, "%s/files/%s", trash_dir, name);
    if (rename(full, target) != 0) {
        unlink(info);
        return -1;
    }
    return 0;
}

int SHFileOperationA(SHFILEOPSTRUCT *op)
{
    const char *name;
    int result = 0;

    if (op->wFunc != FO_DELETE) return 1;
    /* pFrom holds names each ended by a null, the list by a second one. */
    for (name = op->pFrom; *name; name += strlen(name) + 1) {
        if (op->fFlags & FOF_ALLOWUNDO) {
            if (trash(name) != 0) result = 1;
        } else if (unlink(name) != 0) {
            result = 1;
        }
    }
    return result;
}
