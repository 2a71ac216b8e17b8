/* Stand-in for the Windows DLLs that Form1.vb declares, which this machine doesn't have:
 * LoadLibrary and FreeLibrary (Kernel32.dll), LoadString (User32.dll) and SHChangeNotify
 * (shell32.dll). The build makes it libwindows.so, and the dllmap in App.config sends those three
 * DLLs' calls there. Mono passes strings as UTF-8. */
#include <stdio.h>
#include <string.h>
#include <strings.h>

struct module {
    const char *name;
    struct { unsigned id; const char *text; } strings[2];
};

/* Shell32.dll's string table, as English Windows has it, for the verbs that the program reads. */
static struct module shell32 = { "Shell32.dll", { { 5386, "Pin to Tas&kbar" }, { 5387, "Unpin from Tas&kbar" } } };
static int shell32_loads;

void *LoadLibrary(const char *file_name)
{
    if (strcasecmp(file_name, shell32.name) != 0)
        return NULL;
    shell32_loads++;
    return &shell32;
}

int FreeLibrary(void *module)
{
    if (module != &shell32 || shell32_loads == 0)
        return 0;
    shell32_loads--;
    return 1;
}

int LoadString(void *module, unsigned id, char *buffer, int buffer_max)
{
    if (module != &shell32 || shell32_loads == 0 || buffer_max < 1)
        return 0;
    for (size_t i = 0; i < sizeof shell32.strings / sizeof shell32.strings[0]; i++) {
        if (shell32.strings[i].id != id)
            continue;
        size_t length = strlen(shell32.strings[i].text);
        if (length > (size_t)buffer_max - 1)
            length = (size_t)buffer_max - 1;
        memcpy(buffer, shell32.strings[i].text, length);
        buffer[length] = '\0';
        return (int)length;
    }
    return 0;
}

void SHChangeNotify(int event_id, unsigned flags, void *item1, void *item2)
{
    (void)item1;
    (void)item2;
    fprintf(stderr, "SHChangeNotify: event 0x%X, flags 0x%X\n", (unsigned)event_id, flags);
}
