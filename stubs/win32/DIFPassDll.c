/* Stand-in for DIFPassDll.dll, a drug-screening (PASS) engine that can't be had: it accepts every
   call, reports itself enabled, and finds no warning for any drug. */
#include <stdint.h>

int32_t PassInit(const char *user, const char *dept, int32_t workStationType) { return 1; }
int32_t PassGetState(const char *queryItemNo) { return 1; }
int32_t PassSetControlParam(int32_t a, int32_t b, int32_t c, int32_t d, int32_t e) { return 0; }
int32_t PassSetPatientInfo(const char *a, const char *b, const char *c, const char *d, const char *e, const char *f, const char *g,
                           const char *h, const char *i, const char *j) { return 0; }
int32_t PassSetAllergenInfo(const char *a, const char *b, const char *c, const char *d, const char *e) { return 0; }
int32_t PassSetMedCond(const char *a, const char *b, const char *c, const char *d, const char *e, const char *f) { return 0; }
int32_t PassSetQueryDrug(const char *a, const char *b, const char *c, const char *d) { return 0; }
int32_t PassSetFloatWinPos(int32_t l, int32_t t, int32_t r, int32_t b) { return 0; }
int32_t PassSetRecipeInfo(const char *a, const char *b, const char *c, const char *d, const char *e, const char *f,
                          const char *g, const char *h, const char *i, const char *j, const char *k, const char *l) { return 0; }
int32_t PassDoCommand(int32_t commandNo) { return 0; }
/* 0: no warning for the drug. */
int32_t PassGetWarn(const char *drugUniqueCode) { return 0; }
int32_t PassSetWarnDrug(const char *drugUniqueCode) { return 0; }
int32_t PassQuit(void) { return 0; }
