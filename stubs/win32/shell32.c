/* Stand-in for the Windows shell32.dll function that CommonLib declares: there is no shell, so
   no file information is given. */
#include <stdint.h>

int32_t SHGetFileInfo(const char *pszPath, int32_t dwFileAttributes, void *psfi, int32_t cbFileInfo, int32_t uFlags) { return 0; }
