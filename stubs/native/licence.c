/* Plain stand-in for the licence devices PelmeLin calls, which are not rebuilt: the Dinkey dongle
 * libraries (dpwin32/dpwin64.dll DDProtCheck / DDGetNetUserList, DinkeyChange/DinkeyChange64.dll
 * DC*, DD32.DLL) and SerialShield.dll, for Mono on Linux (mapped by dllmaps in
 * PelmeLin.exe.config). Every call answers as when no dongle or licence is present: the dongle
 * calls return 401, the code both of the program's dongle message tables (App/DongleNative.vb,
 * App/DongleInterop.vb) answer first and that BuildDongleReport singles out, with no entries;
 * SerialShield reports locked and expired. Nothing here can pass a check. */
#include <stdlib.h>
#include <string.h>

#define NO_DONGLE 401

int DDProtCheck(void *info, void *buf) { (void)info; (void)buf; return NO_DONGLE; }

int DDGetNetUserList(char **name, int *handle, void *info, int len, int *maxlen)
{
    (void)name; (void)handle; (void)info; (void)len;
    if (maxlen) *maxlen = 0;
    return NO_DONGLE;
}

int DCGetInfo(int command, int flags, const char *password, int max, int *count,
              int *types, int *modes, unsigned char *names, unsigned int *serials, int *values)
{
    (void)command; (void)flags; (void)password; (void)max; (void)types; (void)modes;
    (void)names; (void)serials; (void)values;
    if (count) *count = 0;
    return NO_DONGLE;
}

int DCGetDiagnosticInfo(const char *file) { (void)file; return NO_DONGLE; }

int DCDoUpdateCodeString(const char *code, int *result, int *ext)
{
    (void)code;
    if (result) *result = 0;
    if (ext) *ext = 0;
    return NO_DONGLE;
}

int DCDoUpdateCodeFromFile(const char *file, int *result, int *ext)
{
    return DCDoUpdateCodeString(file, result, ext);
}

int DCRestoreDinkeyFDLite(void) { return NO_DONGLE; }

int DCGetMachineID(unsigned int *id, int *ext)
{
    if (id) *id = 0;
    if (ext) *ext = 0;
    return NO_DONGLE;
}

int DCDownloadSoftwareKey(unsigned int id, int *ext)
{
    (void)id;
    if (ext) *ext = 0;
    return NO_DONGLE;
}

int GetAlgVars(int *a, int *b, int *c, int *d)
{
    if (a) *a = 0;
    if (b) *b = 0;
    if (c) *c = 0;
    if (d) *d = 0;
    return NO_DONGLE;
}

int DD32(void *record) { (void)record; return NO_DONGLE; }
int DD32VB(void *record, void *data) { (void)record; (void)data; return NO_DONGLE; }

/* SerialShield: no licence. Strings are handed over in malloc'd memory, which Mono frees. */
void SS_Initialize(void) {}
int SS_IsUnlocked(void) { return 0; }
int SS_TrialExpired(void) { return 1; }
int SS_TrialMode(void) { return 0; }
char *SS_LicenseInfo(void) { return strdup(""); }
