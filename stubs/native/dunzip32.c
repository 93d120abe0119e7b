/* Stands in for the dunzip32 library's dunzipVB: counts the members of a zip archive or extracts them (stored or deflated, via zlib). */
#include <unistd.h>
#include <fnmatch.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>
#include <zlib.h>

enum { UE_OK = 0, UE_STRUCT = 3, UE_MEM1 = 4, UE_BORED = 11, UE_OUTPUT = 28, UE_OPEN = 29, UE_BADCRC = 39, UE_UNKNOWN = 42, UE_CMDERR = 47, UE_SKIP = 49 };
enum { UNZIP_COUNTALLZIPMEMBERS = 1, UNZIP_EXTRACT = 8 };

/* The leading fields of the caller's UNZIPCMDSTRUCT (32-bit integers, in its order). */
typedef struct {
    int unzipStructSize, function, lpszZIPFile, zInfo, lpszFilespec, index, lpszDestination;
    int freshenFlag, updateFlag, overWriteFlag, quietFlag, testFlag, noDirectoryNamesFlag, recurseFlag, noDirectoryItemsFlag;
    int lpMinorStatus, lpMinorUserData, lpMajorStatus, lpMajorUserData, returnCount;
} UNZIPCMD;

/* The caller's VBDUNZIPBLOCK: fixed-size ANSI strings. */
typedef struct {
    char szZIPFile[260], szFileSpec[5120], szDestination[260], szReturnString[2048], szDecryptCode[66], szExtProgTitle[260];
} VBDUNZIPBLOCK;

static unsigned u16(const unsigned char *p) { return p[0] | p[1] << 8; }
static unsigned long u32(const unsigned char *p) { return p[0] | p[1] << 8 | p[2] << 16 | (unsigned long)p[3] << 24; }

/* Copies a fixed field (not always null-terminated) and turns backslashes into slashes. */
static void field(char *out, const char *in, size_t size)
{
    size_t i;
    for (i = 0; i < size && in[i]; i++) out[i] = in[i] == '\\' ? '/' : in[i];
    out[i] = 0;
}

static void make_dirs(char *path)
{
    char *p;
    for (p = path + 1; *p; p++)
        if (*p == '/') { *p = 0; mkdir(path, 0777); *p = '/'; }
}

static int extract(FILE *fp, const unsigned char *cd, const char *dest, const UNZIPCMD *ucs)
{
    unsigned char lh[30], in[16384], out[16384];
    unsigned method = u16(cd + 10), nlen = u16(cd + 28);
    unsigned long crc = u32(cd + 16), csize = u32(cd + 20), left, sum = crc32(0L, Z_NULL, 0);
    char name[1024], path[2048], *base;
    FILE *of;
    z_stream zs;
    int rc = UE_OK, zr = Z_OK;

    if (nlen >= sizeof name) return UE_STRUCT;
    memcpy(name, cd + 46, nlen);
    name[nlen] = 0;
    field(name, name, nlen);
    base = strrchr(name, '/');
    base = base ? base + 1 : name;
    if (!*base) {                                   /* a directory entry */
        if (ucs->noDirectoryNamesFlag) return UE_OK;
        snprintf(path, sizeof path, "%s/%s", dest, name);
        make_dirs(path);
        return UE_OK;
    }
    snprintf(path, sizeof path, "%s/%s", dest, ucs->noDirectoryNamesFlag ? base : name);
    if (!ucs->overWriteFlag && access(path, F_OK) == 0) return UE_SKIP;
    if (fseek(fp, (long)u32(cd + 42), SEEK_SET) || fread(lh, 1, 30, fp) != 30 || u32(lh) != 0x04034b50) return UE_STRUCT;
    if (fseek(fp, (long)(u16(lh + 26) + u16(lh + 28)), SEEK_CUR)) return UE_STRUCT;
    if (method != 0 && method != 8) return UE_UNKNOWN;
    make_dirs(path);
    if (!(of = fopen(path, "wb"))) return UE_OUTPUT;
    memset(&zs, 0, sizeof zs);
    if (method == 8 && inflateInit2(&zs, -MAX_WBITS) != Z_OK) { fclose(of); return UE_MEM1; }
    for (left = csize; left > 0 && rc == UE_OK && zr != Z_STREAM_END; ) {
        size_t n = fread(in, 1, left < sizeof in ? left : sizeof in, fp);
        if (n == 0) { rc = UE_STRUCT; break; }
        left -= n;
        if (method == 0) { sum = crc32(sum, in, n); if (fwrite(in, 1, n, of) != n) rc = UE_OUTPUT; continue; }
        zs.next_in = in;
        zs.avail_in = (uInt)n;
        do {
            zs.next_out = out;
            zs.avail_out = sizeof out;
            zr = inflate(&zs, Z_NO_FLUSH);
            if (zr != Z_OK && zr != Z_STREAM_END) { rc = UE_STRUCT; break; }
            sum = crc32(sum, out, sizeof out - zs.avail_out);
            if (fwrite(out, 1, sizeof out - zs.avail_out, of) != sizeof out - zs.avail_out) { rc = UE_OUTPUT; break; }
        } while (zs.avail_out == 0 && zr != Z_STREAM_END);
    }
    if (method == 8) inflateEnd(&zs);
    if (fclose(of) && rc == UE_OK) rc = UE_OUTPUT;
    if (rc == UE_OK && sum != crc) rc = UE_BADCRC;
    return rc;
}

short dunzipVB(UNZIPCMD *ucs, VBDUNZIPBLOCK *blk, void *zi, void *stat)
{
    char zip[261], spec[5121], dest[261];
    unsigned char tail[65557], *eocd = NULL, *cd = NULL, *p;
    long size, n, i;
    unsigned count, k;
    int rc = UE_OK, matched = 0;
    FILE *fp;

    (void)zi; (void)stat;
    if (ucs->function != UNZIP_COUNTALLZIPMEMBERS && ucs->function != UNZIP_EXTRACT) return UE_CMDERR;
    field(zip, blk->szZIPFile, sizeof blk->szZIPFile);
    if (!(fp = fopen(zip, "rb"))) return UE_OPEN;
    fseek(fp, 0, SEEK_END);
    size = ftell(fp);
    n = size < (long)sizeof tail ? size : (long)sizeof tail;
    fseek(fp, size - n, SEEK_SET);
    if (fread(tail, 1, n, fp) != (size_t)n) n = 0;
    for (i = n - 22; i >= 0; i--)
        if (u32(tail + i) == 0x06054b50) { eocd = tail + i; break; }
    if (!eocd) { fclose(fp); return UE_STRUCT; }
    count = u16(eocd + 10);
    ucs->returnCount = (int)count;
    if (ucs->function == UNZIP_COUNTALLZIPMEMBERS) { fclose(fp); return UE_OK; }

    field(spec, blk->szFileSpec, sizeof blk->szFileSpec);
    field(dest, blk->szDestination, sizeof blk->szDestination);
    for (i = (long)strlen(dest); i > 1 && dest[i - 1] == '/'; ) dest[--i] = 0;
    if (!(cd = malloc(u32(eocd + 12) + 1))) { fclose(fp); return UE_MEM1; }
    if (fseek(fp, (long)u32(eocd + 16), SEEK_SET) || fread(cd, 1, u32(eocd + 12), fp) != u32(eocd + 12)) rc = UE_STRUCT;
    for (k = 0, p = cd; k < count && rc == UE_OK; k++) {
        char name[1024];
        unsigned nlen;
        if (p + 46 > cd + u32(eocd + 12) || u32(p) != 0x02014b50) { rc = UE_STRUCT; break; }
        nlen = u16(p + 28) < sizeof name ? u16(p + 28) : sizeof name - 1;
        memcpy(name, p + 46, nlen);
        name[nlen] = 0;
        if (!*spec || strcmp(spec, "*.*") == 0 || fnmatch(spec, name, 0) == 0) {
            int r = extract(fp, p, dest, ucs);
            matched++;
            if (r != UE_SKIP) rc = r;
        }
        p += 46 + u16(p + 28) + u16(p + 30) + u16(p + 32);
    }
    free(cd);
    fclose(fp);
    return rc == UE_OK && !matched ? UE_BORED : (short)rc;
}
