/*
 * Keeps the web-update and proxy options in static properties. GetOptions loads them, and
 * SetOption writes part of them back, through the settings objects in Globals. GetOptions reads
 * CurrentVersion from oAppHKLM and every other item from oAppHKCU, under two key names, passing a
 * default for each item. Both methods need those Globals objects assigned before they are called.
 * SetOption saves only Enable and FailureNo; the proxy values and CurrVer are only read here.
 */
namespace SyvoRix.CodeSMART10.WebUpdate
{
      using System;


      internal static class Options
      {
            public static bool Enable { get; set; }

            public static string CurrVer { get; set; }

            public static int FailureNo { get; set; }

            public static ConfigurationType ConfigType { get; set; }

            public static string Address { get; set; }

            public static string Port { get; set; }

            public static bool AuthenticationReq { get; set; }

            public static string UserName { get; set; }

            public static string Password { get; set; }

            /// <summary>
            /// The numeric values matter because the stored ConfigurationType item is cast straight
            /// to this enum, so 1 reads as Automatically and 0 as Manually.
            /// </summary>
            public enum ConfigurationType
            {
                  Automatically = 1,
                  Manually = 0
            }

            public static void GetOptions()
            {
                  string keyName1 = "WebUpdate";
                  string dataItem = "";
                  dataItem = "Enable";
                  // GetSetting takes every argument by ref, so the key, item name and default are
                  // held in locals that are reused for each read; the default of 1 converts to
                  // true for Enable.
                  Object defaultValue = 1;

                  Enable = Convert.ToBoolean(Globals.oAppHKCU.GetSetting(ref keyName1, ref dataItem, ref defaultValue));

                  dataItem = "CurrentVersion";
                  defaultValue = "10.1";
                  CurrVer = Convert.ToString(Globals.oAppHKLM.GetSetting(ref keyName1, ref dataItem, ref defaultValue));
                  // A stored value of 5.6 is replaced with 10.1, the same string used as the
                  // default.
                  if (CurrVer == "5.6")
                        CurrVer = "10.1";

                  dataItem = "FailureNo";
                  defaultValue = 0;
                  FailureNo = Convert.ToInt32(Globals.oAppHKCU.GetSetting(ref keyName1, ref dataItem, ref defaultValue));

                  string keyName2 = "VS2013\\Proxy";
                  string unicode = "<ENCRYPTION_KEY>";
                  string salt = "<ENCRYPTION_SALT>";

                  dataItem = "ConfigurationType";
                  defaultValue = ConfigurationType.Automatically;
                  ConfigType = (ConfigurationType)Globals.oAppHKCU.GetSetting(ref keyName2, ref dataItem, ref defaultValue);

                  dataItem = "Address";
                  defaultValue = "";
                  Address = Convert.ToString(Globals.oAppHKCU.GetSetting(ref keyName2, ref dataItem, ref defaultValue));

                  dataItem = "Port";
                  defaultValue = "";
                  Port = Convert.ToString(Globals.oAppHKCU.GetSetting(ref keyName2, ref dataItem, ref defaultValue));

                  dataItem = "Authentication";
                  defaultValue = 0;
                  AuthenticationReq = Convert.ToBoolean(Globals.oAppHKCU.GetSetting(ref keyName2, ref dataItem, ref defaultValue));

                  dataItem = "UserName";
                  defaultValue = "";
                  UserName = Convert.ToString(Globals.oAppHKCU.GetSetting(ref keyName2, ref dataItem, ref defaultValue));

                  dataItem = "Password";
                  defaultValue = "";
                  Password = Convert.ToString(Globals.oAppHKCU.GetSetting(ref keyName2, ref dataItem, ref defaultValue));
                  // Only a non-empty stored password is decrypted with the key and salt set above;
                  // an empty one stays empty.
                  if (Password.Length > 0)
                        Password = SyvoRix.CodeSMART10.Globals.Utils.DecryptData(Password, unicode, salt);

            }

            public static void SetOption()
            {
                  string keyName1 = "WebUpdate";
                  string dataItem = "";
                  dataItem = "Enable";
                  // Enable is saved as 1 or 0, matching the numeric default that GetOptions reads
                  // it with and converts back through Convert.ToBoolean.
                  object defaultValue = (Enable ? 1 : 0);

                  Globals.oAppHKCU.SaveSetting(ref keyName1, ref dataItem, ref defaultValue);

                  dataItem = "FailureNo";
                  defaultValue = FailureNo;
                  Globals.oAppHKCU.SaveSetting(ref keyName1, ref dataItem, ref defaultValue);
            }
      }
}
