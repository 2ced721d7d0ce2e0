/* Stand-in for the three kernel32.dll calls of BackupRestore's Win32FileOperations (CreateFile,
 * CloseHandle, DeleteFile), built as libkernel32.so and mapped by the program's .config
 * (<dllmap>). Paths may hold backslashes; they become slashes. The share mode is kept with
 * advisory locks: FILE_SHARE_NONE takes an exclusive lock, a read share a shared one, so a file
 * another caller holds fails with a sharing violation (errno EWOULDBLOCK). The last error is 0 on
 * success (183, ERROR_ALREADY_EXISTS, when CREATE_ALWAYS or OPEN_ALWAYS found the file) and errno
 * on failure. */
#include <errno.h>
#include <fcntl.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <sys/file.h>
#include <sys/stat.h>
#include <unistd.h>

#define GENERIC_READ 0x80000000u
#define GENERIC_WRITE 0x40000000u
#define CREATE_NEW 1
#define CREATE_ALWAYS 2
#define OPEN_EXISTING 3
#define OPEN_ALWAYS 4
#define TRUNCATE_EXISTING 5

static char *unix_path(const char *path)
{
    char *copy = strdup(path ? path : "");
    for (char *c = copy; *c; c++)
        if (*c == '\\')
            *c = '/';
    return copy;
}

intptr_t CreateFile(const char *name, uint32_t access, uint32_t share, void *security,
                    uint32_t disposition, uint32_t attributes, void *templ)
{
    int flags = (access & GENERIC_WRITE) ? ((access & GENERIC_READ) ? O_RDWR : O_WRONLY) : O_RDONLY;
    switch (disposition) {
    case CREATE_NEW: flags |= O_CREAT | O_EXCL; break;
    case CREATE_ALWAYS: flags |= O_CREAT | O_TRUNC; break;
    case OPEN_ALWAYS: flags |= O_CREAT; break;
    case TRUNCATE_EXISTING: flags |= O_TRUNC; break;
    default: break;
    }
    char *path = unix_path(name);
    struct stat st;
    int existed = (disposition == CREATE_ALWAYS || disposition == OPEN_ALWAYS) && stat(path, &st) == 0;
    int fd = open(path, flags, 0666);
    free(path);
    if (fd < 0)
        return -1;
    if (flock(fd, (share == 0 ? LOCK_EX : LOCK_SH) | LOCK_NB) != 0) {
        int error = errno;
        close(fd);
        errno = error;
        return -1;
    }
    errno = existed ? 183 : 0;
    return fd;
}

intptr_t CreateFileA(const char *name, uint32_t access, uint32_t share, void *security,
                     uint32_t disposition, uint32_t attributes, void *templ)
{
    return CreateFile(name, access, share, security, disposition, attributes, templ);
}

int CloseHandle(intptr_t handle)
{
    return handle >= 0 && close((int)handle) == 0;
}

int DeleteFile(const char *name)
{
    char *path = unix_path(name);
    int ok = unlink(path) == 0;
    free(path);
    return ok;
}

int DeleteFileA(const char *name)
{
    return DeleteFile(name);
}
