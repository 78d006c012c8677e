/*
 * Holds the package GUID string used for registration and the command-set GUID that, together with
 * CmdIDs, identifies the menu commands.
 */
using System;
namespace SyvoRix.VS10X.CodeMap
{
    static class Guids
    {
        public const string guidCodeMapPkgString = "A8A29A00-99E4-4756-9A43-D7DD8CDD53C6";
        public const string guidVS10xCmdSetString = "70052096-E95E-4FAA-8BA8-DE1B0EB21B62";

        public static readonly Guid guidVS10xCmdSet = new Guid(guidVS10xCmdSetString);

    };
}
