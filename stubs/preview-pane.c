/* Stand-in for the preview pane of Windows' display settings: opens a 152x112 window at
 * (100, 100), runs the command it is given with "/p <window id>" appended, and waits for it.
 * Build: gcc -o preview-pane preview-pane.c -lX11
 * Use: preview-pane mono nettalnotraScreenSaverKURERU.exe */
#include <X11/Xlib.h>
#include <signal.h>
#include <stdio.h>
#include <stdlib.h>
#include <sys/wait.h>
#include <unistd.h>

static pid_t child;

static void stop(int sig)
{
    kill(child, sig);
}

int main(int argc, char **argv)
{
    Display *d = XOpenDisplay(NULL);
    Window pane;
    XEvent e;
    char id[32];
    char **args;
    int i, status;

    if (argc < 2 || !d) {
        fprintf(stderr, "usage: preview-pane command [argument...] (on an X display)\n");
        return 2;
    }
    pane = XCreateSimpleWindow(d, DefaultRootWindow(d), 100, 100, 152, 112, 0, 0,
                               WhitePixel(d, DefaultScreen(d)));
    XSelectInput(d, pane, StructureNotifyMask);
    XMapWindow(d, pane);
    do XNextEvent(d, &e); while (e.type != MapNotify);

    snprintf(id, sizeof id, "%lu", pane);
    args = calloc(argc + 2, sizeof *args);
    for (i = 1; i < argc; i++) args[i - 1] = argv[i];
    args[argc - 1] = "/p";
    args[argc] = id;

    child = fork();
    if (child == 0) {
        execvp(args[0], args);
        perror(args[0]);
        _exit(127);
    }
    signal(SIGTERM, stop);
    waitpid(child, &status, 0);
    XCloseDisplay(d);
    return WIFEXITED(status) ? WEXITSTATUS(status) : 1;
}
