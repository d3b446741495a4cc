/* Stand-in for the two kernel32 entry points the code declares (Windows only):
   GetThreadLocale returns the LCID of the user's locale as the environment names it
   (LC_ALL, else LANG, e.g. "fr_FR.UTF-8"); RtlZeroMemory clears a buffer. */
#include <stdlib.h>
#include <string.h>

static const struct { const char *name; unsigned lcid; } lcids[] = {
    { "en_US", 0x0409 }, { "en_GB", 0x0809 }, { "en_IE", 0x1809 }, { "en_CA", 0x1009 }, { "en_AU", 0x0C09 },
    { "fr_FR", 0x040C }, { "fr_BE", 0x080C }, { "fr_CA", 0x0C0C }, { "fr_CH", 0x100C }, { "fr_LU", 0x140C },
    { "de_DE", 0x0407 }, { "de_CH", 0x0807 }, { "de_AT", 0x0C07 }, { "de_LU", 0x1007 },
    { "nl_NL", 0x0413 }, { "nl_BE", 0x0813 }, { "it_IT", 0x0410 }, { "it_CH", 0x0810 },
    { "es_ES", 0x0C0A }, { "es_MX", 0x080A }, { "pt_PT", 0x0816 }, { "pt_BR", 0x0416 },
    { "cs_CZ", 0x0405 }, { "pl_PL", 0x0415 },
};

unsigned GetThreadLocale(void)
{
    const char *s = getenv("LC_ALL");
    char name[8];
    size_t n, i;

    if (s == NULL || *s == '\0') s = getenv("LANG");
    if (s == NULL) return 0x0409;
    n = strcspn(s, ".@");
    if (n >= sizeof name) n = sizeof name - 1;
    memcpy(name, s, n);
    name[n] = '\0';
    for (i = 0; i < sizeof lcids / sizeof lcids[0]; i++)
        if (strcmp(lcids[i].name, name) == 0) return lcids[i].lcid;
    /* A language alone, or with another territory, gets that language's first entry. */
    if (strcspn(name, "_") == 2)
        for (i = 0; i < sizeof lcids / sizeof lcids[0]; i++)
            if (strncmp(lcids[i].name, name, 2) == 0) return lcids[i].lcid;
    return 0x0409; /* "C", "POSIX" and others: English (United States) */
}

void RtlZeroMemory(void *handle, unsigned length)
{
    memset(handle, 0, length);
}
