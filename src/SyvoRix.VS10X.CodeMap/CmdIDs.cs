/*
 * Command identifiers that, paired with the command-set GUID, select the Show and Customize menu
 * commands.
 */
namespace SyvoRix.VS10X.CodeMap
{
    static class CmdIDs
    {
        public const int cmdidShowCodeMap = 0x0100;
        public const int cmdidCustomizeCodeMap = 0x0110;
    };
}
