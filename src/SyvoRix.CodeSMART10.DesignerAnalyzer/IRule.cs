/*
 * Rule contract: an estimate of the progress total, plus a Process step that returns an int.
 */
namespace SyvoRix.CodeSMART10.DesignerAnalyzer
{
    internal interface IRule
    {
        long EstimateProgressTotalRequirement();
        int Process();
    }
}
