/*
 * Stand-in for winmm.dll, Windows' sound driver library, which these machines lack.
 * Mono loads it as libwinmm.so (found through LD_LIBRARY_PATH) for frmMain's Declare of
 * PlaySound. Nothing is played: it reads the RIFF header of the WAV image it is handed,
 * writes one line naming its size and the flags to standard error, and returns true.
 */
#include <stdint.h>
#include <stdio.h>
#include <string.h>

int32_t PlaySound(const unsigned char *data, void *module, int32_t flags)
{
    (void)module;
    if (data == NULL || memcmp(data, "RIFF", 4) != 0) {
        fprintf(stderr, "winmm stand-in: PlaySound was not handed a RIFF image, flags %d\n", flags);
        return 1;
    }
    uint32_t size = data[4] | (uint32_t)data[5] << 8 | (uint32_t)data[6] << 16 | (uint32_t)data[7] << 24;
    fprintf(stderr, "winmm stand-in: PlaySound of a %u-byte RIFF image, flags %d\n", size + 8, flags);
    return 1;
}
