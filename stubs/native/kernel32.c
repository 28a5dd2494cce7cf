/* Stand-in for GetComputerNameA of Windows' kernel32: this machine's host name. */
#include <string.h>
#include <unistd.h>

/* *size is the buffer's size in characters; at most *size - 1 characters are written, with a
 * terminating null, and their count is written back. */
int GetComputerNameA(char *buffer, int *size)
{
    char host[256] = "";
    if (*size < 1 || gethostname(host, sizeof host - 1) != 0)
        return 0;
    int n = (int)strlen(host);
    if (n > *size - 1)
        n = *size - 1;
    memcpy(buffer, host, n);
    buffer[n] = 0;
    *size = n;
    return 1;
}
