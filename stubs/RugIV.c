/* Stand-in for the Windows DLL RugIV.dll, which can't be had here. It groups nothing: the RUG
 * codes, numbers and CMI values stay as the caller set them and nCmiArray is not touched. It writes
 * its own version mark into sDllVersion and sets lError, and returns, 1 for an empty record, else 0.
 * Mono reaches it through DemoRUGIVNET.exe.config. */
#include <stdint.h>
#include <string.h>

int64_t RugCalcIV(const char *sMdsRecord, char *sRehabType, char *sModel, double *nCmiArray,
                  int64_t *l_Mcare_short_stay, char *sAI_code, int64_t *i_adl_tot,
                  int64_t *l_depression, int64_t *l_rnursing_cnt, int64_t *i_ext_serv_level,
                  int64_t *l_sp_high_cond, int64_t *l_sp_low_cond, int64_t *l_cog_impair,
                  int64_t *l_beh_sympt, int64_t *l_ext_serv, double *n_tot_rehab_min,
                  int64_t *i_tot_rehab_days, int64_t *i_rehab_type_5days,
                  int64_t *i_rehab_type_3days, double *n_avg_rehab_min,
                  int64_t *l_rehab_ultra, int64_t *l_rehab_very, int64_t *l_rehab_high,
                  int64_t *l_rehab_medium, int64_t *l_rehab_low, int64_t *l_special_high,
                  int64_t *l_special_low, int64_t *l_clin_complex, int64_t *l_beh_cog,
                  char *sRugHier, char *sRugMax, int64_t *nRugHier,
                  int64_t *nRugMax, double *nCmiValueHier, double *nCmiValueMax,
                  char *sRugHier_NT, char *sRugMax_NT, int64_t *nRugHier_NT,
                  int64_t *nRugMax_NT, double *nCmiValueHier_NT,
                  double *nCmiValueMax_NT, char *sRugsVersion,
                  char *sDllVersion, int64_t *lError)
{
    static const char mark[] = "STUB";
    size_t room = strlen(sDllVersion);

    /* The buffer arrives filled with spaces: write within its length and leave the terminator. */
    memcpy(sDllVersion, mark, sizeof mark - 1 < room ? sizeof mark - 1 : room);
    *lError = sMdsRecord[0] == '\0' ? 1 : 0;
    return *lError;
}
