/*
 * Holds the WebUpdate and proxy settings in static fields that the whole module shares. GetOptions
 * fills every field from Globals.oWebReg, falling back to a default when a value is missing, so
 * that store must be set first, as ConnectToServer's constructor does. SetOption writes back only
 * Enable and FailureNo, the two values a check changes, and leaves the other stored values as they
 * are.
 */
using System;

namespace SyvoRix.CodeSMART2008_2K5.WebUpdate
{
	// The WebUpdate settings of the current user (the "WebUpdate" section of the branch that the Options
	// dialog's Web Update pane writes) and the proxy that the check goes through ("VS2005\Proxy").
	class Options
	{
		public static bool Enable;
		public static string CurrVer;
		public static string LastUpdDate;
		/// <summary>
		/// ConnectToServer raises this after a failed check and resets it after a success;
		/// TreatException acts once it passes 2.
		/// </summary>
		public static int FailureNo;

		public static ConfigurationType ConfigType;
		public static string Address;
		public static string Port;
		public static bool AuthenticationReq;
		public static string UserName;
		public static string Password;

		/// <summary>
		/// The numbers are the ones stored under ConfigurationType: only 0 (Manually) makes
		/// GetInformation set a proxy.
		/// </summary>
		public enum ConfigurationType
		{
			Automatically = 1,
			Manually = 0
		}

		public static void GetOptions()
		{
			string sSubKey = "WebUpdate";
			string sValueName = "Enable";
			object defaultValue = 1;
			// The default of 1 converts to true, so checks are on until someone turns them off.
			Enable = Convert.ToBoolean(Globals.oWebReg.GetSetting(ref sSubKey, ref sValueName, ref defaultValue));

			sValueName = "CurrentVersion";
			defaultValue = "6.3";
			CurrVer = Convert.ToString(Globals.oWebReg.GetSetting(ref sSubKey, ref sValueName, ref defaultValue));
			// A stored "5.6" is read as "6.3", the same value as the default.
			if (CurrVer == "5.6")
				CurrVer = "6.3";

			sValueName = "LastUpdateDate";
			defaultValue = "12/06/2006";
			LastUpdDate = Convert.ToString(Globals.oWebReg.GetSetting(ref sSubKey, ref sValueName, ref defaultValue));

			sValueName = "FailureNo";
			defaultValue = 0;
			FailureNo = Convert.ToInt32(Globals.oWebReg.GetSetting(ref sSubKey, ref sValueName, ref defaultValue));

			// The password is kept encrypted with the Web Update pane's key.
			sSubKey = @"VS2005\Proxy";
			string sPassKey = "SD90snwq";
			string sPassIV = "odeSMART";

			sValueName = "ConfigurationType";
			defaultValue = (int)ConfigurationType.Automatically;
			// Any stored number is cast without a range check; every value other than 0 leaves the
			// default proxy in place.
			ConfigType = (ConfigurationType)Convert.ToInt32(Globals.oWebReg.GetSetting(ref sSubKey, ref sValueName, ref defaultValue));

			sValueName = "Address";
			defaultValue = "";
			Address = Convert.ToString(Globals.oWebReg.GetSetting(ref sSubKey, ref sValueName, ref defaultValue));

			sValueName = "Port";
			defaultValue = "";
			Port = Convert.ToString(Globals.oWebReg.GetSetting(ref sSubKey, ref sValueName, ref defaultValue));

			sValueName = "Authentication";
			defaultValue = 0;
			AuthenticationReq = Convert.ToBoolean(Globals.oWebReg.GetSetting(ref sSubKey, ref sValueName, ref defaultValue));

			sValueName = "UserName";
			defaultValue = "";
			UserName = Convert.ToString(Globals.oWebReg.GetSetting(ref sSubKey, ref sValueName, ref defaultValue));

			sValueName = "Password";
			defaultValue = "";
			Password = Convert.ToString(Globals.oWebReg.GetSetting(ref sSubKey, ref sValueName, ref defaultValue));
			// Only a non-empty value is decrypted; an empty password stays empty.
			if (Password.Length > 0)
				Password = SyvoRix.CodeSMART2008_2K5.Globals.Utils.DecryptData(Password, sPassKey, sPassIV);
		}

		// Saves what a check changes: whether checks stay enabled and the count of failed ones.
		public static void SetOption()
		{
			string sSubKey = "WebUpdate";
			string sValueName = "Enable";
			// Enable is stored as 1 or 0, the same form that GetOptions reads back.
			object setValue = Enable ? 1 : 0;
			Globals.oWebReg.SaveSetting(ref sSubKey, ref sValueName, ref setValue);

			sValueName = "FailureNo";
			setValue = FailureNo;
			Globals.oWebReg.SaveSetting(ref sSubKey, ref sValueName, ref setValue);
		}
	}
}
