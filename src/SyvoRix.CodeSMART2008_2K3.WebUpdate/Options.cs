/*
 * Holds the update and proxy settings in static fields that the rest of the update code shares,
 * and Process reads them. GetOptions fills every field from the WebUpdate and proxy subkeys
 * through Globals.oWebReg, with a default for each missing value. SetOption writes back only the
 * four WebUpdate values, so proxy fields changed in memory are not saved here. GetOptions must run
 * before the fields are read; until then the strings are null and ConfigType is Manually (value
 * 0).
 */
using System;

namespace SyvoRix.CodeSMART2008_2K3.WebUpdate
{
	class Options
	{
		// ---------------------------------------------------------------------
		public static bool			Enable;
		public static string		CurrVer;
		public static string		LastUpdDate;
		public static int			FailureNo;

		public static ConfigurationType		ConfigType;
		public static string				Address;
		public static string				Port;
		public static bool					AuthenticationReq;
		public static string				UserName;
		public static string				Password;

		// ---------------------------------------------------------------------

		public static void GetOptions()
		{
			string		sSubKey;
			string		sValueName;
			object		defaultValue;

			// -----------------------------------------------------------------
			//	common section....
			sSubKey			=	@"WebUpdate";
			
			sValueName		=	"Enable";
			defaultValue	=	1;
			// Stored as an integer flag. When the value is missing it reads as 1, so updates are
			// enabled by default, and Convert.ToBoolean turns any nonzero number into true.
			Enable			=	Convert.ToBoolean(Globals.oWebReg.GetSetting(ref sSubKey, ref sValueName, ref defaultValue));

			sValueName		=	"CurrentVersion";
			defaultValue	=	"6.3";
			CurrVer			=	Convert.ToString(Globals.oWebReg.GetSetting(ref sSubKey, ref sValueName, ref defaultValue));

			// A stored version of 5.6 is read as 6.3, the same value used as the default when
			// nothing is stored.
			if (CurrVer == "5.6")
				CurrVer		=	"6.3";
			
			//	the date of the latest update....
			sValueName		=	"LastUpdateDate";
			defaultValue	=	"12/06/2006";
			LastUpdDate		=	Convert.ToString(Globals.oWebReg.GetSetting(ref sSubKey, ref sValueName, ref defaultValue));
			
			//	failures....
			sValueName		=	"FailureNo";
			defaultValue	=	0;
			FailureNo		=	Convert.ToInt32(Globals.oWebReg.GetSetting(ref sSubKey, ref sValueName, ref defaultValue));

			// -----------------------------------------------------------------
			//	specific proxy settings....	
			string			sPassKey, sPassName;

			sSubKey			=	@"VS2003\Proxy";
			sPassKey		=	"<pass-key>";
			sPassName		=	"<pass-name>";


			sValueName		=	"ConfigurationType";
			defaultValue	=	(int) ConfigurationType.Automatically;
			// The value is unboxed straight to the enum rather than converted, so GetSetting has
			// to return a boxed int. When nothing is stored, the default of 1 gives Automatically.
			ConfigType		=	(ConfigurationType) Globals.oWebReg.GetSetting(ref sSubKey, ref sValueName, ref defaultValue);

			sValueName		=	"Address";
			defaultValue	=	"";
			Address			=	Convert.ToString(Globals.oWebReg.GetSetting(ref sSubKey, ref sValueName, ref defaultValue));

			sValueName		=	"Port";
			defaultValue	=	"";
			Port			=	Convert.ToString(Globals.oWebReg.GetSetting(ref sSubKey, ref sValueName, ref defaultValue));

			sValueName		=	"Authentication";
			defaultValue	=	0;
			AuthenticationReq=	Convert.ToBoolean(Globals.oWebReg.GetSetting(ref sSubKey, ref sValueName, ref defaultValue));

			sValueName		=	"UserName";
			defaultValue	=	"";
			UserName		=	Convert.ToString(Globals.oWebReg.GetSetting(ref sSubKey, ref sValueName, ref defaultValue));

			sValueName		=	"Password";
			defaultValue	=	"";
			Password		=	(string) Convert.ToString(Globals.oWebReg.GetSetting(ref sSubKey, ref sValueName, ref defaultValue));

			// Only a non-empty stored password is decrypted, using the key and name set above; an
			// empty one stays empty.
			if (Password.Length > 0)
				Password	=	SyvoRix.CodeSMART2008_2K3.Globals.Utils.DecryptData(Password, sPassKey, sPassName);
 		}

		public enum ConfigurationType
		{
			Automatically = 1,
			Manually	  = 0
		}

		public static void SetOption()
		{
			string		sSubKey;
			string		sValueName;
			object		setValue;

			// -----------------------------------------------------------------
			//	common section....
			sSubKey			=	@"WebUpdate";
			
			sValueName		=	"Enable";
			// Enable is saved as 1 or 0, the same integer form that GetOptions reads back.
			setValue		=	Enable == true ? 1: 0;
			Globals.oWebReg.SaveSetting(ref sSubKey, ref sValueName, ref setValue);

			sValueName		=	"CurrentVersion";
			setValue		=	CurrVer;
			Globals.oWebReg.SaveSetting(ref sSubKey, ref sValueName, ref setValue);
			
			//	the date of the latest update....
			sValueName		=	"LastUpdateDate";
			setValue		=	LastUpdDate;
			Globals.oWebReg.SaveSetting(ref sSubKey, ref sValueName, ref setValue);

			//	failures....
			sValueName		=	"FailureNo";
			setValue		=	FailureNo;
			Globals.oWebReg.SaveSetting(ref sSubKey, ref sValueName, ref setValue);
 		}
	}
}
