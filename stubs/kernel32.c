/* Stands in for the three kernel32.dll functions cydeTo's first commit calls (Sleep,
   GetUserDefaultLangID, ExitProcess); Mono loads it as libkernel32.so for Lib "kernel32". */
#include <stdlib.h>
#include <string.h>
#include <unistd.h>

void Sleep(int milliseconds) { usleep((useconds_t)milliseconds * 1000); }

/* The user's language from LANG: Hebrew 1037, British English 2057, French 1036, else 1033. */
short GetUserDefaultLangID(void)
{
    const char *lang = getenv("LANG");
    if (lang == NULL) return 1033;
    if (strncmp(lang, "he", 2) == 0) return 1037;
    if (strncmp(lang, "en_GB", 5) == 0) return 2057;
    if (strncmp(lang, "fr", 2) == 0) return 1036;
    return 1033;
}

void ExitProcess(int code) { exit(code); }
