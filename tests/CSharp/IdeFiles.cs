using System;
using System.IO;

namespace SyvoRix.Tests
{
    /// <summary>Source files in a new folder, for the stand-in IDE to open.</summary>
    internal static class IdeFiles
    {
        public static string Folder(params (string Name, string Text)[] files)
        {
            string folder = Path.Combine(Path.GetTempPath(), "ide_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            foreach (var file in files)
                File.WriteAllText(Path.Combine(folder, file.Name), file.Text);
            return folder;
        }
    }
}
