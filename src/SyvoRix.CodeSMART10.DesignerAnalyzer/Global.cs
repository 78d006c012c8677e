/*
 * Enumerations for designer analysis: the scope an operation covers, a severity scale from Ignore
 * to Critical, and the four sides of a rectangle, each starting at 1.
 */
namespace SyvoRix.CodeSMART10.DesignerAnalyzer
{
    internal enum EScope
    {
        CurrentComponent = 1,
        AllOpenDesigners = 2,
        CurrentProject = 3,
        EntireSolution = 4,
        SolutionFolder = 6
    }

    internal enum ESeverity
    {
        Ignore = 1,
        Low = 2,
        Moderate = 3,
        High = 4,
        Critical = 5
    }

    internal enum EDirection
    {
        eLeft = 1,
        eTop,
        eRight,
        eBottom
    }
}
