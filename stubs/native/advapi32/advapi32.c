/* Stand-in for advapi32.dll LogonUserA, the Windows domain sign-in that Logon (027) checks a user with.
 * The accounts are read from the file named by $SOLRATO_LOGON_ACCOUNTS, else ~/.config/solrato/accounts:
 * one account a line, "DOMAIN\user:<SHA-256 of the password in hex>" ('#' starts a comment line), e.g.
 *   printf '%s\\%s:%s\n' "$(hostname)" "$USER" "$(printf %s 'the password' | sha256sum | cut -d' ' -f1)" >> ~/.config/solrato/accounts
 * Domain and user name compare without case, as Windows does. The token is the account's line number; it holds
 * nothing, so the kernel32 stand-in's CloseHandle has nothing to free. A refused sign-in sets the last error
 * (errno, which Mono reads for SetLastError) to ERROR_LOGON_FAILURE. */
#include <errno.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

#define ERROR_LOGON_FAILURE 1326

typedef struct { uint32_t h[8]; uint64_t len; unsigned char buf[64]; size_t n; } sha256_t;

static const uint32_t K[64] = {
	0x428a2f98, 0x71374491, 0xb5c0fbcf, 0xe9b5dba5, 0x3956c25b, 0x59f111f1, 0x923f82a4, 0xab1c5ed5,
	0xd807aa98, 0x12835b01, 0x243185be, 0x550c7dc3, 0x72be5d74, 0x80deb1fe, 0x9bdc06a7, 0xc19bf174,
	0xe49b69c1, 0xefbe4786, 0x0fc19dc6, 0x240ca1cc, 0x2de92c6f, 0x4a7484aa, 0x5cb0a9dc, 0x76f988da,
	0x983e5152, 0xa831c66d, 0xb00327c8, 0xbf597fc7, 0xc6e00bf3, 0xd5a79147, 0x06ca6351, 0x14292967,
	0x27b70a85, 0x2e1b2138, 0x4d2c6dfc, 0x53380d13, 0x650a7354, 0x766a0abb, 0x81c2c92e, 0x92722c85,
	0xa2bfe8a1, 0xa81a664b, 0xc24b8b70, 0xc76c51a3, 0xd192e819, 0xd6990624, 0xf40e3585, 0x106aa070,
	0x19a4c116, 0x1e376c08, 0x2748774c, 0x34b0bcb5, 0x391c0cb3, 0x4ed8aa4a, 0x5b9cca4f, 0x682e6ff3,
	0x748f82ee, 0x78a5636f, 0x84c87814, 0x8cc70208, 0x90befffa, 0xa4506ceb, 0xbef9a3f7, 0xc67178f2 };

#define ROR(x, n) (((x) >> (n)) | ((x) << (32 - (n))))

static void sha256_block(sha256_t *s, const unsigned char *p)
{
	uint32_t w[64], a, b, c, d, e, f, g, h, t1, t2;
	int i;
	for (i = 0; i < 16; i++)
		w[i] = (uint32_t)p[4 * i] << 24 | (uint32_t)p[4 * i + 1] << 16 | (uint32_t)p[4 * i + 2] << 8 | p[4 * i + 3];
	for (; i < 64; i++)
		w[i] = w[i - 16] + (ROR(w[i - 15], 7) ^ ROR(w[i - 15], 18) ^ (w[i - 15] >> 3)) + w[i - 7] +
		       (ROR(w[i - 2], 17) ^ ROR(w[i - 2], 19) ^ (w[i - 2] >> 10));
	a = s->h[0]; b = s->h[1]; c = s->h[2]; d = s->h[3]; e = s->h[4]; f = s->h[5]; g = s->h[6]; h = s->h[7];
	for (i = 0; i < 64; i++) {
		t1 = h + (ROR(e, 6) ^ ROR(e, 11) ^ ROR(e, 25)) + ((e & f) ^ (~e & g)) + K[i] + w[i];
		t2 = (ROR(a, 2) ^ ROR(a, 13) ^ ROR(a, 22)) + ((a & b) ^ (a & c) ^ (b & c));
		h = g; g = f; f = e; e = d + t1; d = c; c = b; b = a; a = t1 + t2;
	}
	s->h[0] += a; s->h[1] += b; s->h[2] += c; s->h[3] += d; s->h[4] += e; s->h[5] += f; s->h[6] += g; s->h[7] += h;
}

static void sha256_hex(const char *text, char out[65])
{
	static const uint32_t H0[8] = { 0x6a09e667, 0xbb67ae85, 0x3c6ef372, 0xa54ff53a, 0x510e527f, 0x9b05688c, 0x1f83d9ab, 0x5be0cd19 };
	sha256_t s;
	size_t len = strlen(text), i;
	unsigned char tail[128];
	size_t rest = len % 64, tn = rest < 56 ? 64 : 128;
	memcpy(s.h, H0, sizeof H0);
	for (i = 0; i + 64 <= len; i += 64)
		sha256_block(&s, (const unsigned char *)text + i);
	memset(tail, 0, sizeof tail);
	memcpy(tail, text + i, rest);
	tail[rest] = 0x80;
	for (i = 0; i < 8; i++)
		tail[tn - 1 - i] = (unsigned char)(((uint64_t)len * 8) >> (8 * i));
	for (i = 0; i < tn; i += 64)
		sha256_block(&s, tail + i);
	for (i = 0; i < 8; i++)
		sprintf(out + 8 * i, "%08x", s.h[i]);
}

static FILE *open_accounts(void)
{
	char path[4096];
	const char *name = getenv("SOLRATO_LOGON_ACCOUNTS"), *home = getenv("HOME");
	if (name && *name)
		return fopen(name, "r");
	snprintf(path, sizeof path, "%s/.config/solrato/accounts", home ? home : "");
	return fopen(path, "r");
}

/* TRUE with *token set when the file holds DOMAIN\user with this password's hash; the logon type and provider
 * make no difference here. */
int LogonUserA(const char *user, const char *domain, const char *password, int type, int provider, intptr_t *token)
{
	char line[1024], hash[65];
	size_t dn = domain ? strlen(domain) : 0, un = user ? strlen(user) : 0;
	int number = 0, found = 0;
	FILE *f;
	if (token)
		*token = 0;
	if (!user || !password || !(f = open_accounts())) {
		errno = ERROR_LOGON_FAILURE;
		return 0;
	}
	sha256_hex(password, hash);
	while (!found && fgets(line, sizeof line, f)) {
		char *colon = strrchr(line, ':'), *end;
		number++;
		if (line[0] == '#' || !colon)
			continue;
		for (end = colon + 1; *end && *end != '\r' && *end != '\n' && *end != ' ' && *end != '\t'; end++)
			;
		*end = 0;
		found = colon - line == (long)(dn + 1 + un) && strncasecmp(line, domain ? domain : "", dn) == 0 &&
		        line[dn] == '\\' && strncasecmp(line + dn + 1, user, un) == 0 && strcasecmp(colon + 1, hash) == 0;
	}
	fclose(f);
	if (!found) {
		errno = ERROR_LOGON_FAILURE;
		return 0;
	}
	if (token)
		*token = number;
	return 1;
}
