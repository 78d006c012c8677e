/*
 * Holds the analyzer settings as public static fields that the rules read directly. GetOptions
 * fills Scope and the boolean rule switches from the DesignerAnalyzer registry section. SetOption
 * assigns only the string and integer values, matched by the exact field name. Neither method
 * touches the other's fields, so the captions, spacings and font stay at their defaults until
 * SetOption is called. RuleColor copies _OtherForeColor and _OtherBackColor in its constructor, so
 * GetOptions must run before a RuleColor is built for registry values to reach it.
 */
using Microsoft.Win32;

namespace SyvoRix.CodeSMART10.DesignerAnalyzer {
	/// <summary>
	/// This class represents all user-modifiable settings.
	/// </summary>

	internal static class Options	{

		//{{ Specifies a registry section where all Designer Analyzer registry entries will be stored
		private const string	s_REG_KEY = @"DesignerAnalyzer";
		//}}

		//{{ Rule1 options
		public static bool		_FormCaptionDefault;
		public static bool		_FormDefaultCancel;
		public static bool		_FormTabOrder;
		public static bool		_FormStartUpPosition;
		public static bool		_FormSizableFormsMinsize;
		/// <summary>
		/// Not read from the registry; only SetOption with the key "_DefaultFormCaption" changes
		/// it.
		/// </summary>
		public static string	_DefaultFormCaption = "Form";
		//}}		
		
		//{{ Rule2 options
		public static int		_StdMarginDistance = 12;
		/// <summary>
		/// These spacing and deviation integers keep their defaults unless SetOption assigns parsed
		/// values.
		/// </summary>
		public static int		_StdDistanceToMargin = 1;
		public static int		_StdDistanceToStd = 10;
		/// <summary>
		/// The SetOption case label is this field name as spelled, so renaming the field also means
		/// changing that string.
		/// </summary>
		public static int		_MisallignedDeviation = 2;
		public static int		_SizeDeviation = 2;

		/// <summary>
		/// The flags in this group start as false, the default for a static bool, and get their
		/// values only from GetOptions.
		/// </summary>
		public static bool		_CtlAllCaps;
		public static bool		_CtlDistanceMargins;
		public static bool		_CtlEmptyCaptions;
		public static bool		_CtlHotkey;
		public static bool		_CtlMisaligned;
		/// <summary>
		/// Filled from the registry value named OnlyIdentical, not from a name matching the field.
		/// </summary>
		public static bool		_CtlMisalignedWarn;		
		public static bool		_CtlSameSize;
		/// <summary>
		/// Filled from the registry value named SizeOnlyIdentical.
		/// </summary>
		public static bool		_CtlSameSizeWarn;
		//}}

		//{{ Rule3 options
		public static bool		_CtlOkCancel;
		public static string	_OKCaption = "OK";
		public static string	_CancelCaption = "Cancel";
		/// <summary>
		/// The hotkey strings put an ampersand before the mnemonic letter, the Windows Forms
		/// caption convention.
		/// </summary>
		public static string	_OKHotkey = "&OK";
		public static string	_CancelHotkey = "&Cancel";
		public static string	_ApplyHotkey = "&Apply";
		public static string	_HelpHotkey = "&Help";
		
		public static bool		_CtlStandardHotkeys;
		//}}
		
		//{{ Rule4 options
		public static bool		_OtherSystemColor;
		/// <summary>
		/// RuleColor reads these two flags once, when it is constructed.
		/// </summary>
		public static bool		_OtherForeColor;
		public static bool		_OtherBackColor;
		//}}
		
		//{{ Rule5 options
		public static bool		_OtherFont;
		public static string	_FontName = "Tahoma";
		/// <summary>
		/// Stored as a plain integer and replaced through SetOption as a parsed integer.
		/// </summary>
		public static int		_FontSize = 825;
		//}}

		/// <summary>
		/// If CurrentComponent, analyzer should only check the currently-selected component.  Otherwise analyzer checks entire designer.
		/// </summary>
		public static EScope Scope = EScope.CurrentComponent;

		//{{ Needed functions

		/// <summary>
		/// Sets the named option from its string value.
		/// </summary>
		/// <param name="optionName">Name of the option field.</param>
		/// <param name="optionValue">New value of the option.</param>
		public static void SetOption(string optionName, string optionValue)	{
			// The match is exact and case-sensitive. An unknown name falls through with no default
			// branch and changes nothing. Boolean flags and Scope have no case here.
			switch(optionName)	{
				case "_DefaultFormCaption":
					_DefaultFormCaption = optionValue;
					break;
					
				case "_StdMarginDistance":
					// Convert.ToInt32 throws FormatException on non-numeric text and
					// OverflowException beyond Int32, leaving the field unchanged. It returns 0
					// for a null string.
					_StdMarginDistance = System.Convert.ToInt32(optionValue);
					break;
						
				case "_StdDistanceToMargin":
					_StdDistanceToMargin = System.Convert.ToInt32(optionValue);
					break;
						
				case "_StdDistanceToStd":
					_StdDistanceToStd = System.Convert.ToInt32(optionValue);
					break;

				case "_MisallignedDeviation":
					_MisallignedDeviation = System.Convert.ToInt32(optionValue);
					break;

				case "_SizeDeviation":
					_SizeDeviation = System.Convert.ToInt32(optionValue);
					break;

				case "_OKCaption":
					_OKCaption = optionValue;
					break;

				case "_CancelCaption":
					_CancelCaption = optionValue;
					break;

				case "_OKHotkey":
					_OKHotkey = optionValue;
					break;

				case "_CancelHotkey":
					_CancelHotkey = optionValue;
					break;
	
				case "_ApplyHotkey":
					_ApplyHotkey = optionValue;
					break;
	
				case "_HelpHotkey":
					_HelpHotkey = optionValue;
					break;
	
				case "_FontName":
					_FontName = optionValue;
					break;
	
				case "_FontSize":
					_FontSize = System.Convert.ToInt32(optionValue);
					break;
			}
		}//SetOption

		/// <summary>
		/// Reads all options from the registry.
		/// </summary>
		public static void GetOptions()		{
			// All keys below are read from this one section.
			string sSection = s_REG_KEY;
			
			string sKey = "Scope";
			// Reset to 1 before every read because it is passed by ref, so a previous call could
			// have replaced it.
			object regValue = 1;
			// The direct cast needs GetSetting to return a boxed value of EScope's underlying
			// type. It does not convert strings as Convert.ToBoolean does below.
			Scope = (EScope) Globals.oAppHKCU.GetSetting(ref sSection, ref sKey, ref regValue);
			
			sKey = "AnalyzeFormCaption";
			regValue = 1;
			// Convert.ToBoolean maps a numeric 0 to false and any other number to true. Strings
			// must read True or False.
			_FormCaptionDefault = System.Convert.ToBoolean(Globals.oAppHKCU.GetSetting(ref sSection, ref sKey, ref regValue));
			sKey = "AnalyzeDCExistence";
			regValue = 1;
			// The registry name AnalyzeDCExistence feeds _FormDefaultCancel.
			_FormDefaultCancel = System.Convert.ToBoolean(Globals.oAppHKCU.GetSetting(ref sSection, ref sKey, ref regValue));
			sKey = "AnalyzeTabOrder";
			regValue = 1;
			_FormTabOrder = System.Convert.ToBoolean(Globals.oAppHKCU.GetSetting(ref sSection, ref sKey, ref regValue));
			sKey = "AnalyzeStartUpPosition";
			regValue = 1;
			_FormStartUpPosition = System.Convert.ToBoolean(Globals.oAppHKCU.GetSetting(ref sSection, ref sKey, ref regValue));
			sKey = "AnalyzeSizeableFormsMinSize";
			regValue = 1;
			_FormSizableFormsMinsize = System.Convert.ToBoolean(Globals.oAppHKCU.GetSetting(ref sSection, ref sKey, ref regValue));

			sKey = "AnalyzeAllCaps";
			regValue = 1;
			_CtlAllCaps = System.Convert.ToBoolean(Globals.oAppHKCU.GetSetting(ref sSection, ref sKey, ref regValue));
			sKey = "AnalyzeDesignerMargins";
			regValue = 1;
			_CtlDistanceMargins = System.Convert.ToBoolean(Globals.oAppHKCU.GetSetting(ref sSection, ref sKey, ref regValue));
			sKey = "AnalyzeEmptyCaption";
			regValue = 1;
			_CtlEmptyCaptions = System.Convert.ToBoolean(Globals.oAppHKCU.GetSetting(ref sSection, ref sKey, ref regValue));
			sKey = "AnalyzeHotkeys";
			regValue = 1;
			_CtlHotkey = System.Convert.ToBoolean(Globals.oAppHKCU.GetSetting(ref sSection, ref sKey, ref regValue));
			sKey = "AnalyzeNotAligned";
			regValue = 1;
			_CtlMisaligned = System.Convert.ToBoolean(Globals.oAppHKCU.GetSetting(ref sSection, ref sKey, ref regValue));
			sKey = "OnlyIdentical";
			regValue = 1;
			_CtlMisalignedWarn = System.Convert.ToBoolean(Globals.oAppHKCU.GetSetting(ref sSection, ref sKey, ref regValue));
			sKey = "AnalyzeSameSize";
			regValue = 1;
			_CtlSameSize = System.Convert.ToBoolean(Globals.oAppHKCU.GetSetting(ref sSection, ref sKey, ref regValue));
			sKey = "SizeOnlyIdentical";
			regValue = 1;
			_CtlSameSizeWarn = System.Convert.ToBoolean(Globals.oAppHKCU.GetSetting(ref sSection, ref sKey, ref regValue));

			sKey = "AnalyzeOkCancel";
			regValue = 1;
			_CtlOkCancel = System.Convert.ToBoolean(Globals.oAppHKCU.GetSetting(ref sSection, ref sKey, ref regValue));
			sKey = "AnalyzeStandardHotkeys";
			regValue = 1;
			_CtlStandardHotkeys = System.Convert.ToBoolean(Globals.oAppHKCU.GetSetting(ref sSection, ref sKey, ref regValue));
			
			sKey = "AnalyzeNonSystemColor";
			regValue = 1;
			// The registry name AnalyzeNonSystemColor feeds _OtherSystemColor.
			_OtherSystemColor = System.Convert.ToBoolean(Globals.oAppHKCU.GetSetting(ref sSection, ref sKey, ref regValue));
			sKey = "AnalyzeForeColor";
			regValue = 1;
			_OtherForeColor = System.Convert.ToBoolean(Globals.oAppHKCU.GetSetting(ref sSection, ref sKey, ref regValue));
			sKey = "AnalyzeBackColor";
			regValue = 1;
			_OtherBackColor = System.Convert.ToBoolean(Globals.oAppHKCU.GetSetting(ref sSection, ref sKey, ref regValue));

			sKey = "AnalyzeFont";
			regValue = 1;
			_OtherFont = System.Convert.ToBoolean(Globals.oAppHKCU.GetSetting(ref sSection, ref sKey, ref regValue));
		}//GetOptions
	}//Options
}//SyvoRix.CodeSMART10.DesignerAnalyzer
