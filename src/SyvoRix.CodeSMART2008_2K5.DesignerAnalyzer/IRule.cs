/*
 * Contract for an analyzer rule: a long progress estimate and an int-returning Process step.
 */
using System.Windows.Forms;
using System.ComponentModel.Design;
using EnvDTE;
using System.Diagnostics;
using DAOAlias = DAO;
using STD_OLE = stdole;

namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer
{
    internal interface IRule
    {
        long EstimateProgressTotalRequirement();
        int Process();
    }
}
