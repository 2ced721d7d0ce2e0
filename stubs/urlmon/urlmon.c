/*
 * Stand-in for the Windows urlmon.dll, which is not available on this machine.
 * Written from its one caller: TelraVel (016) Form1.ChangeUserAgent, which calls
 * UrlMkSetSessionOption(URLMON_OPTION_USERAGENT, agent, length, 0) before it opens the chat page.
 * Keeps the session's user-agent string (as the real call does for the browser control's
 * requests) and returns S_OK; any other option answers E_INVALIDARG. Mono's browser control
 * does not ask urlmon for the agent, so nothing reads it back here.
 * Built by urlmon.targets (gcc -shared -fPIC); mapped for Mono by <dllmap> in TelraVel.exe.config.
 */
#include <string.h>

#define URLMON_OPTION_USERAGENT 0x10000001
#define S_OK 0
#define E_INVALIDARG ((int)0x80070057)

static char user_agent[1024];

int UrlMkSetSessionOption(int option, const char *buffer, int length, int reserved)
{
    (void)reserved;
    if (option != URLMON_OPTION_USERAGENT || buffer == NULL || length < 0)
        return E_INVALIDARG;
    if (length >= (int)sizeof(user_agent))
        length = sizeof(user_agent) - 1;
    memcpy(user_agent, buffer, (size_t)length);
    user_agent[length] = '\0';
    return S_OK;
}
