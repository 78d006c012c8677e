/*
 * Handler type matching __CSpChecker.SpellAction; its ref parameters return a changed word and
 * flags to the raising object.
 */
namespace ZalviTra
{
    using System;
    using System.Runtime.InteropServices;
    using System.Runtime.CompilerServices;

    [ComVisible(false)]
    public delegate void __CSpChecker_SpellActionEventHandler([In, Out] ref short Action, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string ChangedWord, [In, Out] ref bool MoveNext, [In, Out] ref bool SkipIgnored);
}
