/*
 * Stand-in for UniPAC.dll, the native Windows library that clsPACReader calls to turn the text
 * bytes of a PAC subtitle file into Unicode. It can't be had here; built as libUniPAC.so beside
 * spotqte.exe, Mono finds it for DllImport("UniPAC.dll").
 * What it does: UniPACOpen, UniPACCreateTranscoder for the charset names of clsPACReader's UNIPAC_*
 * constants, and UniPACTranscodeFrom (bytes in, UTF-16LE out, one size byte per character made).
 * What it does not do: it decodes each charset through the nearest code page of glibc's iconv,
 * not through the PAC character tables, so PAC-only codes (accents sent before their letter,
 * control and box codes) come out as that code page reads them.
 */
#include <errno.h>
#include <iconv.h>
#include <string.h>

static const char *const charsets[][2] = {
    {"ROMANPAC", "ISO-8859-1"},
    {"GREEKPAC", "ISO-8859-7"},
    {"CYRILLICPAC", "ISO-8859-5"},
    {"ARABICPAC", "ISO-8859-6"},
    {"HEBREWPAC", "ISO-8859-8"},
    {"THAIPAC", "TIS-620"},
    {"Big5", "BIG5"},
    {"Shift-Jis", "SHIFT_JIS"},
    {"Korean", "EUC-KR"},
    {"GBK", "GBK"},
};
#define CHARSET_COUNT (int)(sizeof charsets / sizeof charsets[0])

/* One converter per charset, made on first use; a transcoder handle is its index plus one. */
static iconv_t converters[CHARSET_COUNT];
static int opened;

int UniPACOpen(int *uniPacHandle)
{
    if (uniPacHandle == NULL)
        return -1;
    opened = 1;
    *uniPacHandle = 1;
    return 0;
}

int UniPACCreateTranscoder(int uniPacHandle, int *transcoderHandle, const char *encodingName)
{
    int i;
    if (!opened || uniPacHandle != 1 || transcoderHandle == NULL || encodingName == NULL)
        return -1;
    for (i = 0; i < CHARSET_COUNT; i++) {
        if (strcmp(charsets[i][0], encodingName) != 0)
            continue;
        if (converters[i] == NULL) {
            iconv_t cd = iconv_open("UTF-16LE", charsets[i][1]);
            if (cd == (iconv_t)-1)
                return -1;
            converters[i] = cd;
        }
        *transcoderHandle = i + 1;
        return 0;
    }
    return -1;
}

/*
 * Decodes srcData one character at a time into toFill (two bytes per UTF-16 unit), at most
 * maxChars units. charSizes gets the number of source bytes of each unit made. A byte sequence
 * the code page does not hold becomes U+FFFD and uses up one byte.
 */
int UniPACTranscodeFrom(int uniPacHandle, int transcoderHandle, const unsigned char *srcData, int srcCount,
                        unsigned char *toFill, int maxChars, int *bytesEaten, int *charsMade,
                        unsigned char *charSizes)
{
    iconv_t cd;
    int pos = 0, made = 0;
    if (!opened || uniPacHandle != 1 || transcoderHandle < 1 || transcoderHandle > CHARSET_COUNT ||
        converters[transcoderHandle - 1] == NULL || srcData == NULL || toFill == NULL)
        return -1;
    cd = converters[transcoderHandle - 1];
    iconv(cd, NULL, NULL, NULL, NULL);
    while (pos < srcCount && made < maxChars) {
        char out[8];
        size_t produced = 0;
        int used = 0, len, unit;
        for (len = 1; len <= 4 && pos + len <= srcCount; len++) {
            char *in = (char *)srcData + pos, *outp = out;
            size_t inLeft = (size_t)len, outLeft = sizeof out;
            if (iconv(cd, &in, &inLeft, &outp, &outLeft) != (size_t)-1) {
                used = len;
                produced = sizeof out - outLeft;
                break;
            }
            iconv(cd, NULL, NULL, NULL, NULL);
            if (errno != EINVAL)
                break;
        }
        if (used == 0) {
            out[0] = (char)0xFD;
            out[1] = (char)0xFF;
            produced = 2;
            used = 1;
        }
        if (made + (int)(produced / 2) > maxChars)
            break;
        for (unit = 0; unit < (int)(produced / 2); unit++) {
            toFill[made * 2] = (unsigned char)out[unit * 2];
            toFill[made * 2 + 1] = (unsigned char)out[unit * 2 + 1];
            if (charSizes != NULL)
                charSizes[made] = (unsigned char)(unit == 0 ? used : 0);
            made++;
        }
        pos += used;
    }
    if (bytesEaten != NULL)
        *bytesEaten = pos;
    if (charsMade != NULL)
        *charsMade = made;
    return 0;
}
