/*
 * Stores three per-language enable flags as DWORD values under a current-user registry key whose
 * path comes from Resources.regkey. The constructor makes sure the key exists. LoadOption and
 * SaveOption each reopen the key writable, map the BasicOptionKind to a value name, and close the
 * key in a finally block, so no handle stays open between calls. A read returns a boxed bool, and
 * a missing or unreadable value counts as enabled. Failures are logged through Xout rather than
 * thrown.
 */
using Microsoft.Win32;
using SyvoRix.VS10X.Common;
using SyvoRix.VS10X.CodeMap.Properties;
using System;
namespace SyvoRix.VS10X.CodeMap
{
    internal class BasicOptionsManager
    {
        /// <summary>
        /// Reassigned by the constructor and by every load or save call, and closed before each of
        /// them returns.
        /// </summary>
        private RegistryKey _regKeyOptions;
        /// <summary>
        /// A default of 1 means a flag with no stored value reads as enabled; the C# and C++
        /// defaults below work the same way.
        /// </summary>
        private const int _enabledInVBDefault = 1;
        private const string _enabledInVBValueName = "EnabledInVB";
        private const int _enabledInCSDefault = 1;
        private const string _enabledInCSValueName = "EnabledInCS";
        private const int _enabledInCPPDefault = 1;
        private const string _enabledInCPPValueName = "EnabledInCPP";

        public BasicOptionsManager()
        {
            // The key is opened writable first and created only when that returns null, so the key
            // exists for the OpenSubKey calls in LoadOption and SaveOption.
            _regKeyOptions = Registry.CurrentUser.OpenSubKey(Resources.regkey, true) ??
                Registry.CurrentUser.CreateSubKey(Resources.regkey);
            if (_regKeyOptions != null)
            {
                _regKeyOptions.Close();
            }
        }
        internal object LoadOption(BasicOptionKind option)
        {
            try
            {
                _regKeyOptions = Registry.CurrentUser.OpenSubKey(Resources.regkey, true);
                if (_regKeyOptions == null)
                {
                    Xout.LogInf("Null _regKeyOptions, cannot LoadOption");
                    return null;
                }

                switch (option)
                {
                    case BasicOptionKind.EnabledInVB:
                        try
                        {
                            // GetValue returns the default 1 when the name is absent, which gives
                            // true. A stored 0 gives false. A value that is not a boxed int makes
                            // the cast throw, and the catch turns that into true.
                            return (int)_regKeyOptions.GetValue(_enabledInVBValueName, _enabledInVBDefault) != 0;
                        }
                        catch
                        {
                            return true;
                        }
                    case BasicOptionKind.EnabledInCS:
                        try
                        {
                            return (int)_regKeyOptions.GetValue(_enabledInCSValueName, _enabledInCSDefault) != 0;
                        }
                        catch
                        {
                            return true;
                        }
                    case BasicOptionKind.EnabledInCPP:
                        try
                        {
                            return (int)_regKeyOptions.GetValue(_enabledInCPPValueName, _enabledInCPPDefault) != 0;
                        }
                        catch
                        {
                            return true;
                        }
                    // An undefined kind throws here; the outer handler logs it and returns null.
                    default:
                        throw new Exception("An invalid option was specified, in CodeMapOptions.LoadOption");
                }
            }
            catch (Exception e)
            {
                Xout.LogExc(e);
                return null;
            }
            finally
            {
                if (_regKeyOptions != null)
                {
                    _regKeyOptions.Close();
                }
            }
        }
        internal void SaveOption(BasicOptionKind option, object value)
        {
            try
            {
                _regKeyOptions = Registry.CurrentUser.OpenSubKey(Resources.regkey, true);
                if (_regKeyOptions == null)
                {
                    Xout.LogInf("Null _regKeyOptions, cannot SaveOption");
                    return;
                }

                switch (option)
                {
                    case BasicOptionKind.EnabledInVB:
                        // With RegistryValueKind.DWord, SetValue converts the value to a 32-bit
                        // integer. A value that cannot be converted throws, and the exception is
                        // only logged.
                        _regKeyOptions.SetValue(_enabledInVBValueName, value, RegistryValueKind.DWord);
                        break;
                    case BasicOptionKind.EnabledInCS:
                        _regKeyOptions.SetValue(_enabledInCSValueName, value, RegistryValueKind.DWord);
                        break;
                    case BasicOptionKind.EnabledInCPP:
                        _regKeyOptions.SetValue(_enabledInCPPValueName, value, RegistryValueKind.DWord);
                        break;
                    default:
                        throw new Exception("An invalid option was specified, in CodeMapOptions.SaveOption");
                }
            }
            catch (Exception e)
            {
                Xout.LogExc(e);
            }
            finally
            {
                if (_regKeyOptions != null)
                {
                    _regKeyOptions.Close();
                }
            }
        }
    }
}
