/* Stand-in for the few user32/kernel32 functions the customization declares (FindWindow,
   SetParent, the clipboard and the global-memory calls). There is no Windows desktop here:
   no window is ever found, and the clipboard lives inside the process. Mono maps user32.dll and
   kernel32.dll to this library through the dllmap entries of the assemblies' .config files. */
#include <stdint.h>
#include <stdlib.h>
#include <string.h>

typedef struct { size_t size; int locks; unsigned char data[]; } block;
typedef struct { unsigned int format; block *mem; } entry;

#define MAX_FORMATS 64
static uint16_t *format_names[MAX_FORMATS];
static int format_count;
static entry clip[MAX_FORMATS];
static int clip_count;
static int clip_open;

static int same_name(const uint16_t *a, const uint16_t *b)
{
    for (;; a++, b++) {
        uint16_t x = *a, y = *b;
        if (x >= 'a' && x <= 'z') x -= 32;
        if (y >= 'a' && y <= 'z') y -= 32;
        if (x != y) return 0;
        if (!x) return 1;
    }
}

void *FindWindow(const void *cls, const void *name) { (void)cls; (void)name; return 0; }
void *FindWindowA(const char *cls, const char *name) { (void)cls; (void)name; return 0; }
void *FindWindowW(const uint16_t *cls, const uint16_t *name) { (void)cls; (void)name; return 0; }
void *SetParent(void *child, void *parent) { (void)child; (void)parent; return 0; }

unsigned int RegisterClipboardFormatW(const uint16_t *name)
{
    size_t n = 0;
    if (!name || !*name) return 0;
    for (int i = 0; i < format_count; i++)
        if (same_name(format_names[i], name)) return 0xC000 + i;
    if (format_count == MAX_FORMATS) return 0;
    while (name[n]) n++;
    format_names[format_count] = malloc((n + 1) * sizeof(uint16_t));
    memcpy(format_names[format_count], name, (n + 1) * sizeof(uint16_t));
    return 0xC000 + format_count++;
}

void *GlobalAlloc(unsigned int flags, size_t bytes)
{
    block *b = malloc(sizeof(block) + (bytes ? bytes : 1));
    if (!b) return 0;
    b->size = bytes;
    b->locks = 0;
    if (flags & 0x40) memset(b->data, 0, bytes); /* GMEM_ZEROINIT */
    return b;
}
void *GlobalLock(void *h) { if (!h) return 0; ((block *)h)->locks++; return ((block *)h)->data; }
int GlobalUnlock(void *h)
{
    block *b = h;
    if (!b) return 0;
    if (b->locks > 0) b->locks--;
    return b->locks > 0;
}
size_t GlobalSize(void *h) { return h ? ((block *)h)->size : 0; }

int OpenClipboard(void *owner) { (void)owner; clip_open = 1; return 1; }
int CloseClipboard(void) { int was = clip_open; clip_open = 0; return was; }
int EmptyClipboard(void)
{
    if (!clip_open) return 0;
    for (int i = 0; i < clip_count; i++) free(clip[i].mem);
    clip_count = 0;
    return 1;
}
void *GetClipboardData(unsigned int format)
{
    if (!clip_open) return 0;
    for (int i = 0; i < clip_count; i++)
        if (clip[i].format == format) return clip[i].mem;
    return 0;
}
void *SetClipboardData(unsigned int format, void *mem)
{
    if (!clip_open) return 0;
    for (int i = 0; i < clip_count; i++)
        if (clip[i].format == format) {
            if (clip[i].mem != mem) free(clip[i].mem);
            clip[i].mem = mem;
            return mem;
        }
    if (clip_count == MAX_FORMATS) return 0;
    clip[clip_count].format = format;
    clip[clip_count++].mem = mem;
    return mem;
}
