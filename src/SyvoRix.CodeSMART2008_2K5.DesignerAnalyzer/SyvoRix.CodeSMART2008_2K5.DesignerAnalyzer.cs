/*
 * Holds the analyzer's settings as mutable static fields that the rules read directly. RuleColor,
 * for instance, copies _OtherForeColor and _OtherBackColor in its constructor, so later changes do
 * not reach a rule that already exists. GetOptions reloads Scope and all nineteen on/off flags
 * through Globals.oAppHKCU under one key. SetOption sets the numeric and caption values one at a
 * time by field name. The initializers below apply until either method runs.
 */
using System;
using EnvDTE;
using EnvDTE80;
using System.ComponentModel.Design;
using System.Windows.Forms;
using CyvaTor;

namespace SyvoRix.CodeSMART2008_2K5.DesignerAnalyzer
{
	#region Class Options
	/// <summary>
	/// Options 
	/// </summary>
	internal static class Options
	{
        #region options
        public static EScope Scope = EScope.CurrentComponent;
		/// <summary>
		/// Passed as the section name to every GetSetting call in GetOptions.
		/// </summary>
		private const string s_REG_KEY="DesignerAnalyzer";
		/// <summary>
		/// Each flag is false until GetOptions runs, so a rule that reads it earlier treats its
		/// check as switched off.
		/// </summary>
		public static bool	_FormCaptionDefault=false;
		public static bool	_FormDefaultCancel=false;
		public static bool	_FormTabOrder=false;
		public static bool	_FormStartUpPosition=false;
		public static bool	_FormSizableFormsMinsize=false;
		public static bool	_CtlAllCaps=false;
		public static bool	_CtlDistanceMargins=false;
		public static bool	_CtlEmptyCaptions=false;
		public static bool	_CtlHotkey=false;
		public static bool	_CtlMisaligned=false;
		public static bool	_CtlMisalignedWarn=false;
		public static bool	_CtlSameSize=false;
		public static bool	_CtlSameSizeWarn=false;
		public static bool	_CtlOkCancel=false;
		public static bool	_CtlStandardHotkeys=false;
		public static bool	_OtherSystemColor=false;
		public static bool	_OtherForeColor=false;
		public static bool	_OtherBackColor=false;
		public static bool	_OtherFont=false;
        /// <summary>
        /// GetOptions never touches these values; only SetOption replaces them.
        /// </summary>
        public static string _DefaultFormCaption="Form";
        public static int _StdMarginDistance=12;
        public static int _StdDistanceToMargin=1;
        public static int _StdDistanceToStd=10;
        public static int _MisallignedDeviation=2;
        public static int _SizeDeviation = 2;
        public static string _OKCaption="OK";
        public static string _CancelCaption="Cancel";
        public static string _OKHotkey="&OK";
        public static string _CancelHotkey="&Cancel";
        public static string _ApplyHotkey="&Apply";
        public static string _HelpHotkey="&Help";
        public static string _FontName="Tahoma";
        public static int _FontSize = 825;
		#endregion

		#region Option Setter & Getter
		/// <summary>
		/// optionName must match a field name exactly, case included, and an unknown name is
		/// ignored. Convert.ToInt32 turns null into 0. It throws FormatException for non-numeric
		/// text and OverflowException outside the Int32 range, and in both cases the field is left
		/// unchanged.
		/// </summary>
		public static void SetOption(string optionName, string optionValue)
		{
            switch (optionName)
			{
				case "_DefaultFormCaption":
					_DefaultFormCaption= optionValue;
					return;
				case "_StdMarginDistance":
					_StdMarginDistance = Convert.ToInt32(optionValue);
					return;
				case "_StdDistanceToMargin":
					_StdDistanceToMargin = Convert.ToInt32(optionValue);
					return;
				case "_StdDistanceToStd":
					_StdDistanceToStd = Convert.ToInt32(optionValue);
					return;
				case "_MisallignedDeviation":
					_MisallignedDeviation=Convert.ToInt32(optionValue);
					return;
				case "_SizeDeviation":
					_SizeDeviation = Convert.ToInt32(optionValue);
					return;
				case "_OKCaption":
					_OKCaption = optionValue;
					return;
				case "_CancelCaption":
					_CancelCaption=optionValue;
					return;
				case "_OKHotkey":
					_OKHotkey = optionValue;
					return;
				case "_CancelHotkey":
					_CancelHotkey=optionValue;
					return;
				case "_ApplyHotkey":
					_ApplyHotkey=optionValue;
					return;
				case "_HelpHotkey":
					_HelpHotkey=optionValue;
					return;
				case "_FontName":
					_FontName=optionValue;
					return;
				case "_FontSize":
					_FontSize=Convert.ToInt32(optionValue);
					return;
				// Scope and the bool flags have no case here, so a name such as "_CtlAllCaps"
				// falls through and does nothing.
				default:
					return;
			}
		}

		/// <summary>
		/// GetOptions gets options from the system registry or it applies default values
		/// </summary>
		public static void GetOptions()
		{
			string rootName=s_REG_KEY;

			rootName=s_REG_KEY;
			string x;
			// The unboxing cast needs GetSetting to return a boxed value of EScope's underlying
			// type, or EScope itself. Any other type throws InvalidCastException.
			x="Scope";     Scope = (EScope)Globals.oAppHKCU.GetSetting(rootName, x, 1);
			// Convert.ToBoolean turns a nonzero number into true and also accepts "True" or
			// "False" text. Other text throws, which stops GetOptions partway: the flags above
			// keep their new values and those below keep their old ones.
			x="AnalyzeFormCaption";     _FormCaptionDefault = Convert.ToBoolean(Globals.oAppHKCU.GetSetting(rootName, x, 1));
			x="AnalyzeDCExistence";     _FormDefaultCancel = Convert.ToBoolean(Globals.oAppHKCU.GetSetting(rootName, x, 1));
			x="AnalyzeTabOrder";     _FormTabOrder = Convert.ToBoolean(Globals.oAppHKCU.GetSetting(rootName, x, 1));
			x="AnalyzeStartUpPosition";     _FormStartUpPosition = Convert.ToBoolean(Globals.oAppHKCU.GetSetting(rootName, x, 1));
			x="AnalyzeSizeableFormsMinSize";     _FormSizableFormsMinsize = Convert.ToBoolean(Globals.oAppHKCU.GetSetting(rootName, x, 1));
			x="AnalyzeAllCaps";     _CtlAllCaps = Convert.ToBoolean(Globals.oAppHKCU.GetSetting(rootName, x, 1));
			x="AnalyzeDesignerMargins";     _CtlDistanceMargins = Convert.ToBoolean(Globals.oAppHKCU.GetSetting(rootName, x, 1));
			x="AnalyzeEmptyCaption";     _CtlEmptyCaptions = Convert.ToBoolean(Globals.oAppHKCU.GetSetting(rootName, x, 1));
			x="AnalyzeHotkeys";     _CtlHotkey = Convert.ToBoolean(Globals.oAppHKCU.GetSetting(rootName, x, 1));
			x="AnalyzeNotAligned";     _CtlMisaligned = Convert.ToBoolean(Globals.oAppHKCU.GetSetting(rootName, x, 1));
			// Several stored names differ from their field names, such as "OnlyIdentical" for
			// _CtlMisalignedWarn, so renaming either side needs care.
			x="OnlyIdentical";     _CtlMisalignedWarn = Convert.ToBoolean(Globals.oAppHKCU.GetSetting(rootName, x, 1));
			x="AnalyzeSameSize";     _CtlSameSize = Convert.ToBoolean(Globals.oAppHKCU.GetSetting(rootName, x, 1));
			x="SizeOnlyIdentical";     _CtlSameSizeWarn = Convert.ToBoolean(Globals.oAppHKCU.GetSetting(rootName, x, 1));
			x="AnalyzeOkCancel";     _CtlOkCancel = Convert.ToBoolean(Globals.oAppHKCU.GetSetting(rootName, x, 1));
			x="AnalyzeStandardHotkeys";     _CtlStandardHotkeys = Convert.ToBoolean(Globals.oAppHKCU.GetSetting(rootName, x, 1));
			x="AnalyzeNonSystemColor";     _OtherSystemColor = Convert.ToBoolean(Globals.oAppHKCU.GetSetting(rootName, x, 1));
			// Call GetOptions before constructing RuleColor, because the rule reads these two
			// flags only once, in its constructor.
			x="AnalyzeForeColor";     _OtherForeColor = Convert.ToBoolean(Globals.oAppHKCU.GetSetting(rootName, x, 1));
			x="AnalyzeBackColor";     _OtherBackColor = Convert.ToBoolean(Globals.oAppHKCU.GetSetting(rootName, x, 1));
			x="AnalyzeFont";     _OtherFont = Convert.ToBoolean(Globals.oAppHKCU.GetSetting(rootName, x, 1));
		}
		#endregion
	}
	#endregion
}
