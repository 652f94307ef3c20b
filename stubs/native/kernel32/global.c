/* Stand-in for kernel32.dll GlobalAlloc/GlobalLock/GlobalUnlock/GlobalFree: small integer handles to memory blocks. */
#include <pthread.h>
#include <stdint.h>
#include <stdlib.h>

typedef struct { void *p; int locks; } block_t;

static block_t *blocks;            /* handle h is blocks[h - 1]; a free slot has p == NULL */
static int nblocks;
static pthread_mutex_t mutex = PTHREAD_MUTEX_INITIALIZER;

static block_t *block(int h)
{
	return h > 0 && h <= nblocks && blocks[h - 1].p ? &blocks[h - 1] : NULL;
}

int GlobalAlloc(unsigned flags, unsigned bytes)
{
	int h;
	void *p = calloc(1, bytes ? bytes : 1);
	if (!p) return 0;
	pthread_mutex_lock(&mutex);
	for (h = 1; h <= nblocks && blocks[h - 1].p; h++) ;
	if (h > nblocks) {
		block_t *grown = realloc(blocks, sizeof(block_t) * (nblocks + 64));
		if (!grown) { pthread_mutex_unlock(&mutex); free(p); return 0; }
		blocks = grown;
		for (; nblocks < h + 63; nblocks++) blocks[nblocks].p = NULL;
	}
	blocks[h - 1].p = p;
	blocks[h - 1].locks = 0;
	pthread_mutex_unlock(&mutex);
	return h;
}

void *GlobalLock(int h)
{
	void *p = NULL;
	block_t *b;
	pthread_mutex_lock(&mutex);
	if ((b = block(h))) { b->locks++; p = b->p; }
	pthread_mutex_unlock(&mutex);
	return p;
}

/* Nonzero while the block is still locked. */
intptr_t GlobalUnlock(int h)
{
	intptr_t locks = 0;
	block_t *b;
	pthread_mutex_lock(&mutex);
	if ((b = block(h)) && b->locks > 0) locks = --b->locks;
	pthread_mutex_unlock(&mutex);
	return locks;
}

/* 0 when freed, the handle itself when it was no valid handle. */
int GlobalFree(int h)
{
	block_t *b;
	pthread_mutex_lock(&mutex);
	if ((b = block(h))) { free(b->p); b->p = NULL; h = 0; }
	pthread_mutex_unlock(&mutex);
	return h;
}
