/* Stand-in for the Windows DLL dbghelp.dll, which this machine lacks. It holds the one
 * function ErrorProcesser.SaveMiniDump calls. Mono looks "dbghelp.dll" up as libdbghelp.so:
 *   gcc -shared -fPIC -o libdbghelp.so dbghelp.c
 * Under Mono hFile is the open file's descriptor. The dump is plain: the signature "MDMP",
 * the DumpType as four little-endian bytes, then /proc/<ProcessId>/maps as it reads. */
#include <stdint.h>
#include <stdio.h>
#include <unistd.h>

static int write_all(int fd, const void *data, size_t length)
{
    const char *bytes = data;
    while (length > 0) {
        ssize_t written = write(fd, bytes, length);
        if (written <= 0)
            return 0;
        bytes += written;
        length -= (size_t)written;
    }
    return 1;
}

int MiniDumpWriteDump(void *hProcess, int ProcessId, intptr_t hFile, int DumpType,
                      void *ExceptionParam, void *UserStreamParam, void *CallbackParam)
{
    char path[64];
    snprintf(path, sizeof path, "/proc/%d/maps", ProcessId);
    FILE *maps = fopen(path, "r");
    if (maps == NULL)
        return 0;

    int fd = (int)hFile;
    uint32_t type = (uint32_t)DumpType;
    unsigned char header[8] = { 'M', 'D', 'M', 'P',
                                type & 0xff, (type >> 8) & 0xff, (type >> 16) & 0xff, type >> 24 };
    int ok = write_all(fd, header, sizeof header);

    char buffer[4096];
    size_t count;
    while (ok && (count = fread(buffer, 1, sizeof buffer, maps)) > 0)
        ok = write_all(fd, buffer, count);
    if (ferror(maps))
        ok = 0;
    fclose(maps);
    return ok;
}
