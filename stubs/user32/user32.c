/*
 * Stands in for the Windows user32 calls that DungeonArt makes
 * (EvdaLia/MiscFunkies.vb: GetWindowLong and SetWindowLong, used by
 * ForceTextBoxNumeric), which do not exist outside Windows.
 *
 * Built as libuser32.so next to DungeonArt.exe, where Mono finds it for
 * `Lib "user32"`. Each window's values are kept per (hWnd, nIndex) in a small
 * table: GetWindowLong reads back what SetWindowLong wrote (0 if nothing was
 * written), and SetWindowLong returns the previous value. Nothing else is done.
 */
#include <stdlib.h>

struct entry {
    int hwnd;
    int index;
    int value;
};

static struct entry *table;
static size_t count, capacity;

static struct entry *find(int hwnd, int index)
{
    for (size_t i = 0; i < count; i++)
        if (table[i].hwnd == hwnd && table[i].index == index)
            return &table[i];
    return NULL;
}

int GetWindowLong(int hWnd, int nIndex)
{
    struct entry *e = find(hWnd, nIndex);
    return e ? e->value : 0;
}

int SetWindowLong(int hWnd, int nIndex, int dwNewLong)
{
    struct entry *e = find(hWnd, nIndex);
    int previous;

    if (e == NULL) {
        if (count == capacity) {
            size_t grown = capacity ? capacity * 2 : 16;
            struct entry *t = realloc(table, grown * sizeof *t);
            if (t == NULL)
                return 0;
            table = t;
            capacity = grown;
        }
        e = &table[count++];
        e->hwnd = hWnd;
        e->index = nIndex;
        e->value = 0;
    }
    previous = e->value;
    e->value = dwNewLong;
    return previous;
}
