/* Stand-in for the RTPatch engine's patchw32.dll (RTPatchApply32), which can't be had; built as
 * libpatchw32.so and mapped by PTCHMGR2.exe.config (<dllmap>). It applies this stand-in's own
 * patch form, not RTPatch's: the first line of a .RTP file names the file to write (relative to
 * the folder being patched), the rest is that file's new content. The command line is
 * "[-options] <folder> <patch file>". The callback gets id 6 with the patch's size (an int the
 * lparam points to), then id 7 with the file name, as the caller expects. Returns 0 when the file
 * was written, else the engine's codes: 4 folder missing, 6 patch missing, 7 patch corrupt,
 * 19 error writing the new file. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>

typedef void *(*rtp_callback)(int id, void *lparam);

static void unix_path(char *path)
{
    for (char *c = path; *c; c++)
        if (*c == '\\')
            *c = '/';
}

int RTPatchApply32(const char *cmdline, rtp_callback callback, int wait_flag)
{
    char *args = strdup(cmdline ? cmdline : ""), *folder = NULL, *patch = NULL;
    (void)wait_flag;
    for (char *tok = strtok(args, " "); tok; tok = strtok(NULL, " ")) {
        if (*tok == '-') continue;
        if (!folder) folder = tok; else patch = tok;
    }
    struct stat st;
    if (folder) unix_path(folder);
    if (!folder || stat(folder, &st) != 0 || !S_ISDIR(st.st_mode)) { free(args); return 4; }
    if (!patch) { free(args); return 6; }
    unix_path(patch);
    FILE *in = fopen(patch, "rb");
    if (!in) { free(args); return 6; }

    char name[1024];
    if (!fgets(name, sizeof name, in)) { fclose(in); free(args); return 7; }
    long body = ftell(in);
    name[strcspn(name, "\r\n")] = 0;
    unix_path(name);
    if (!*name || *name == '/' || strstr(name, "..")) { fclose(in); free(args); return 7; }

    fseek(in, 0, SEEK_END);
    int total = (int)ftell(in);
    fseek(in, body, SEEK_SET);
    if (callback) callback(6, &total);
    if (callback) callback(7, name);

    size_t len = strlen(folder) + strlen(name) + 2;
    char *target = malloc(len);
    snprintf(target, len, "%s/%s", folder, name);
    FILE *out = fopen(target, "wb");
    int rc = out ? 0 : 19;
    char buf[8192];
    size_t n;
    while (out && (n = fread(buf, 1, sizeof buf, in)) > 0)
        if (fwrite(buf, 1, n, out) != n) rc = 19;
    if (out && fclose(out) != 0) rc = 19;
    fclose(in);
    free(target);
    free(args);
    return rc;
}
