/*
 * GUIDs for the package and for the command set, which combines with each CmdIDs value to name a
 * menu command.
 */
using System;

namespace SyvoRix.VS10X.CodeMarker
{
    static class Guids
    {
      public static readonly Guid guidCodeMarkerPkg      = new Guid("{471B76E9-AD56-4284-90C5-A90DBEB7B0C4}");
      public static readonly Guid guidCodeMarkerPkgCmdSet= new Guid("{2E189B54-9595-48E3-8608-562BA64707F4}");
    }
}
