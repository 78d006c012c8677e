/*
 * Command IDs that, together with the command-set GUID, identify the package's four color commands
 * and its unmark command.
 */
namespace SyvoRix.VS10X.CodeMarker
{
  static class CmdIDs
  {
    public const int cmdidCodeMarkerYellow = 0x2001;
    public const int cmdidCodeMarkerGreen = 0x2002;
    public const int cmdidCodeMarkerCyan = 0x2003;
    public const int cmdidCodeMarkerMagenta = 0x2004;
    public const int cmdidCodeMarkerNone = 0x2005;
  }
}
