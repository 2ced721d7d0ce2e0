/*
 * Stand-in for Windows' Simple MAPI (MAPI32.DLL), which hands a message to the user's mail
 * program; there is none here. Written from its one caller, the scheduler's (007)
 * SendFileTo.MAPI.SendMailPopup: MAPISendMail(session, hwnd, message, flags, reserved).
 * The message goes to the same local mail drop as the NETTOPB stand-in: one file per message in
 * NETTOPB_MAILDROP (else nettopb-mail in the temp folder). Answers SUCCESS_SUCCESS (0), or
 * MAPI_E_FAILURE (2) when the file can't be written.
 * Attachments (MapiFileDesc, as the documents manager 017 sends them) are named in X-Attachment
 * lines.
 * Built by mapi32.targets (gcc -shared -fPIC); mapped for Mono by <dllmap> in MibeRex.exe.config.
 */
#include <errno.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <sys/stat.h>
#include <time.h>
#include <unistd.h>

typedef struct {
    uint32_t reserved;
    uint32_t recipClass;
    char *name;
    char *address;
    uint32_t eIDSize;
    void *entryID;
} MapiRecipDesc;

typedef struct {
    uint32_t reserved;
    char *subject;
    char *noteText;
    char *messageType;
    char *dateReceived;
    char *conversationID;
    uint32_t flags;
    void *originator;
    uint32_t recipCount;
    MapiRecipDesc *recips;
    uint32_t fileCount;
    void *files;
} MapiMessage;

typedef struct {
    uint32_t reserved;
    uint32_t flags;
    uint32_t position;
    char *pathName;
    char *fileName;
    void *fileType;
} MapiFileDesc;

#define SUCCESS_SUCCESS 0
#define MAPI_E_FAILURE 2

uint32_t MAPISendMail(void *session, void *hwnd, MapiMessage *message, uint32_t flags, uint32_t reserved)
{
    static int counter;
    char dir[4096], path[4200];
    const char *drop = getenv("NETTOPB_MAILDROP");
    const char *tmp = getenv("TMPDIR");
    (void)session; (void)hwnd; (void)flags; (void)reserved;
    if (!message)
        return MAPI_E_FAILURE;
    if (drop && *drop)
        snprintf(dir, sizeof dir, "%s", drop);
    else
        snprintf(dir, sizeof dir, "%s/nettopb-mail", (tmp && *tmp) ? tmp : "/tmp");
    if (mkdir(dir, 0777) != 0 && errno != EEXIST)
        return MAPI_E_FAILURE;
    snprintf(path, sizeof path, "%s/mapi-%ld-%d-%d.eml", dir, (long)time(NULL), (int)getpid(), ++counter);
    FILE *f = fopen(path, "w");
    if (!f)
        return MAPI_E_FAILURE;
    fprintf(f, "To: ");
    for (uint32_t i = 0; i < message->recipCount; i++) {
        const MapiRecipDesc *r = &message->recips[i];
        fprintf(f, "%s%s", i ? ", " : "", r->address ? r->address : (r->name ? r->name : ""));
    }
    for (uint32_t i = 0; i < message->fileCount && message->files; i++) {
        const MapiFileDesc *d = &((const MapiFileDesc *)message->files)[i];
        fprintf(f, "\r\nX-Attachment: %s", d->pathName ? d->pathName : (d->fileName ? d->fileName : ""));
    }
    fprintf(f, "\r\nSubject: %s\r\n\r\n%s\r\n", message->subject ? message->subject : "", message->noteText ? message->noteText : "");
    fclose(f);
    return SUCCESS_SUCCESS;
}
