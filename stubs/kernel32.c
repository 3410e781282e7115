/* Stand-in for Windows' kernel32.dll under Mono (built to bin/libkernel32.so by build.sh).
   GetVolumeInformationA: the program reads the volume serial of drive "C:\" to make its ID.
   Any drive path stands for this machine's root "/": the serial is statvfs("/").f_fsid
   (low 32 bits), the maximum component length is f_namemax, the names come from the mount
   table. Returns nonzero on success, 0 on failure (as Windows does). */
#include <stdio.h>
#include <string.h>
#include <stdint.h>
#include <sys/statvfs.h>
#include <mntent.h>

static void put(char *buf, uint32_t size, const char *s)
{
    if (buf && size > 0) { strncpy(buf, s, size - 1); buf[size - 1] = '\0'; }
}

int32_t GetVolumeInformationA(const char *root, char *volName, uint32_t volNameSize,
                              uint32_t *serial, uint32_t *maxComponentLength,
                              uint32_t *fsFlags, char *fsName, uint32_t fsNameSize)
{
    struct statvfs st;
    (void)root; /* "C:\" and every other drive letter mean "/" here */
    if (statvfs("/", &st) != 0) return 0;
    char dev[256] = "", type[64] = "";
    FILE *m = setmntent("/proc/self/mounts", "r");
    if (m) {
        struct mntent *e;
        while ((e = getmntent(m)) != NULL)      /* the last "/" entry is the one in force */
            if (strcmp(e->mnt_dir, "/") == 0) {
                snprintf(dev, sizeof dev, "%s", e->mnt_fsname);
                snprintf(type, sizeof type, "%s", e->mnt_type);
            }
        endmntent(m);
    }
    if (serial) *serial = (uint32_t)st.f_fsid;
    if (maxComponentLength) *maxComponentLength = (uint32_t)st.f_namemax;
    /* FILE_CASE_SENSITIVE_SEARCH | FILE_CASE_PRESERVED_NAMES, plus read-only if so */
    if (fsFlags) *fsFlags = 0x1 | 0x2 | ((st.f_flag & ST_RDONLY) ? 0x80000 : 0);
    put(volName, volNameSize, dev);
    put(fsName, fsNameSize, type);
    return 1;
}
