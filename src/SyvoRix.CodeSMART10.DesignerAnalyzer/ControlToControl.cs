/*
 * Immutable pair of control names: RuleTabOrder pairs a control with the one just before it in Top
 * order when both share a row, or with itself when it starts a row.
 */
using System;

namespace SyvoRix.CodeSMART10.DesignerAnalyzer
{
    class ControlToControl
    {
        private String controlName1;
        private String controlName2;

        public ControlToControl(String sControlName1,String sControlName2)
        {
            controlName1 = sControlName1;
            controlName2 = sControlName2;
        }

        public String Name1
        {
            get { return controlName1; }
        }

        public String Name2
        {
            get { return controlName2; }
        }
    }
}
