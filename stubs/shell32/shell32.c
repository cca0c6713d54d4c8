/* Stand-in for Windows shell32.dll's SHFileOperation (ANSI entry SHFileOperationA), for Mono on
 * Linux. Mapped by a <dllmap> in the calling assembly's .config. FO_DELETE only: with FOF_ALLOWUNDO
 * each file goes to the desktop trash (freedesktop.org layout, ~/.local/share/Trash), otherwise it
 * is deleted. Windows paths (backslashes) are turned into local ones. Returns 0 on success. */
#define _GNU_SOURCE
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>
#include <errno.h>
#include <limits.h>
#include <unistd.h>
#include <sys/stat.h>

#define FO_DELETE 3
#define FOF_ALLOWUNDO 0x40

/* Same layout as the caller's structure (sequential, natural alignment). */
typedef struct {
    int hwnd;
    int wFunc;
    const char *pFrom;
    const char *pTo;
    short fFlags;
    int fAnyOperationsAborted;
    int hNameMappings;
    const char *lpszProgressTitle;
} SHFILEOPSTRUCTA;

static void mkdirs(const char *path) {
    char tmp[PATH_MAX];
    snprintf(tmp, sizeof tmp, "%s", path);
    for (char *p = tmp + 1; *p; p++)
        if (*p == '/') { *p = 0; mkdir(tmp, 0700); *p = '/'; }
    mkdir(tmp, 0700);
}

static int trash(const char *path) {
    char base[PATH_MAX], files[PATH_MAX], info[PATH_MAX], target[PATH_MAX], infofile[PATH_MAX], full[PATH_MAX];
    const char *data = getenv("XDG_DATA_HOME"), *home = getenv("HOME");
    if (data && *data) snprintf(base, sizeof base, "%s/Trash", data);
    else snprintf(base, sizeof base, "%s/.local/share/Trash", home ? home : "/tmp");
    snprintf(files, sizeof files, "%s/files", base);
    snprintf(info, sizeof info, "%s/info", base);
    mkdirs(files); mkdirs(info);
    if (!realpath(path, full)) return errno ? errno : 1;
    const char *name = strrchr(full, '/'); name = name ? name + 1 : full;
    snprintf(target, sizeof target, "%s/%s", files, name);
    snprintf(infofile, sizeof infofile, "%s/%s.trashinfo", info, name);
    for (int n = 2; access(target, F_OK) == 0 || access(infofile, F_OK) == 0; n++) {
        snprintf(target, sizeof target, "%s/%s.%d", files, name, n);
        snprintf(infofile, sizeof infofile, "%s/%s.%d.trashinfo", info, name, n);
    }
    FILE *f = fopen(infofile, "w");
    if (!f) return errno ? errno : 1;
    char when[32]; time_t now = time(NULL);
    strftime(when, sizeof when, "%Y-%m-%dT%H:%M:%S", localtime(&now));
    fprintf(f, "[Trash Info]\nPath=%s\nDeletionDate=%s\n", full, when);
    fclose(f);
    if (rename(full, target) != 0) { int e = errno; unlink(infofile); return e ? e : 1; }
    return 0;
}

/* Windows' own layout: hwnd is pointer-sized (the 32-bit Integer above is how older declarations
 * give it). wFunc, which follows hwnd, tells the two apart. */
typedef struct {
    void *hwnd;
    int wFunc;
    const char *pFrom;
    const char *pTo;
    short fFlags;
    int fAnyOperationsAborted;
    void *hNameMappings;
    const char *lpszProgressTitle;
} SHFILEOPSTRUCTA_WIN;

static int delete_files(const char *from, short flags) {
    int result = 0;
    /* pFrom is a list of names, each ended by a null, the list by a second null. */
    for (const char *p = from; *p; p += strlen(p) + 1) {
        char path[PATH_MAX];
        snprintf(path, sizeof path, "%s", p);
        for (char *c = path; *c; c++) if (*c == '\\') *c = '/';
        int r = (flags & FOF_ALLOWUNDO) ? trash(path) : (unlink(path) == 0 ? 0 : errno);
        if (r) result = r;
    }
    return result;
}

int SHFileOperationA(SHFILEOPSTRUCTA *op) {
    if (!op) return 1;
    if (op->wFunc == FO_DELETE && op->pFrom) {
        op->fAnyOperationsAborted = 0;
        return delete_files(op->pFrom, op->fFlags);
    }
    SHFILEOPSTRUCTA_WIN *w = (SHFILEOPSTRUCTA_WIN *)op;
    if (w->wFunc != FO_DELETE || !w->pFrom) return 1;
    w->fAnyOperationsAborted = 0;
    return delete_files(w->pFrom, w->fFlags);
}
