/* Stand-in for Windows' advapi32: GetUserNameA, the name of the user this program runs as. */
#include <pwd.h>
#include <string.h>
#include <unistd.h>

int GetUserNameA(char *buffer, unsigned int *size)
{
    struct passwd *user = getpwuid(geteuid());
    unsigned int length;
    if (!user || !size)
        return 0;
    length = (unsigned int)strlen(user->pw_name);
    if (!buffer || *size <= length) {
        *size = length + 1;
        return 0;
    }
    memcpy(buffer, user->pw_name, length + 1);
    *size = length + 1;
    return 1;
}
