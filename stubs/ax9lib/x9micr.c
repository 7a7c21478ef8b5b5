/* x9micr.c: stand-in X9 engine entries that parse a MICR line and an on-us field (see
 * x9util.h). The character translator names, in order, the source's characters for the digits
 * 0-9, the transit, amount, on-us and dash symbols, space and the reject character; any further
 * ones are ignored. On-us symbols come out as '/', as in the 25 record. */
#include <string.h>
#include "x9util.h"

static void put(char *out, const char *s, int n)
{
    snprintf(out, 64, "%.*s", n < 63 ? n : 63, s);
}

/* The characters of s[a, b) that are digits, dashes or rejects (on-us symbols as '/' with slash). */
static void keep(const char *s, int a, int b, int slash, char *out)
{
    char v[256];
    int n = 0;
    for (int i = a; i < b && n < 255; i++)
        if ((s[i] >= '0' && s[i] <= '9') || s[i] == '-' || s[i] == '*') v[n++] = s[i];
        else if (slash && s[i] == 'O') v[n++] = '/';
    put(out, v, n);
}

int ax9MicrParse(const char *source, const char *char_translator, char *auxOnus, char *epc, char *route, char *onus, char *amount)
{
    static const char canon[] = "0123456789T$O- *";
    char s[256];
    int n = 0, t1 = -1, t2 = -1, a1, e;
    auxOnus[0] = epc[0] = route[0] = onus[0] = amount[0] = 0;
    if (!source || !char_translator) return X9_BADPARAM;
    for (const char *c = source; *c && n < 255; c++) {
        const char *at = strchr(char_translator, *c);
        if (at && at - char_translator < 16) s[n++] = canon[at - char_translator];
    }
    s[n] = 0;
    for (int i = 0; i < n; i++) if (s[i] == 'T') { if (t1 < 0) t1 = i; else if (t2 < 0) t2 = i; }
    if (t2 < 0) return X9_BADPARAM;
    keep(s, t1 + 1, t2, 0, route);
    for (a1 = t2 + 1; a1 < n && s[a1] != '$'; a1++) ;
    keep(s, a1, n, 0, amount);
    keep(s, t2 + 1, a1, 1, onus);
    for (e = t1; e > 0 && s[e - 1] == ' '; e--) ;
    if (e > 0 && s[e - 1] >= '0' && s[e - 1] <= '9' && (e == 1 || s[e - 2] == ' ' || s[e - 2] == 'O')) {
        put(epc, s + e - 1, 1);
        e--;
    }
    keep(s, 0, e, 0, auxOnus);
    return X9_OK;
}

/* formatData (szData), when given, is a mask laid over the on-us field whose 'A's mark the
 * account's characters; without one the account is the longest part between on-us symbols. The
 * rest of the field is the not-account part. accountType: 0 no account, 1 personal (no auxiliary
 * on-us), 2 business (serial number in the auxiliary on-us). */
int ax9AccountParse(X9Parameters *param, char *onusField, int nSizeOnus, char *auxOnusField, int nSizeAux, char *accountField,
    int nSizeAccount, char *notAccountField, int nSizeNotAccount, int *accountType, int nSizeAccountType)
{
    char account[128] = "", rest[128] = "", serial[32];
    int na = 0, nr = 0;
    const char *mask = param->szData;
    (void)nSizeOnus; (void)nSizeAux; (void)nSizeAccountType;
    if (mask[0]) {
        for (int i = 0; onusField[i] && i < 127; i++)
            if (i < (int)strlen(mask) && mask[i] == 'A') { if (onusField[i] != ' ') account[na++] = onusField[i]; }
            else if (onusField[i] != ' ') rest[nr++] = onusField[i];
        account[na] = rest[nr] = 0;
    } else {
        x9_split_onus(onusField, auxOnusField, account, serial);
        const char *at = account[0] ? strstr(onusField, account) : NULL;
        for (int i = 0; onusField[i] && nr < 127; i++)
            if (!at || i < at - onusField || i >= at - onusField + (int)strlen(account)) { if (onusField[i] != ' ') rest[nr++] = onusField[i]; }
        rest[nr] = 0;
    }
    snprintf(accountField, nSizeAccount, "%s", account);
    snprintf(notAccountField, nSizeNotAccount, "%s", rest);
    *accountType = !account[0] ? 0 : strspn(auxOnusField, " ") < strlen(auxOnusField) ? 2 : 1;
    return account[0] ? X9_OK : X9_NOTFOUND;
}
