/* Stand-in for the Windows imm32.dll functions that CommonLib declares: there is no input method
   editor, so no window has an input context. */
#include <stdint.h>

int32_t ImmGetContext(int32_t hwnd) { return 0; }
int32_t ImmGetConversionStatus(int32_t himc, int32_t *lpdw, int32_t *lpdw2) { *lpdw = 0; *lpdw2 = 0; return 0; }
int32_t ImmSimulateHotKey(int32_t hwnd, int32_t dw) { return 0; }
int32_t ImmReleaseContext(int32_t hwnd, int32_t himc) { return 1; }
