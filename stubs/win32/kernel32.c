/* Stand-in for Windows' kernel32: the functions that the parts call, done with this machine's own
   calls. Debug output goes to standard error; files are opened by path ("file:stream", an alternate
   data stream there, is a file of that name here) and their handles are file descriptors.
   Mono hands over ANSI strings as UTF-8. */
#define _GNU_SOURCE
#include <fcntl.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>
#include <time.h>
#include <unistd.h>

#define GENERIC_READ 0x80000000u
#define GENERIC_WRITE 0x40000000u
#define INVALID_HANDLE_VALUE ((long)-1)

void OutputDebugStringA(const char *text)
{
    size_t length = text ? strlen(text) : 0;
    fwrite(text ? text : "", 1, length, stderr);
    if (length == 0 || text[length - 1] != '\n')
        fputc('\n', stderr);
    fflush(stderr);
}

unsigned int GetTickCount(void)
{
    struct timespec now;
    clock_gettime(CLOCK_MONOTONIC, &now);
    return (unsigned int)(now.tv_sec * 1000u + now.tv_nsec / 1000000);
}

/* Copies text into a buffer of *size chars; on success *size is its length, else the size it needs. */
static int CopyOut(const char *text, char *buffer, unsigned int *size)
{
    unsigned int length = (unsigned int)strlen(text);
    if (!buffer || *size <= length) {
        *size = length + 1;
        return 0;
    }
    memcpy(buffer, text, length + 1);
    *size = length;
    return 1;
}

int GetComputerNameA(char *buffer, unsigned int *size)
{
    char name[256];
    if (gethostname(name, sizeof name) != 0)
        return 0;
    name[sizeof name - 1] = 0;
    return CopyOut(name, buffer, size);
}

unsigned int GetSystemDirectoryA(char *buffer, unsigned int size)
{
    unsigned int needed = size;
    CopyOut("/usr/lib", buffer, &needed);
    return needed;
}

long CreateFileA(const char *fileName, unsigned int access, unsigned int share, void *security,
                 unsigned int disposition, unsigned int flags, void *templateFile)
{
    static const int creation[] = { 0, O_CREAT | O_EXCL, O_CREAT | O_TRUNC, 0, O_CREAT, O_TRUNC };
    char *path;
    char *c;
    int mode;
    int fd;
    (void)share;
    (void)security;
    (void)flags;
    (void)templateFile;
    if (!fileName || disposition < 1 || disposition > 5)
        return INVALID_HANDLE_VALUE;
    mode = (access & GENERIC_READ) && (access & GENERIC_WRITE) ? O_RDWR : (access & GENERIC_WRITE) ? O_WRONLY : O_RDONLY;
    /* Windows paths: backslashes are separators, as MONO_IOMAP makes them for the managed side. */
    path = strdup(fileName);
    for (c = path; *c; c++)
        if (*c == '\\')
            *c = '/';
    fd = open(path, mode | creation[disposition], 0666);
    free(path);
    return fd < 0 ? INVALID_HANDLE_VALUE : fd;
}

unsigned int GetFileSize(long handle, unsigned int *sizeHigh)
{
    struct stat status;
    if (fstat((int)handle, &status) != 0)
        return 0xFFFFFFFFu;
    if (sizeHigh)
        *sizeHigh = (unsigned int)((unsigned long long)status.st_size >> 32);
    return (unsigned int)status.st_size;
}

int ReadFile(long handle, void *buffer, unsigned int toRead, unsigned int *bytesRead, void *overlapped)
{
    ssize_t count = read((int)handle, buffer, toRead);
    (void)overlapped;
    if (bytesRead)
        *bytesRead = count < 0 ? 0 : (unsigned int)count;
    return count >= 0;
}

int WriteFile(long handle, const void *buffer, unsigned int toWrite, unsigned int *bytesWritten, void *overlapped)
{
    ssize_t count = write((int)handle, buffer, toWrite);
    (void)overlapped;
    if (bytesWritten)
        *bytesWritten = count < 0 ? 0 : (unsigned int)count;
    return count >= 0;
}

int CloseHandle(long handle)
{
    return close((int)handle) == 0;
}
