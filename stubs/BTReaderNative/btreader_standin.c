/* Stand-in for the transponder reader's native libraries BTInterface.dll / BTReader.dll: no device; the tag comes from a file. */
/*
 * Built by gcc into libBTInterface.so and libBTReader.so (see BTReaderNative.targets). The file named by the
 * environment variable BTREADER_TAG_FILE is read on every poll; its first line is the tag's hex digits
 * (the BT reader's raw ID, at least 10 hex digits). No variable, no file or an empty line: no tag.
 * A read fills cTag with a zero-terminated ASCII string: AC_ReadID the hex digits, TE_UniqueReadID a prefix
 * character and the hex digits; with no tag the buffer is empty. Reads return 1, or -100 on a closed handle.
 */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

/* The one device; its address is the handle. */
static struct
{
    int offen;
} geraet;

void *BI_Open(const char *cPort, unsigned int nBaud, signed char nParity, signed char nStopBits, signed char nByteSize)
{
    (void)cPort; (void)nBaud; (void)nParity; (void)nStopBits; (void)nByteSize;
    geraet.offen = 1;
    return &geraet;
}

int BI_IsDeviceConnected(void *hDev)
{
    return hDev == &geraet && geraet.offen ? 1 : 0;
}

/* A NULL handle, or one closed before, is left alone and gives 0. */
int BI_Close(void *hDev)
{
    if (hDev != &geraet || !geraet.offen)
        return 0;
    geraet.offen = 0;
    return 1;
}

/* Writes prefix (if any) and the current tag into cTag, cut to iBufLength - 1 characters. */
static int LeseTag(void *hDev, char *cTag, int iBufLength, const char *prefix)
{
    char zeile[256] = "";
    const char *pfad = getenv("BTREADER_TAG_FILE");
    FILE *f;
    size_t n;

    cTag[0] = 0;
    if (!BI_IsDeviceConnected(hDev))
        return -100;
    if (pfad != NULL && (f = fopen(pfad, "r")) != NULL)
    {
        if (fgets(zeile, sizeof zeile, f) == NULL)
            zeile[0] = 0;
        fclose(f);
    }
    n = strlen(zeile);
    while (n > 0 && isspace((unsigned char)zeile[n - 1]))
        zeile[--n] = 0;
    if (n > 0)
        snprintf(cTag, (size_t)iBufLength, "%s%s", prefix, zeile);
    return 1;
}

int AC_ReadID(void *hDev, char *cTag, int iBufLength)
{
    return LeseTag(hDev, cTag, iBufLength, "");
}

int TE_UniqueReadID(void *hDev, char *cTag, int iBufLength, int iBitLength)
{
    (void)iBitLength;
    return LeseTag(hDev, cTag, iBufLength, "x");
}
