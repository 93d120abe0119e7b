/* Stands in for mpr's WNetGetUserA: with no local name, the name of the process's user. */
#include <pwd.h>
#include <string.h>
#include <unistd.h>

#define ERROR_MORE_DATA 234
#define ERROR_NOT_CONNECTED 2250

int WNetGetUserA(const char *localName, char *buf, int *len)
{
    struct passwd *pw = getpwuid(geteuid());
    int need;
    if (localName && *localName) return ERROR_NOT_CONNECTED;
    if (!pw) return ERROR_NOT_CONNECTED;
    need = (int)strlen(pw->pw_name) + 1;
    if (!len || !buf || *len < need) { if (len) *len = need; return ERROR_MORE_DATA; }
    memcpy(buf, pw->pw_name, need);
    return 0;
}
