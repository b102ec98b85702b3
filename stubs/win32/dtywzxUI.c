/* Stand-in for dtywzxUI.dll, the other drug-screening engine that can't be had: it accepts every
   call and answers "0" (no warning), leaving the buffer as it is. */
#include <stdint.h>
#include <string.h>

/* The marshaller frees the returned string (with free, on Mono). */
char *dtywzxUI(int32_t code, int32_t param, char **buffer) { return strdup("0"); }
