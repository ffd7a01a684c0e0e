/* Stand-in for btm64si.dll, the licence DLL, which is not to be had here: a licence stand-in that
   always refuses. Every entry that MTimeCheck and Ckit declare answers 0 (False). */

int sEnviromentInitialize(const char *szProgramID, const char *szTrialOnly, const char *szTarget, const char *szUseDay) { return 0; }

int swRegularLicenseCheck2(const char *szProgramID) { return 0; }

int sShowCountDownDialog(const char *szProgramID, const char *sMode) { return 0; }

int sReturnLicense(const char *szProgramID) { return 0; }
