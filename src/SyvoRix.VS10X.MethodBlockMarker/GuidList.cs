/*
 * Holds the package GUID, the command-set GUID and the five command IDs that the package pairs
 * into menu CommandIDs: four highlight colors plus one that removes the highlight.
 */
using System;
using System.Runtime.InteropServices;

namespace SyvoRix.VS10X.MethodBlockMarker
{
  static class Guids
  {
    /// <summary>
    /// Same value as the Guid attribute on the package class.
    /// </summary>
    public static readonly Guid guidMBHighlighterPkg = new Guid("{BF1CC65D-F38C-49F2-9E7A-57529D2B66BF}");
    public static readonly Guid guidMBHighlighterPkgCmdSet = new Guid("{CAB2A078-C37C-43AD-B7DC-9D0579329D4D}");
  };

  static class CmdIDs
  {
    /// <summary>
    /// IDs need only be unique within the command set they are paired with.
    /// </summary>
    public const int cmdidMBHighlighterYellow = 0x2001;
    public const int cmdidMBHighlighterGreen = 0x2002;
    public const int cmdidMBHighlighterCyan = 0x2003;
    public const int cmdidMBHighlighterMagenta = 0x2004;
    public const int cmdidMBHighlighterNone = 0x2005;
  };
}
