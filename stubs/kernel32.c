/* Stand-in for kernel32's GetVolumeInformationA, which src/OADisks.vb declares; Windows DLLs are
   not to be had here. The drive "C:\" stands for this machine's root file system "/": its serial
   is the low 32 bits of statvfs's f_fsid, its name the device mounted on "/" and its file system
   that mount's type. Any other drive does not exist, and the call returns 0. */
#include <mntent.h>
#include <stdio.h>
#include <string.h>
#include <sys/statvfs.h>

static void copy_cut(char *buffer, unsigned int size, const char *text)
{
    if (buffer == NULL || size == 0)
        return;
    strncpy(buffer, text, size - 1);
    buffer[size - 1] = '\0';
}

int GetVolumeInformationA(const char *root, char *volumeName, unsigned int volumeNameSize,
                          unsigned int *serialNumber, unsigned int *maxComponentLength,
                          unsigned int *fileSystemFlags, char *fileSystemName,
                          unsigned int fileSystemNameSize)
{
    struct statvfs info;
    struct mntent *entry;
    FILE *mounts;
    char device[256] = "", type[256] = "";

    if (root == NULL || (root[0] != 'C' && root[0] != 'c') || strcmp(root + 1, ":\\") != 0)
        return 0;
    if (statvfs("/", &info) != 0)
        return 0;
    mounts = setmntent("/proc/mounts", "r");
    if (mounts == NULL)
        return 0;
    /* The last mount on "/" is the one in force. */
    while ((entry = getmntent(mounts)) != NULL) {
        if (strcmp(entry->mnt_dir, "/") == 0) {
            copy_cut(device, sizeof device, entry->mnt_fsname);
            copy_cut(type, sizeof type, entry->mnt_type);
        }
    }
    endmntent(mounts);
    copy_cut(volumeName, volumeNameSize, device);
    copy_cut(fileSystemName, fileSystemNameSize, type);
    if (serialNumber != NULL)
        *serialNumber = (unsigned int)info.f_fsid;
    if (maxComponentLength != NULL)
        *maxComponentLength = (unsigned int)info.f_namemax;
    if (fileSystemFlags != NULL)
        *fileSystemFlags = 0;
    return 1;
}
