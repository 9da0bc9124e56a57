/*
 * Stands in for AirBackCommons.dll, the maker's native RX77 backup-file engine: the members the
 * program calls (RX77Init, RX77Restore, RX77GetOriginalFileName, GetCryptKey, EzCrypt). The backup
 * file format is this stand-in's own, described in README.md beside this file.
 * GetIDFromLicenseKey and GetTodaysPassword are not given: the licence checks that call them
 * always refuse.
 * Strings come as UTF-16 (CharSet.Unicode); a '\' in a path is taken as '/'. A failure leaves its
 * errno value for GetLastError (libkernel32.so).
 */
#include <ctype.h>
#include <errno.h>
#include <iconv.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <zlib.h>

typedef unsigned short wchar16;
typedef int (*progress_routine)(long long total_size, long long total_done, long long stream_size,
                                long long stream_done, int stream, int reason, void *source,
                                void *destination, int data);

void SetLastError(unsigned int error);

static size_t convert(const char *to, const char *from, const void *in, size_t size, void *out,
                      size_t room)
{
    iconv_t cd = iconv_open(to, from);
    char *i = (char *)in, *o = out;
    size_t left = room;
    iconv(cd, &i, &size, &o, &left);
    iconv_close(cd);
    return room - left;
}

static char *utf8(const wchar16 *text)
{
    size_t n = 0;
    while (text[n]) n++;
    char *s = malloc(n * 3 + 1);
    s[convert("UTF-8", "UTF-16LE", text, n * 2, s, n * 3)] = 0;
    return s;
}

static char *path8(const wchar16 *path)
{
    char *s = utf8(path), *p;
    for (p = s; *p; p++)
        if (*p == '\\') *p = '/';
    return s;
}

/* Reads the header line "RX77 <original name>\n" at the start of f; 0 when there is none. */
static int read_header(FILE *f, char name[1024])
{
    if (!fgets(name, 1024, f) || strncmp(name, "RX77 ", 5) || !strchr(name, '\n')) return 0;
    name[strcspn(name, "\r\n")] = 0;
    memmove(name, name + 5, strlen(name + 5) + 1);
    return *name != 0;
}

/* Decodes the backup file src into dst (UTF-8 paths) as the option bits say: &H4 header, &H1
   XOR with the 16-byte key, &H2 gzip. Also used by libAirBackMailerDll.so. */
int rx77_decode(const char *src, const char *dst, int flags, const unsigned char *key,
                progress_routine progress, int data)
{
    unsigned char buf[32768], unzipped[32768];
    char name[1024];
    FILE *in = fopen(src, "rb"), *out = NULL;
    z_stream z = {0};
    int err = 0, zr = Z_OK;
    long long total, pos = 0;
    size_t n;

    if (!in) return SetLastError(errno), 0;
    fseek(in, 0, SEEK_END);
    total = ftell(in);
    rewind(in);
    if ((flags & 4) && !read_header(in, name)) err = EBADMSG;
    else if ((flags & 1) && !key) err = EINVAL;
    else if (!(out = fopen(dst, "wb"))) err = errno;
    if (flags & 2) inflateInit2(&z, 16 + MAX_WBITS);
    while (!err && (n = fread(buf, 1, sizeof buf, in)) > 0) {
        if (flags & 1)
            for (size_t i = 0; i < n; i++) buf[i] ^= key[pos++ % 16];
        if (!(flags & 2)) {
            if (fwrite(buf, 1, n, out) != n) err = errno;
        } else {
            z.next_in = buf;
            z.avail_in = n;
            do {
                z.next_out = unzipped;
                z.avail_out = sizeof unzipped;
                zr = inflate(&z, Z_NO_FLUSH);
                if (zr == Z_NEED_DICT || zr == Z_DATA_ERROR || zr == Z_MEM_ERROR) err = EBADMSG;
                else if (fwrite(unzipped, 1, sizeof unzipped - z.avail_out, out) != sizeof unzipped - z.avail_out) err = errno;
            } while (!err && z.avail_out == 0 && zr != Z_STREAM_END);
        }
        if (!err && progress && progress(total, ftell(in), total, ftell(in), 1, 0, NULL, NULL, data))
            err = ECANCELED;
    }
    if (!err && ferror(in)) err = EIO;
    if (!err && (flags & 2) && zr != Z_STREAM_END) err = EBADMSG;
    if (flags & 2) inflateEnd(&z);
    fclose(in);
    if (out && fclose(out) && !err) err = errno;
    if (err) {
        if (out) remove(dst);
        SetLastError(err);
    }
    return !err;
}

void RX77Init(int mode) {}

/* Like CopyFileEx: the progress routine may stop the restore by returning non-zero. */
int RX77Restore(const wchar16 *src, const wchar16 *dst, progress_routine progress, int data,
                int cancel, int copy_flags, int flags, const unsigned char *key)
{
    char *s = path8(src), *d = path8(dst);
    int ok = rx77_decode(s, d, flags, key, progress, data);
    free(s);
    free(d);
    return ok;
}

/* The original name kept in the file's header (at most 259 UTF-16 units). */
int RX77GetOriginalFileName(const wchar16 *file, wchar16 *out)
{
    char *path = path8(file), name[1024];
    FILE *f = fopen(path, "rb");
    int ok = f && read_header(f, name);
    if (ok) out[convert("UTF-16LE", "UTF-8", name, strlen(name), out, 259 * 2) / 2] = 0;
    if (f) fclose(f);
    free(path);
    return ok;
}

/* The key of a passphrase: its UTF-8 bytes repeated to fill 16 bytes (zeros for ""). The key
   type is not used. */
void GetCryptKey(int type, const wchar16 *passphrase, unsigned char *key)
{
    char *s = utf8(passphrase);
    size_t n = strlen(s);
    for (int i = 0; i < 16; i++) key[i] = n ? s[i % n] : 0;
    free(s);
}

/* The key-file text of the secret folder: two hexadecimal digits a byte. Writes the bytes and
   a 0 after them. */
void EzCrypt(const wchar16 *text, unsigned char *out)
{
    char *s = utf8(text);
    size_t i;
    unsigned int b;
    for (i = 0; isxdigit((unsigned char)s[2 * i]) && isxdigit((unsigned char)s[2 * i + 1]); i++) {
        sscanf(s + 2 * i, "%2x", &b);
        out[i] = b;
    }
    out[i] = 0;
    free(s);
}
