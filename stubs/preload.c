/* Stand-in for the desktop's URL handler and for DNS, loaded through LD_PRELOAD.
 * Browser: Mono 6.8's Process.Start("https://...") looks the URL up as a program in the current
 * folder and each PATH folder ("<dir>/<url>") and execs it. Here such a path (one holding "://")
 * looks like an executable file, and exec of it runs $JALNODOR_BROWSER with the URL instead.
 * Hosts: a name ending in ".example" resolves as 127.0.0.1, where the stub server listens. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <ctype.h>
#include <errno.h>
#include <fcntl.h>
#include <netdb.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>
#include <unistd.h>

#define REAL(name) static __typeof__(name) *real; if (!real) real = dlsym(RTLD_NEXT, #name)

/* The URL inside "<dir>/<url>": it starts at the scheme letters just before "://". */
static const char *url_of(const char *path)
{
    const char *p = path ? strstr(path, "://") : NULL;
    if (!p) return NULL;
    while (p > path && isalpha((unsigned char)p[-1])) p--;
    return p;
}

static int fake_stat(struct stat *st)
{
    memset(st, 0, sizeof *st);
    st->st_mode = S_IFREG | 0755;
    st->st_nlink = 1;
    st->st_size = 1;
    return 0;
}

int access(const char *path, int mode)
{
    REAL(access);
    return url_of(path) ? 0 : real(path, mode);
}

int faccessat(int dirfd, const char *path, int mode, int flags)
{
    REAL(faccessat);
    return url_of(path) ? 0 : real(dirfd, path, mode, flags);
}

int stat(const char *path, struct stat *st)
{
    REAL(stat);
    return url_of(path) ? fake_stat(st) : real(path, st);
}

int lstat(const char *path, struct stat *st)
{
    REAL(lstat);
    return url_of(path) ? fake_stat(st) : real(path, st);
}

int fstatat(int dirfd, const char *path, struct stat *st, int flags)
{
    REAL(fstatat);
    return url_of(path) ? fake_stat(st) : real(dirfd, path, st, flags);
}

int execve(const char *path, char *const argv[], char *const envp[])
{
    REAL(execve);
    const char *url = url_of(path), *browser = getenv("JALNODOR_BROWSER");
    if (url && browser && *browser) {
        char *args[] = { (char *)browser, (char *)url, NULL };
        return real(browser, args, envp);
    }
    return real(path, argv, envp);
}

int execv(const char *path, char *const argv[])
{
    extern char **environ;
    return execve(path, argv, environ);
}

int getaddrinfo(const char *node, const char *service, const struct addrinfo *hints,
                struct addrinfo **res)
{
    REAL(getaddrinfo);
    size_t n = node ? strlen(node) : 0;
    if (n > 8 && strcasecmp(node + n - 8, ".example") == 0) node = "127.0.0.1";
    return real(node, service, hints, res);
}
