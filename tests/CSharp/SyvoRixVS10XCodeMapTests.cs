/*
 * Tests the per-language switches kept by the internal `BasicOptionsManager`, reached by
 * reflection. The registry key is deleted before and after the run so each run starts with no
 * stored values and leaves none behind. Creating the manager makes the key; the VB switch reads
 * true until 0 is saved, the C# switch is unaffected, and saving 1 turns VB back on.
 */
using System;
using Microsoft.Win32;
using Xunit;

namespace SyvoRix.Tests
{
    /// <summary>
    /// The per-language switches of CodeMAP (030), kept under the user's registry key that the
    /// part's resources name. BasicOptionsManager is internal, so it is reached by reflection.
    /// </summary>
    public class SyvoRixVS10XCodeMapTests
    {
        private const string RegKey = @"SOFTWARE\VS10x CodeMAP";

        [Fact]
        public void LanguagesStartEnabledAndASavedSwitchIsReadBack()
        {
            // `throwOnError: true` makes a missing type fail the test at once, not later with a
            // null.
            Type managerType = Type.GetType("SyvoRix.VS10X.CodeMap.BasicOptionsManager, SyvoRix.VS10X.CodeMap", true);
            Type kindType = Type.GetType("SyvoRix.VS10X.CodeMap.BasicOptionKind, SyvoRix.VS10X.CodeMap", true);
            // `false` means no exception is thrown when the key does not exist yet.
            Registry.CurrentUser.DeleteSubKeyTree(RegKey, false);
            try
            {
                // `true` allows a non-public constructor to be used.
                object manager = Activator.CreateInstance(managerType, true);
                // The enum value is parsed from its name, so no compile-time reference to the
                // internal enum is needed.
                Func<string, object> load = name => managerType.GetMethod("LoadOption", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)
                    .Invoke(manager, new[] { Enum.Parse(kindType, name) });
                Action<string, object> save = (name, value) => managerType.GetMethod("SaveOption", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)
                    .Invoke(manager, new[] { Enum.Parse(kindType, name), value });

                Assert.NotNull(Registry.CurrentUser.OpenSubKey(RegKey));
                Assert.Equal(true, load("EnabledInVB"));

                save("EnabledInVB", 0);
                Assert.Equal(false, load("EnabledInVB"));
                Assert.Equal(true, load("EnabledInCS"));
                // The registry holds the integer that was saved, while `LoadOption` returns a
                // bool.
                Assert.Equal(0, Registry.CurrentUser.OpenSubKey(RegKey).GetValue("EnabledInVB"));

                save("EnabledInVB", 1);
                Assert.Equal(true, load("EnabledInVB"));
            }
            finally
            {
                Registry.CurrentUser.DeleteSubKeyTree(RegKey, false);
            }
        }
    }
}
