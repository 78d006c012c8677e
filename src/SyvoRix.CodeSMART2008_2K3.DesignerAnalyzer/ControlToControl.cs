/*
 * Holds an immutable pair of control names that the tab-order rule uses to link a control to the
 * row it joins, or to itself.
 */
namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer {
	internal class ControlToControl {
		private string controlName1;
		private string controlName2;

		public ControlToControl( string sControlName1, string sControlName2 ) {
			controlName1 = sControlName1;
			controlName2 = sControlName2;
		}

		public string Name1 {
			get {
				return controlName1;
			}
		}

		public string Name2 {
			get {
				return controlName2;
			}
		}
	}
}
