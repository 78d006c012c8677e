/* Stand-in for Windows' user32: the window and keyboard functions that the parts call. There is no
   Windows desktop here: no window of another program (the IDE's completion pane, the focused editor)
   can be found, so the window calls answer "no window", and no key is down. The keyboard layout is
   US English (00000409), whose key for a character VkKeyScan gives. */
#include <ctype.h>
#include <string.h>

int FindWindowExA(int parent, int childAfter, const char *className, const char *windowName)
{
    (void)parent;
    (void)childAfter;
    (void)className;
    (void)windowName;
    return 0;
}

int IsWindowVisible(int window)
{
    (void)window;
    return 0;
}

int GetFocus(void)
{
    return 0;
}

int GetClassNameA(int window, char *className, int maxCount)
{
    (void)window;
    if (className && maxCount > 0)
        className[0] = 0;
    return 0;
}

int GetWindowLongA(int window, int index)
{
    (void)window;
    (void)index;
    return 0;
}

short GetAsyncKeyState(int virtualKey)
{
    (void)virtualKey;
    return 0;
}

int GetKeyboardLayoutNameA(char *layoutName)
{
    if (!layoutName)
        return 0;
    strcpy(layoutName, "00000409");
    return 1;
}

/* Low byte the virtual key, high byte the shift state (1 Shift), on the US layout; -1 for none. */
short VkKeyScanA(int character)
{
    static const char plain[] = "`-=[]\\;',./";
    static const char shifted[] = "~_+{}|:\"<>?";
    static const unsigned char keys[] = { 0xC0, 0xBD, 0xBB, 0xDB, 0xDD, 0xDC, 0xBA, 0xDE, 0xBC, 0xBE, 0xBF };
    static const char shiftedDigits[] = ")!@#$%^&*(";
    const char *found;
    unsigned char c = (unsigned char)character;
    if (isdigit(c))
        return c;
    if (islower(c))
        return (short)toupper(c);
    if (isupper(c))
        return (short)(0x100 | c);
    if (c == ' ' || c == '\r' || c == '\t' || c == '\b' || c == 27)
        return c;
    if (c == '\n')
        return 0x20D;
    if (c && (found = strchr(shiftedDigits, c)))
        return (short)(0x100 | ('0' + (found - shiftedDigits)));
    if (c && (found = strchr(plain, c)))
        return keys[found - plain];
    if (c && (found = strchr(shifted, c)))
        return (short)(0x100 | keys[found - shifted]);
    return -1;
}
