/*
 * Keeps the analyzer's settings in static fields read by the rest of the add-in: boolean switches
 * that turn each check on or off, the analysis scope, and the thresholds, captions and hotkeys the
 * checks compare against. GetOptions refreshes the scope and switches from the current-user
 * settings store. SetOption updates the string and numeric values by field name. Until either
 * runs, the initializers below apply.
 */
using System;

namespace SyvoRix.CodeSMART2008_2K3.DesignerAnalyzer
{
	class Options
	{
		/// <summary>
		/// Registry subkey under which GetOptions looks up its values.
		/// </summary>
		const string s_REG_KEY = "DesignerAnalyzer";

		/// <summary>
		/// Holds CurrentComponent until GetOptions replaces it with the stored value.
		/// </summary>
		public static EScope Scope = EScope.CurrentComponent;
		public static bool _FormCaptionDefault = false;
		public static bool _FormDefaultCancel = false;
		public static bool _FormTabOrder = false;
		public static bool _FormStartUpPosition = false;
        public static bool _FormSizableFormsMinsize = false;
		public static bool _CtlAllCaps = false;
		public static bool _CtlDistanceMargins = false;
		public static bool _CtlEmptyCaptions = false;
		public static bool _CtlHotkey = false;
		public static bool _CtlMisaligned = false;
		public static bool _CtlMisalignedWarn = false;
		public static bool _CtlSameSize  = false;
		public static bool _CtlSameSizeWarn  = false;
		public static bool _CtlOkCancel = false;
		public static bool _CtlStandardHotkeys = false;
		public static bool _OtherSystemColor = false;
		public static bool _OtherForeColor = false;
		public static bool _OtherBackColor = false;
		public static bool _OtherFont = false;

		/// <summary>
		/// GetOptions reads none of these values; they change only through SetOption.
		/// </summary>
		public static string _DefaultFormCaption = "Form";
		public static Int32 _StdMarginDistance = 12;
		public static Int32 _StdDistanceToMargin = 1;
		public static Int32 _StdDistanceToStd = 10;
		/// <summary>
		/// The field name is spelled exactly as SetOption's case label, which must match it
		/// character for character.
		/// </summary>
		public static Int32 _MisallignedDeviation  = 2;
		public static Int32 _SizeDeviation  = 2;
		public static string _OKCaption = "OK";
		public static string _CancelCaption = "Cancel";
		public static string _OKHotkey = "&OK";
		public static string _CancelHotkey = "&Cancel";
		public static string _ApplyHotkey = "&Apply";
		public static string _HelpHotkey = "&Help";
		public static string _FontName = "Tahoma";
		public static Int32 _FontSize = 825;

		/// <summary>
		/// Matches optionName case-sensitively against the field names below; an unknown name is
		/// ignored without error. Integer options go through Convert.ToInt32: a value like 12
		/// parses, a non-numeric string throws FormatException, and a null string gives 0.
		/// </summary>
		public static void SetOption(string optionName, string optionValue)
		{
				switch (optionName)
				{
					case "_DefaultFormCaption":
						Options._DefaultFormCaption =   optionValue;
						break;
					case "_StdMarginDistance":
						Options._StdMarginDistance =   System.Convert.ToInt32(optionValue);
						break;
					case "_StdDistanceToMargin":
						Options._StdDistanceToMargin =   System.Convert.ToInt32(optionValue);
						break;					
					case "_StdDistanceToStd":
						Options._StdDistanceToStd =   System.Convert.ToInt32(optionValue) ;
						break;
					case "_MisallignedDeviation":
						Options._MisallignedDeviation =   System.Convert.ToInt32(optionValue);
						break;
					case "_SizeDeviation":
						Options._SizeDeviation =   System.Convert.ToInt32(optionValue);
						break;
					case "_OKCaption":
						Options._OKCaption =   optionValue ;
						break;
					case "_CancelCaption":
						Options._CancelCaption =   optionValue;
						break;
					case "_OKHotkey":
						Options._OKHotkey =   optionValue;
						break;
					case "_CancelHotkey":
						Options._CancelHotkey =   optionValue;
						break;
					case "_ApplyHotkey":
						Options._ApplyHotkey =   optionValue;
						break;
					case "_HelpHotkey":
						Options._HelpHotkey =   optionValue;
						break;				
					case "_FontName":
						Options._FontName =   optionValue;
						break;				
					case "_FontSize":
						Options._FontSize =   System.Convert.ToInt32(optionValue);
						break;				

				}
		}


		/// <summary>
		/// Loads the saved options from the registry
		/// </summary>
		public static void GetOptions()
		{
			
			// Copied to a local because GetSetting takes the key by ref, and a const cannot be
			// passed by ref.
			string sRegKeyName = s_REG_KEY;

            // Globals.oAppHKCU must be assigned before this runs, or this first lookup throws
            // NullReferenceException.
            Scope = (EScope)Globals.oAppHKCU.GetSetting(ref sRegKeyName, "Scope", 1);

            // The registry value names differ from the field names. For example, OnlyIdentical
            // feeds _CtlMisalignedWarn and SizeOnlyIdentical feeds _CtlSameSizeWarn, so a new
            // switch needs its own lookup line here.
            _FormCaptionDefault = Convert.ToBoolean( Globals.oAppHKCU.GetSetting(ref sRegKeyName, "AnalyzeFormCaption", 1));
            _FormDefaultCancel  = Convert.ToBoolean(  Globals.oAppHKCU.GetSetting(ref sRegKeyName, "AnalyzeDCExistence", 1));
            _FormTabOrder = Convert.ToBoolean(Globals.oAppHKCU.GetSetting(ref sRegKeyName, "AnalyzeTabOrder", 1));
            _FormStartUpPosition = Convert.ToBoolean(Globals.oAppHKCU.GetSetting(ref sRegKeyName, "AnalyzeStartUpPosition", 1)); 
            _FormSizableFormsMinsize = Convert.ToBoolean( Globals.oAppHKCU.GetSetting(ref sRegKeyName, "AnalyzeSizeableFormsMinSize", 1)); 
            _CtlAllCaps = Convert.ToBoolean( Globals.oAppHKCU.GetSetting(ref sRegKeyName, "AnalyzeAllCaps", 1)); 
            _CtlDistanceMargins = Convert.ToBoolean( Globals.oAppHKCU.GetSetting(ref sRegKeyName, "AnalyzeDesignerMargins", 1)); 
            _CtlEmptyCaptions = Convert.ToBoolean( Globals.oAppHKCU.GetSetting(ref sRegKeyName, "AnalyzeEmptyCaption", 1)); 
            _CtlHotkey = Convert.ToBoolean( Globals.oAppHKCU.GetSetting(ref sRegKeyName, "AnalyzeHotkeys", 1)); 
            _CtlMisaligned = Convert.ToBoolean( Globals.oAppHKCU.GetSetting(ref sRegKeyName, "AnalyzeNotAligned", 1));            
            _CtlMisalignedWarn = Convert.ToBoolean( Globals.oAppHKCU.GetSetting(ref sRegKeyName, "OnlyIdentical", 1)); 
            _CtlSameSize = Convert.ToBoolean( Globals.oAppHKCU.GetSetting(ref sRegKeyName, "AnalyzeSameSize", 1)); 
            _CtlSameSizeWarn = Convert.ToBoolean( Globals.oAppHKCU.GetSetting(ref sRegKeyName, "SizeOnlyIdentical", 1)); 
            _CtlOkCancel = Convert.ToBoolean( Globals.oAppHKCU.GetSetting(ref sRegKeyName, "AnalyzeOkCancel", 1)); 
            _CtlStandardHotkeys = Convert.ToBoolean( Globals.oAppHKCU.GetSetting(ref sRegKeyName, "AnalyzeStandardHotkeys", 1)); 
            _OtherSystemColor = Convert.ToBoolean( Globals.oAppHKCU.GetSetting(ref sRegKeyName, "AnalyzeNonSystemColor", 1)); 
            _OtherForeColor = Convert.ToBoolean( Globals.oAppHKCU.GetSetting(ref sRegKeyName, "AnalyzeForeColor", 1));  
            _OtherBackColor  = Convert.ToBoolean( Globals.oAppHKCU.GetSetting(ref sRegKeyName, "AnalyzeBackColor", 1));  
            _OtherFont = Convert.ToBoolean( Globals.oAppHKCU.GetSetting(ref sRegKeyName, "AnalyzeFont", 1));  

		}

        
	}
}
