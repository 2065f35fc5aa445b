/* Stand-in for the Windows DLL RugVersionConverter.dll, which can't be had here. It does not
 * convert: it copies the input record into mds2_rec as it stands, writes its own version mark and
 * returns 1 for an empty record, else 0. Mono reaches it through DemoRUGVersionConverterNET.exe.config. */
#include <stdint.h>
#include <string.h>

int32_t RugVersionConverter(const char *sInputRecord, char *mds2_rec, char *version)
{
    static const char mark[] = "STUB";
    size_t len = strlen(sInputRecord), room = strlen(mds2_rec);

    /* Buffers arrive filled with spaces: write within their length and leave the terminator. */
    memcpy(mds2_rec, sInputRecord, len < room ? len : room);
    room = strlen(version);
    memcpy(version, mark, sizeof mark - 1 < room ? sizeof mark - 1 : room);
    return len == 0 ? 1 : 0;
}
