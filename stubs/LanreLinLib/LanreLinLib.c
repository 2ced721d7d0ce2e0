/*
 * Stand-in for the native LanreLinLib.dll, which is not available (Windows-only, not in the code base).
 * Written from the wrappers that call it: 009 LanreLinWrapper.cs and 011 TwoFish.cs.
 * Exports the functions they import (init, destroy, encryptFile, decryptFile, encryptToBuffer,
 * decryptToBuffer, encryptBufferToBuffer, decryptBufferToBuffer, freeBuffer) and does real Twofish
 * encryption through libgcrypt: CBC mode, all-zero IV, PKCS#7 padding (so the output grows to whole
 * 16-byte blocks and the decrypted size comes back through the size pointer).
 * Keys: the key string's bytes, up to 256 bits (32 bytes); shorter keys are zero-padded as the
 * Twofish definition does, to 128 bits (1-16 bytes, GCRY_CIPHER_TWOFISH128) or 256 bits
 * (17-32 bytes, GCRY_CIPHER_TWOFISH). An empty or longer key fails.
 * Failure: buffer functions return NULL; file functions write no destination file.
 * Files written by the real library cannot be read by this one (its file format is unknown).
 * Built by the wrappers' projects (LanreLinLib.targets): gcc -shared -fPIC LanreLinLib.c -lgcrypt.
 */
#include <gcrypt.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define BLOCK 16

static int ensure_init(void)
{
    if (!gcry_control(GCRYCTL_INITIALIZATION_FINISHED_P)) {
        if (!gcry_check_version(GCRYPT_VERSION))
            return 0;
        gcry_control(GCRYCTL_DISABLE_SECMEM, 0);
        gcry_control(GCRYCTL_INITIALIZATION_FINISHED, 0);
    }
    return 1;
}

/* Encrypts or decrypts len bytes of src; returns a malloc'd buffer and its length in *outLen, or NULL. */
static unsigned char *crypt_bytes(const char *key, const unsigned char *src, int len, int encrypt, int *outLen)
{
    unsigned char keyBytes[32] = { 0 };
    size_t keyLen = key ? strlen(key) : 0;
    gcry_cipher_hd_t hd;
    unsigned char *out;
    int algo, size, pad;

    if (!ensure_init() || keyLen == 0 || keyLen > 32 || len < 0 || (len > 0 && !src))
        return NULL;
    if (!encrypt && (len == 0 || len % BLOCK != 0))
        return NULL;
    memcpy(keyBytes, key, keyLen);
    algo = keyLen <= 16 ? GCRY_CIPHER_TWOFISH128 : GCRY_CIPHER_TWOFISH;

    size = encrypt ? (len / BLOCK + 1) * BLOCK : len;
    out = malloc(size);
    if (!out)
        return NULL;
    if (encrypt) {
        pad = size - len;
        if (len > 0)
            memcpy(out, src, len);
        memset(out + len, pad, pad);
    } else {
        memcpy(out, src, len);
    }

    if (gcry_cipher_open(&hd, algo, GCRY_CIPHER_MODE_CBC, 0)) {
        free(out);
        return NULL;
    }
    if (gcry_cipher_setkey(hd, keyBytes, gcry_cipher_get_algo_keylen(algo))
        || gcry_cipher_setiv(hd, NULL, 0)
        || (encrypt ? gcry_cipher_encrypt(hd, out, size, NULL, 0)
                    : gcry_cipher_decrypt(hd, out, size, NULL, 0))) {
        gcry_cipher_close(hd);
        free(out);
        return NULL;
    }
    gcry_cipher_close(hd);

    if (!encrypt) {
        pad = out[size - 1];
        if (pad < 1 || pad > BLOCK) {
            free(out);
            return NULL;
        }
        for (int i = size - pad; i < size; i++) {
            if (out[i] != pad) {
                free(out);
                return NULL;
            }
        }
        size -= pad;
    }
    *outLen = size;
    return out;
}

/* Reads a whole file into a malloc'd buffer (at least one byte allocated). */
static unsigned char *read_file(const char *path, int *len)
{
    FILE *f = path ? fopen(path, "rb") : NULL;
    unsigned char *buf;
    long size;

    if (!f)
        return NULL;
    if (fseek(f, 0, SEEK_END) != 0 || (size = ftell(f)) < 0 || size > 0x7fffffff - 2 * BLOCK
        || fseek(f, 0, SEEK_SET) != 0) {
        fclose(f);
        return NULL;
    }
    buf = malloc(size > 0 ? size : 1);
    if (buf && size > 0 && fread(buf, 1, size, f) != (size_t)size) {
        free(buf);
        buf = NULL;
    }
    fclose(f);
    *len = (int)size;
    return buf;
}

static unsigned char *crypt_file_to_buffer(const char *key, const char *srcFile, int *size, int encrypt)
{
    int len = 0;
    unsigned char *in = read_file(srcFile, &len);
    unsigned char *out;

    if (!in)
        return NULL;
    out = crypt_bytes(key, in, len, encrypt, size);
    free(in);
    return out;
}

static void crypt_file(const char *key, const char *srcFile, const char *dstFile, int encrypt)
{
    int size = 0;
    unsigned char *out = crypt_file_to_buffer(key, srcFile, &size, encrypt);
    FILE *f;

    if (!out)
        return;
    f = dstFile ? fopen(dstFile, "wb") : NULL;
    if (f) {
        fwrite(out, 1, size, f);
        fclose(f);
    }
    free(out);
}

void init(void)
{
    ensure_init();
}

/* libgcrypt keeps no per-caller state here: each call opens and closes its own cipher handle. */
void destroy(void)
{
}

void encryptFile(const char *keyBytes, const char *srcFile, const char *dstFile)
{
    crypt_file(keyBytes, srcFile, dstFile, 1);
}

void decryptFile(const char *keyBytes, const char *srcFile, const char *dstFile)
{
    crypt_file(keyBytes, srcFile, dstFile, 0);
}

unsigned char *encryptToBuffer(const char *keyBytes, const char *srcFile, int *fileSize)
{
    return crypt_file_to_buffer(keyBytes, srcFile, fileSize, 1);
}

unsigned char *decryptToBuffer(const char *keyBytes, const char *srcFile, int *fileSize)
{
    return crypt_file_to_buffer(keyBytes, srcFile, fileSize, 0);
}

unsigned char *encryptBufferToBuffer(const char *keyBytes, const char *srcBuffer, int *bufferSize)
{
    return crypt_bytes(keyBytes, (const unsigned char *)srcBuffer, *bufferSize, 1, bufferSize);
}

unsigned char *decryptBufferToBuffer(const char *keyBytes, const char *srcBuffer, int *bufferSize)
{
    return crypt_bytes(keyBytes, (const unsigned char *)srcBuffer, *bufferSize, 0, bufferSize);
}

void freeBuffer(unsigned char *buffer)
{
    free(buffer);
}
