/*
 * Stand-in for the Windows DLLs that the console (002) and the updater (004) call through
 * DllImport/Declare, for running them under Mono on Linux. The <dllmap> entries in
 * BrowseControl.exe.config and DBUpdater.exe.config point ZLIB1.DLL, user32, imagehlp, kernel32
 * and mpr at this library (libwinapi.so), which the build compiles with gcc and copies beside
 * the programs. Each function takes the arguments in the form the code declares them.
 *
 * Local work is done for real: compress2/uncompress hand on to the machine's zlib (the code
 * passes 32-bit lengths, Linux zlib takes 64-bit ones), MapFileAndCheckSumA computes the PE
 * image checksum, GetTickCount counts milliseconds since boot. Without Win32 windows there is
 * no input waiting, no window to find and no icon to free. WNetAddConnection2A stands in for
 * another machine's share: it writes what was asked to remote-pc.log beside this library and
 * makes \\NAME lead to net/NAME beside it, where the System.Management stand-in keeps NAME's
 * shares as links to NAME's folder; a share that is not there fails with ERROR_BAD_NET_NAME.
 * WNetCancelConnection2A writes the call to the same log and removes the \\NAME link.
 */
#define _GNU_SOURCE
#include <dirent.h>
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <stdint.h>
#include <stdio.h>
#include <string.h>
#include <sys/stat.h>
#include <time.h>
#include <unistd.h>

/* ZLIB1.DLL */

typedef int (*zcompress2_t)(unsigned char *, unsigned long *, const unsigned char *, unsigned long, int);
typedef int (*zuncompress_t)(unsigned char *, unsigned long *, const unsigned char *, unsigned long);

/* The machine's zlib exports the same names as this library, so it is opened by its own name. */
static void *zlib(const char *name)
{
    static void *lib;
    if (!lib)
        lib = dlopen("libz.so.1", RTLD_NOW | RTLD_LOCAL);
    return lib ? dlsym(lib, name) : NULL;
}

int compress2(unsigned char *dest, int32_t *destLen, const unsigned char *source, int32_t sourceLen, int level)
{
    zcompress2_t z = (zcompress2_t)zlib("compress2");
    unsigned long len = (unsigned long)(uint32_t)*destLen;
    int ret;
    if (!z)
        return -6; /* Z_VERSION_ERROR */
    ret = z(dest, &len, source, (unsigned long)(uint32_t)sourceLen, level);
    *destLen = (int32_t)len;
    return ret;
}

int uncompress(unsigned char *dest, int32_t *destLen, const unsigned char *source, int32_t sourceLen)
{
    zuncompress_t z = (zuncompress_t)zlib("uncompress");
    unsigned long len = (unsigned long)(uint32_t)*destLen;
    int ret;
    if (!z)
        return -6;
    ret = z(dest, &len, source, (unsigned long)(uint32_t)sourceLen);
    *destLen = (int32_t)len;
    return ret;
}

/* user32 */

int GetInputState(void)
{
    return 0;
}

int DestroyIcon(void *hIcon)
{
    return 1;
}

void *FindWindow(const char *lpClassName, const char *lpWindowName)
{
    return NULL;
}

/* imagehlp: the codes that the callers name CHECKSUM_SUCCESS, _OPEN_FAILURE and _MAP_FAILURE. */

int MapFileAndCheckSumA(const char *Filename, int64_t *HeaderSum, int64_t *CheckSum)
{
    FILE *f = fopen(Filename, "rb");
    unsigned char buf[65536];
    uint32_t sum = 0, len = 0, pe = 0, stored = 0, skip = UINT32_MAX;
    size_t n, i;
    if (!f)
        return 1;
    /* The header checksum sits 0x58 bytes after the PE signature that e_lfanew points at. */
    n = fread(buf, 1, 0x40, f);
    if (n == 0x40 && buf[0] == 'M' && buf[1] == 'Z')
    {
        memcpy(&pe, buf + 0x3c, 4);
        if (fseek(f, pe, SEEK_SET) == 0 && fread(buf, 1, 0x5c, f) == 0x5c && memcmp(buf, "PE\0\0", 4) == 0)
        {
            memcpy(&stored, buf + 0x58, 4);
            skip = pe + 0x58;
        }
    }
    rewind(f);
    /* Sum of the file's 16-bit little-endian words with the carries folded back in, the
       checksum field counted as zero, plus the file length. */
    while ((n = fread(buf, 1, sizeof buf, f)) > 0)
    {
        if (n % 2)
            buf[n++] = 0;
        for (i = 0; i < n; i += 2, len += 2)
        {
            if (len >= skip && len < skip + 4)
                continue;
            sum += buf[i] | (buf[i + 1] << 8);
            sum = (sum & 0xffff) + (sum >> 16);
        }
    }
    len = (uint32_t)ftell(f);
    fclose(f);
    if (len == 0)
        return 2;
    *HeaderSum = stored;
    *CheckSum = (uint32_t)(sum + len);
    return 0;
}

/* kernel32 */

int GetTickCount(void)
{
    struct timespec ts;
    clock_gettime(CLOCK_BOOTTIME, &ts);
    return (int)(uint32_t)((uint64_t)ts.tv_sec * 1000 + ts.tv_nsec / 1000000);
}

/* mpr: the NETRESOURCE record as the console lays it out. */

typedef struct
{
    int32_t dwScope, dwType, dwDisplayType, dwUsage;
    const char *lpLocalName, *lpRemoteName, *lpComment, *lpProvider;
} NETRESOURCEA;

#define ERROR_BAD_NET_NAME 67

/* MONO_IOMAP=all makes \\NAME\SHARE\file the path /NAME/SHARE/file: /NAME becomes a link to
 * net/NAME in the folder dir, if that holds the share (NAME in any case, as Windows takes it). */
static int connect_share(const char *dir, const char *remote)
{
    char name[256], share[256], net[4096], target[4096], root[300], old[4096];
    struct dirent *entry;
    struct stat st;
    ssize_t len;
    DIR *d;
    if (!remote || sscanf(remote, "\\\\%255[^\\]\\%255[^\\]", name, share) != 2)
        return ERROR_BAD_NET_NAME;
    snprintf(net, sizeof net, "%s/net", dir);
    target[0] = 0;
    if ((d = opendir(net)))
    {
        while ((entry = readdir(d)))
            if (strcasecmp(entry->d_name, name) == 0)
                snprintf(target, sizeof target, "%s/%s", net, entry->d_name);
        closedir(d);
    }
    snprintf(old, sizeof old, "%s/%s", target, share);
    if (!target[0] || stat(old, &st) != 0)
        return ERROR_BAD_NET_NAME;
    snprintf(root, sizeof root, "/%s", name);
    if ((len = readlink(root, old, sizeof old - 1)) >= 0)
    {
        old[len] = 0;
        if (strcmp(old, target) == 0)
            return 0;
        unlink(root);
    }
    return symlink(target, root) == 0 ? 0 : ERROR_BAD_NET_NAME;
}

/* The folder of this library, where remote-pc.log is kept ("." when it can't be found). */
static void library_dir(char *dir, size_t size)
{
    Dl_info info;
    char *slash;
    if (dladdr((void *)library_dir, &info) && info.dli_fname && (slash = strrchr(info.dli_fname, '/')))
        snprintf(dir, size, "%.*s", (int)(slash - info.dli_fname), info.dli_fname);
    else
        snprintf(dir, size, ".");
}

/* Appends one time-stamped line to remote-pc.log in dir. */
static void remote_log(const char *dir, const char *format, ...)
{
    char path[4200];
    char stamp[32];
    time_t now = time(NULL);
    va_list args;
    FILE *log;
    snprintf(path, sizeof path, "%s/remote-pc.log", dir);
    strftime(stamp, sizeof stamp, "%Y-%m-%d %H:%M:%S", localtime(&now));
    if ((log = fopen(path, "a")))
    {
        fprintf(log, "%s ", stamp);
        va_start(args, format);
        vfprintf(log, format, args);
        va_end(args);
        fputc('\n', log);
        fclose(log);
    }
}

int WNetAddConnection2A(NETRESOURCEA *lpNetResource, const char *lpPassword, const char *lpUserName, int dwFlags)
{
    char dir[4096];
    int ret;
    library_dir(dir, sizeof dir);
    remote_log(dir, "WNetAddConnection2 remote=%s local=%s user=%s password=%s flags=%d",
               lpNetResource->lpRemoteName ? lpNetResource->lpRemoteName : "",
               lpNetResource->lpLocalName ? lpNetResource->lpLocalName : "",
               lpUserName ? lpUserName : "", lpPassword ? "(given)" : "(none)", dwFlags);
    if ((ret = connect_share(dir, lpNetResource->lpRemoteName)) != 0)
        errno = ret;
    return ret;
}

int WNetCancelConnection2A(const char *lpName, int dwFlags, int fForce)
{
    char dir[4096];
    char name[256], root[300];
    library_dir(dir, sizeof dir);
    remote_log(dir, "WNetCancelConnection2 name=%s flags=%d force=%d", lpName ? lpName : "", dwFlags, fForce);
    if (!lpName || sscanf(lpName, "\\\\%255[^\\]", name) != 1)
        return ERROR_BAD_NET_NAME;
    snprintf(root, sizeof root, "/%s", name);
    unlink(root);
    return 0;
}
