/*
 * Stand-in for the HTML Help viewer (hhctrl.ocx), which Mono cannot load on this machine.
 * The help library's DaltenoComponentsHelpLib.dll.config maps "hhctrl.ocx" to this library.
 * It shows nothing: each HtmlHelp call is appended as one tab-separated line
 * (file, command, data) to the file named by HHCTRL_LOG (default /tmp/hhctrl-calls.log),
 * and a window handle is returned. For HH_DISPLAY_SEARCH the data is the search text of the
 * HH_FTS_QUERY that the caller passes.
 */
#include <stdio.h>
#include <stdlib.h>
#include <stdint.h>

#define HH_DISPLAY_SEARCH 3

struct hh_fts_query {
    int32_t cbStruct;
    int32_t fUniCodeStrings;
    const char *pszSearchQuery;
    int32_t iProximity;
    int32_t fStemmedSearch;
    int32_t fTitleOnly;
    int32_t fExecute;
    const char *pszWindow;
};

static int32_t calls;

int32_t HtmlHelp(int32_t hwnd, const char *file, int32_t command, intptr_t data)
{
    const char *path = getenv("HHCTRL_LOG");
    FILE *log = fopen(path && *path ? path : "/tmp/hhctrl-calls.log", "a");
    if (log == NULL)
        return 0;
    if (command == HH_DISPLAY_SEARCH && data != 0) {
        const struct hh_fts_query *query = (const struct hh_fts_query *)data;
        fprintf(log, "%s\t%d\tsearch:%s\n", file ? file : "", command,
                query->pszSearchQuery ? query->pszSearchQuery : "");
    } else {
        fprintf(log, "%s\t%d\t%ld\n", file ? file : "", command, (long)data);
    }
    fclose(log);
    return 0x1000 + ++calls;
}
