/*
 * Lock types run from 1 to 4, so 0, the enum default, has no named member.
 */
using System;
using System.Runtime.InteropServices;

namespace GridEX20
{
    [Guid("BEED925F-1B3C-4086-BE69-33B9B7C1F6CE")]
    public enum jgexLockTypeConstants
    {
        jgexLockReadOnly = 1,
        jgexLockPessimistic = 2,
        jgexLockOptimistic = 3,
        jgexLockBatchOptimistic = 4,
    }
}
