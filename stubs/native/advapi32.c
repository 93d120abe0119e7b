/* Stands in for advapi32's GetUserNameA: the name of the process's user. */
#include <pwd.h>
#include <string.h>
#include <unistd.h>

int GetUserNameA(char *buf, int *size)
{
    struct passwd *pw = getpwuid(geteuid());
    const char *name = pw ? pw->pw_name : "";
    int need = (int)strlen(name) + 1;
    if (!size || !buf || *size < need) { if (size) *size = need; return 0; }
    memcpy(buf, name, need);
    *size = need;
    return 1;
}
