/*
 * Identifies the three per-language on/off settings that BasicOptionsManager reads and writes.
 */
namespace SyvoRix.VS10X.CodeMap
{
    internal enum BasicOptionKind
    {
        EnabledInCS = 0,
        EnabledInVB = 1,
        EnabledInCPP = 2,
    }
}
