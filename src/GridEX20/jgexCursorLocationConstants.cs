/*
 * Only the two values 2 and 3 are named; zero is not a member, so default(enum) has no name.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("EBB2F468-7F9C-48CA-A15F-256653BA9D69")]
    public enum jgexCursorLocationConstants
    {
        jgexUseServer = 2,
        jgexUseClient = 3,
    }
}
