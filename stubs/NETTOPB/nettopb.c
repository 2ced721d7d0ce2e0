/*
 * Stand-in for the tax program's native NETTOPB.DLL (Windows only, part of the tax program, not
 * available here). Written from its callers in the scheduler (007): only the calls it makes.
 *  - GetHelp(topic, hwnd): the tax program's help viewer; records "help <topic>" in the file
 *    NETTOPB_HELPLOG (else nettopb-help.log in the temp folder) and answers 1.
 *  - ZIPSEARCH(buf): the tax program's ZIP table; looks the five-digit ZIP in buf up in the
 *    text file NETTOPB_ZIPFILE (else zipcodes.txt beside this library), lines "ZIP|City|ST", and
 *    writes "City|ST" back into buf. The caller's buffer holds only as many characters as it
 *    passed in, so the answer is cut to that length; no match leaves buf blank.
 *  - GETEMAILLETTER(buf): fills the appointment letter from the fields
 *    first|last|id|street|city|st|zip|phone|date time|from name|company|preparer, as RTF, in
 *    place (cut to the buffer's length); answers 0 when the fields are not all there.
 *  - SendBelritecEmail(su70, prep, to, from, subject, text, err): sends one e-mail through the
 *    tax program's mail account. Here the mail goes to a local mail drop, not the internet: one
 *    file per message in NETTOPB_MAILDROP (else nettopb-mail in the temp folder). Answers 0, or 1
 *    with the reason in err. The scheduler passes the strings as char** (Mono cannot marshal the
 *    real DLL's ANSI BSTRs).
 *  - SendBelritecEmailAttachments(su70, prep, list, count, to, from, subject, text, err, hwnd):
 *    as SendBelritecEmail, with the attachments ("path|path|", count given) named in the message
 *    and copied into the mail drop beside it. A missing attachment fails the send (1, reason in err).
 *  - GetDMPath(id, path): the client's folder in the documents archive: NETTOPB_ARCHIVE (the
 *    archive root) joined with the nine-digit id; "No Path" when no root is set. Used by the
 *    documents manager's archive utility (018) and the DorteMex client (020).
 * Built by nettopb.targets (gcc -shared -fPIC); mapped for Mono by <dllmap> in the programs' .config files.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>
#include <time.h>
#include <unistd.h>

static const char *temp_dir(void)
{
    const char *t = getenv("TMPDIR");
    return (t && *t) ? t : "/tmp";
}

static void put_back(char *buf, const char *answer)
{
    size_t room = strlen(buf);
    size_t n = strlen(answer);
    if (n > room)
        n = room;
    memcpy(buf, answer, n);
    memset(buf + n, ' ', room - n);
}

int GetHelp(int topic, unsigned int hwnd)
{
    char path[4096];
    const char *log = getenv("NETTOPB_HELPLOG");
    if (!log || !*log) {
        snprintf(path, sizeof path, "%s/nettopb-help.log", temp_dir());
        log = path;
    }
    FILE *f = fopen(log, "a");
    if (!f)
        return 0;
    fprintf(f, "help %d window %u\n", topic, hwnd);
    fclose(f);
    return 1;
}

long ZIPSEARCH(char *buf)
{
    char zip[16], path[4096], line[512];
    const char *file = getenv("NETTOPB_ZIPFILE");
    if (!buf)
        return 0;
    snprintf(zip, sizeof zip, "%.5s", buf);
    if (!file || !*file) {
        Dl_info info;
        if (!dladdr((void *)ZIPSEARCH, &info) || !info.dli_fname)
            return 0;
        snprintf(path, sizeof path, "%s", info.dli_fname);
        char *slash = strrchr(path, '/');
        snprintf(slash ? slash + 1 : path, sizeof path - (slash ? (size_t)(slash + 1 - path) : 0), "zipcodes.txt");
        file = path;
    }
    put_back(buf, "");
    FILE *f = fopen(file, "r");
    if (!f)
        return 0;
    long found = 0;
    while (fgets(line, sizeof line, f)) {
        line[strcspn(line, "\r\n")] = 0;
        char *bar = strchr(line, '|');
        if (!bar || (size_t)(bar - line) != strlen(zip) || strncmp(line, zip, strlen(zip)) != 0)
            continue;
        put_back(buf, bar + 1);
        found = 1;
        break;
    }
    fclose(f);
    return found;
}

long GETEMAILLETTER(char *buf)
{
    char *copy, *field[12], *p, *next;
    int n = 0;
    if (!buf)
        return 0;
    copy = strdup(buf);
    if (!copy)
        return 0;
    for (p = copy; n < 12; p = next + 1) {
        next = strchr(p, '|');
        field[n++] = p;
        if (!next)
            break;
        *next = 0;
    }
    if (n < 12) {
        free(copy);
        return 0;
    }
    /* first last, date time, preparer, from name */
    size_t size = strlen(buf) + 64;
    char *letter = malloc(size);
    if (!letter) {
        free(copy);
        return 0;
    }
    snprintf(letter, size, "{\\rtf1 %s %s: appointment %s with %s. %s}", field[0], field[1], field[8], field[11], field[9]);
    put_back(buf, letter);
    free(letter);
    free(copy);
    return 1;
}

static void set_error(char **err, const char *message)
{
    if (!err)
        return;
    char *copy = strdup(message);
    if (copy)
        *err = copy;
}

int SendBelritecEmail(char **su70, char **prep, char **to, char **from, char **subject, char **text, char **err)
{
    static int counter;
    char dir[4096], path[4200];
    const char *drop = getenv("NETTOPB_MAILDROP");
    (void)su70;
    if (!to || !*to || !**to) {
        set_error(err, "No email address was given.");
        return 1;
    }
    if (drop && *drop)
        snprintf(dir, sizeof dir, "%s", drop);
    else
        snprintf(dir, sizeof dir, "%s/nettopb-mail", temp_dir());
    if (mkdir(dir, 0777) != 0 && errno != EEXIST) {
        set_error(err, "The mail drop folder can't be made.");
        return 1;
    }
    snprintf(path, sizeof path, "%s/mail-%ld-%d-%d.eml", dir, (long)time(NULL), (int)getpid(), ++counter);
    FILE *f = fopen(path, "w");
    if (!f) {
        set_error(err, "The mail drop folder can't be written.");
        return 1;
    }
    fprintf(f, "From: %s\r\n", (from && *from && **from) ? *from : ((prep && *prep) ? *prep : ""));
    fprintf(f, "To: %s\r\n", *to);
    fprintf(f, "Subject: %s\r\n\r\n", (subject && *subject) ? *subject : "");
    fprintf(f, "%s\r\n", (text && *text) ? *text : "");
    fclose(f);
    return 0;
}

static char *drop_dir(char *dir, size_t size, char **err)
{
    const char *drop = getenv("NETTOPB_MAILDROP");
    if (drop && *drop)
        snprintf(dir, size, "%s", drop);
    else
        snprintf(dir, size, "%s/nettopb-mail", temp_dir());
    if (mkdir(dir, 0777) != 0 && errno != EEXIST) {
        set_error(err, "The mail drop folder can't be made.");
        return NULL;
    }
    return dir;
}

static int copy_file(const char *from, const char *to)
{
    char block[8192];
    size_t n;
    FILE *in = fopen(from, "rb"), *out;
    if (!in)
        return 0;
    out = fopen(to, "wb");
    if (!out) {
        fclose(in);
        return 0;
    }
    while ((n = fread(block, 1, sizeof block, in)) > 0)
        fwrite(block, 1, n, out);
    fclose(in);
    fclose(out);
    return 1;
}

int SendBelritecEmailAttachments(char **su70, char **prep, char **list, int count, char **to, char **from,
                                 char **subject, char **text, char **err, unsigned int hwnd)
{
    static int counter;
    char dir[4096], path[4200], file[4400];
    char *copy, *p, *bar;
    int n = 0;
    (void)su70;
    (void)hwnd;
    if (!to || !*to || !**to) {
        set_error(err, "No email address was given.");
        return 1;
    }
    if (!drop_dir(dir, sizeof dir, err))
        return 1;
    copy = strdup((list && *list) ? *list : "");
    if (!copy)
        return 1;
    for (p = copy; *p && n < count; p = bar + 1, n++) {
        bar = strchr(p, '|');
        if (bar)
            *bar = 0;
        for (char *c = p; *c; c++)
            if (*c == '\\')
                *c = '/';
        if (access(p, R_OK) != 0) {
            set_error(err, "An attachment can't be read.");
            free(copy);
            return 1;
        }
        if (!bar)
            break;
    }
    snprintf(path, sizeof path, "%s/mail-%ld-%d-a%d", dir, (long)time(NULL), (int)getpid(), ++counter);
    mkdir(path, 0777);
    snprintf(file, sizeof file, "%s.eml", path);
    FILE *f = fopen(file, "w");
    if (!f) {
        set_error(err, "The mail drop folder can't be written.");
        free(copy);
        return 1;
    }
    fprintf(f, "From: %s\r\n", (from && *from && **from) ? *from : ((prep && *prep) ? *prep : ""));
    fprintf(f, "To: %s\r\n", *to);
    fprintf(f, "Subject: %s\r\n", (subject && *subject) ? *subject : "");
    for (p = copy, n = 0; n < count && *p; n++) {
        const char *name = strrchr(p, '/');
        name = name ? name + 1 : p;
        fprintf(f, "X-Attachment: %s\r\n", name);
        snprintf(file, sizeof file, "%s/%s", path, name);
        copy_file(p, file);
        p += strlen(p) + 1;
    }
    fprintf(f, "\r\n%s\r\n", (text && *text) ? *text : "");
    fclose(f);
    free(copy);
    return 0;
}

int GetDMPath(char **id, char **path)
{
    char answer[4096];
    const char *root = getenv("NETTOPB_ARCHIVE");
    if (!path)
        return 0;
    if (!root || !*root || !id || !*id) {
        *path = strdup("No Path");
        return 0;
    }
    snprintf(answer, sizeof answer, "%s/%s", root, *id);
    *path = strdup(answer);
    return 1;
}
