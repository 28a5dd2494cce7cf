/* Stand-in for graphics.dll, the program's native engine, for the calls that the library makes:
 * DM_Digress1..3 compute a 128-bit digest (MD5, from libssl's libcrypto) and
 * ClassifyNonNumericStringW is a plain stand-in, as the engine's classes of non-numeric text are
 * not known here. */
#include <openssl/evp.h>
#include <string.h>

static EVP_MD_CTX *digest;

/* Starts a digest. */
void DM_Digress1(void)
{
    if (!digest)
        digest = EVP_MD_CTX_new();
    EVP_DigestInit_ex(digest, EVP_md5(), NULL);
}

/* Adds nBytes bytes from a. */
void DM_Digress2(const void *a, int nBytes)
{
    EVP_DigestUpdate(digest, a, nBytes);
}

/* Writes the digest into four Integers starting at result. */
void DM_Digress3(int *result)
{
    unsigned char d[EVP_MAX_MD_SIZE];
    unsigned int n;
    EVP_DigestFinal_ex(digest, d, &n);
    memcpy(result, d, 16);
}

/* Any text is in a class above 4 and other than 26: not a number, not empty. */
int ClassifyNonNumericStringW(const unsigned short *s, int cp)
{
    return 27;
}
