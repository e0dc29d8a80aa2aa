/* Stand-in for Windows CE's coredll.dll, with only RegisterWindowMessage: each distinct
   name gets its own message number from 0xC000 up, and the same name always the same. */
#include <stdlib.h>
#include <string.h>

static char *names[0x4000];
static unsigned count;

unsigned RegisterWindowMessage(const char *name)
{
    unsigned i;
    for (i = 0; i < count; i++)
        if (strcmp(names[i], name) == 0)
            return 0xC000 + i;
    if (count == 0x4000)
        return 0;
    names[count] = strdup(name);
    return 0xC000 + count++;
}
