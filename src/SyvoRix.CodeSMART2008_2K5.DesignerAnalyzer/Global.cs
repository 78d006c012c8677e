/*
 * Shared enums for the analyzer: rule scope, property kinds, control kinds, severity levels and
 * directions.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using Size = System.Drawing.Size;
using System.ComponentModel.Design;
using Microsoft.Win32;
using System.Resources;
using System.Runtime.CompilerServices;
using STD_OLE = stdole;
using Type = System.Type;

using SyvoRix.CodeSMART2008_2K5.Globals;


namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer
{
    internal enum EScope
    {
        CurrentComponent = 1,
        AllOpenDesigners = 2,
        CurrentProject = 3,
        EntireSolution = 4,
        SolutionFolder = 6
    }

    internal enum EPropertyKind
    {
        pkNumeric,
        pkEnum,
        pkBool,
        pkString,
        pkFont,
        pkImage
    }

    internal enum EControlKind
    {
        ckDesigner,
        ckControl,
        ckInvisibleControl
    }

    /// <summary>
    /// Values rise from Ignore at 1 to Critical at 5, so numeric comparison ranks severity.
    /// </summary>
    internal enum ESeverity
    {
        Ignore = 1,
        Low = 2,
        Moderate = 3,
        High = 4,
        Critical = 5
    }

    /// <summary>
    /// Only eLeft is set explicitly; eTop, eRight and eBottom follow as 2, 3 and 4.
    /// </summary>
    internal enum EDirection
    {
        eLeft = 1,
        eTop,
        eRight,
        eBottom
    }
}
