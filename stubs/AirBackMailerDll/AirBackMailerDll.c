/*
 * Stands in for AirBackMailerDll.dll, the maker's native in-place restore of a mail client's or
 * browser's backed-up folder: RX77mailerRestore, the one member the program calls.
 * Plain stand-in: there is no mail client on this machine, so the client's place is a folder named
 * after the client under the option structure's temporary folder. See README.md beside this file.
 * Strings come as UTF-8 (CharSet.Auto and LPTStr under Mono); a '\' in a path is taken as '/'.
 */
#define _GNU_SOURCE
#include <errno.h>
#include <ftw.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>

/* RestoreOrDelete.typOption, field for field. */
struct options {
    const char *temporary_folder, *mediabase_folder, *target_temp_file, *message_caption;
    const char *include_files, *exclude_files, *include_folders, *exclude_folders, *log_folder;
    int include_file_attributes, exclude_file_attributes, include_folder_attributes;
    int exclude_folder_attributes, generation, is_shutdown_backup;
};

int rx77_decode(const char *src, const char *dst, int flags, const unsigned char *key,
                void *progress, int data);
unsigned int GetLastError(void);
void SetLastError(unsigned int error);

/* The mailer type numbers of RestoreOrDelete.GoRestore. */
static const char *clients[] = {NULL,      "OutlookExpress", "Becky",       "Outlook",
                                "WinMail", "FirefoxBM",      "ThunderBird", "WinLiveMail"};

static struct {
    size_t root;
    const char *place;
    int flags, count, error;
    const unsigned char *key;
    FILE *list;
} job;

static char *unix_path(const char *path)
{
    char *s = strdup(path), *p;
    for (p = s; *p; p++)
        if (*p == '\\') *p = '/';
    return s;
}

/* Makes the folder and the folders above it. */
static int make_folders(char *path)
{
    for (char *p = path + 1; *p; p++)
        if (*p == '/') {
            *p = 0;
            mkdir(path, 0777);
            *p = '/';
        }
    return mkdir(path, 0777) == 0 || errno == EEXIST ? 0 : errno;
}

/* Restores one backed-up file to the same place under the client's folder and lists it. */
static int restore_one(const char *path, const struct stat *st, int type, struct FTW *ftw)
{
    if (type != FTW_F) return 0;
    const char *rel = path[job.root] ? path + job.root : strrchr(path, '/');
    char *dst, *slash;
    if (asprintf(&dst, "%s%s", job.place, rel) < 0) return 0;
    slash = strrchr(dst, '/');
    *slash = 0;
    int error = make_folders(dst);
    *slash = '/';
    if (!error && !rx77_decode(path, dst, job.flags, job.key, NULL, 0)) error = GetLastError();
    fprintf(job.list, "%d\t%s\t%s\t%lld\t%d\n", ++job.count, path, dst, (long long)st->st_size, error);
    if (error) job.error = error;
    free(dst);
    return 0;
}

/* Returns 0 on success, otherwise the error number of the last failure. */
int RX77mailerRestore(int type, const char *backup, int flags, const unsigned char *key,
                      void *callback, int data, int update, struct options *option,
                      const char *list)
{
    char *root = unix_path(backup), *folder = unix_path(option->temporary_folder), *place;
    char *list_path = unix_path(list);
    size_t n = strlen(root);
    while (n > 1 && root[n - 1] == '/') root[--n] = 0;
    memset(&job, 0, sizeof job);
    if (type < 1 || type > 7) job.error = EINVAL;
    else if (!(job.list = fopen(list_path, "wb"))) job.error = errno;
    else {
        asprintf(&place, "%s/%s", folder, clients[type]);
        job.root = n;
        job.place = place;
        job.flags = flags;
        job.key = key;
        if (nftw(root, restore_one, 16, FTW_PHYS)) job.error = errno;
        fclose(job.list);
        free(place);
    }
    if (job.error) SetLastError(job.error);
    free(root);
    free(folder);
    free(list_path);
    return job.error;
}
