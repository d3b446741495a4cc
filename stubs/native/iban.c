/* Stand-in for the native Iban.dll (not available here): ExtractSbeAccountFromIBAN as
   declared in 001_PAYMENT/src/ImplIMP.vb. It checks the IBAN (letters, digits, ISO 7064
   mod 97) and copies into the caller's buffers the account (the IBAN's national part,
   behind the country code and check digits), the check digits (key) and the country code.
   A null buffer or a length of 0 means that output is not wanted; a length is the buffer's
   size with room for the terminating zero.
   Returns 0 on success, 1 when no IBAN is given, 2 when it is malformed, 3 when its check
   digits are wrong, 4 when a buffer is too small. */
#include <string.h>

static int put(char *dst, int len, const char *src, size_t n)
{
    if (dst == NULL || len <= 0) return 0;
    if ((size_t)len < n + 1) return 4;
    memcpy(dst, src, n);
    dst[n] = '\0';
    return 0;
}

int ExtractSbeAccountFromIBAN(const char *pszIban, char *pszRIB, int iRIBLen, char *pszKey, int iKeyLen,
                              char *pszCountryCode, int iCountryCodeLen)
{
    size_t n, i;
    unsigned rem = 0;

    if (pszIban == NULL || *pszIban == '\0') return 1;
    n = strlen(pszIban);
    if (n < 5 || n > 34) return 2;
    for (i = 0; i < n; i++) {
        char c = pszIban[i];
        int upper = c >= 'A' && c <= 'Z', digit = c >= '0' && c <= '9';
        if (i < 2 ? !upper : i < 4 ? !digit : !(upper || digit)) return 2;
    }
    /* The country code and check digits move to the end; letters count as 10..35. */
    for (i = 0; i < n; i++) {
        char c = pszIban[(i + 4) % n];
        rem = c <= '9' ? (rem * 10 + (unsigned)(c - '0')) % 97 : (rem * 100 + (unsigned)(c - 'A' + 10)) % 97;
    }
    if (rem != 1) return 3;
    if (put(pszRIB, iRIBLen, pszIban + 4, n - 4) || put(pszKey, iKeyLen, pszIban + 2, 2)
        || put(pszCountryCode, iCountryCodeLen, pszIban, 2)) return 4;
    return 0;
}
