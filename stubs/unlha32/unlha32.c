/*
 * Stand-in for unlha32.dll, the Windows LHA archiver library that HSqlTool's CLha calls through
 * its command-line entry point Unlha(hwnd, cmdline, output, size). It takes the two command lines
 * CLha builds and hands the archive work on to Debian's jlha (jlha-utils):
 *   u <switches> archive basedir\ file...   adds the files, stored by their path under basedir
 *   e <switches> archive dir\ *.*            extracts every file of the archive into dir
 * Names may be quoted (CLha quotes those holding a space or a comma) and use backslashes. It
 * returns 0 on success and non-zero on failure, and leaves a short message in output.
 */
#include <errno.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>
#include <sys/wait.h>
#include <unistd.h>

#define MAX_ARGS 64

/* Splits cmd into words; double quotes group a word. Backslashes become slashes. */
static int split(const char *cmd, char *buf, char **words)
{
    int n = 0;
    strcpy(buf, cmd);
    char *p = buf;
    while (*p && n < MAX_ARGS) {
        while (*p == ' ') p++;
        if (!*p) break;
        char *out = p;
        words[n++] = p;
        int quoted = 0;
        while (*p && (quoted || *p != ' ')) {
            char c = (*p == '\\') ? '/' : *p;
            if (c == '"') quoted = !quoted;
            else if (!(c == '/' && out > words[n - 1] && out[-1] == '/')) *out++ = c;   /* "a\\b" is "a/b" */
            p++;
        }
        if (*p) p++;
        *out = '\0';
    }
    return n;
}

static void make_dirs(const char *path)
{
    char tmp[4096];
    snprintf(tmp, sizeof tmp, "%s", path);
    for (char *p = tmp + 1; *p; p++) {
        if (*p == '/') { *p = '\0'; mkdir(tmp, 0777); *p = '/'; }
    }
    mkdir(tmp, 0777);
}

/* Runs jlha with args in dir and returns its exit status. */
static int run_jlha(const char *dir, char **args)
{
    pid_t pid = fork();
    if (pid < 0) return -1;
    if (pid == 0) {
        if (chdir(dir) != 0) _exit(126);
        execvp("jlha", args);
        _exit(127);
    }
    int status;
    if (waitpid(pid, &status, 0) < 0) return -1;
    return WIFEXITED(status) ? WEXITSTATUS(status) : -1;
}

static void absolute(const char *path, char *out, size_t size)
{
    char cwd[4096];
    if (path[0] == '/' || !getcwd(cwd, sizeof cwd)) snprintf(out, size, "%s", path);
    else snprintf(out, size, "%s/%s", cwd, path);
}

int Unlha(int hwnd, const char *cmdline, char *output, int size)
{
    (void)hwnd;
    char buf[8192], archive[4096], dir[4096];
    char *words[MAX_ARGS], *args[MAX_ARGS + 4];
    if (!cmdline || strlen(cmdline) >= sizeof buf) return 1;
    int n = split(cmdline, buf, words), i = 1, rc;
    while (i < n && words[i][0] == '-') i++;            /* switches */
    if (n < 1 || n - i < 2) return 1;
    absolute(words[i], archive, sizeof archive);
    absolute(words[i + 1], dir, sizeof dir);
    int a = 0;
    args[a++] = "jlha";
    if (strcmp(words[0], "u") == 0) {
        struct stat st;
        if (stat(dir, &st) != 0) return 2;
        args[a++] = "u";
        args[a++] = archive;
        size_t len = strlen(dir);
        while (len > 1 && dir[len - 1] == '/') dir[--len] = '\0';
        for (int f = i + 2; f < n; f++) {
            char *name = words[f];
            /* a file under basedir is stored by its path from there */
            if (strncmp(name, dir, len) == 0 && name[len] == '/') name += len + 1;
            args[a++] = name;
        }
        args[a] = NULL;
        rc = run_jlha(dir, args);
        if (rc == 0 && stat(archive, &st) != 0) rc = 3;
    } else if (strcmp(words[0], "e") == 0 || strcmp(words[0], "x") == 0) {
        struct stat st;
        if (stat(archive, &st) != 0) return 2;
        make_dirs(dir);
        args[a++] = "x";
        args[a++] = archive;
        args[a] = NULL;                                  /* "*.*": every file */
        rc = run_jlha(dir, args);
    } else {
        return 1;
    }
    if (output && size > 0) snprintf(output, (size_t)size, "%s %s: %s", words[0], archive, rc == 0 ? "ok" : "failed");
    return rc;
}
