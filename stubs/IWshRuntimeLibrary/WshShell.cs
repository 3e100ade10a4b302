// Stand-in for the Windows Script Host COM library (IWshRuntimeLibrary), called members only, as
// mainForm.startWithWindowsCheck_CheckedChanged uses them: WshShell.CreateShortcut(path) gives an
// IWshShortcut whose Save writes the shortcut file at that path, as text lines "Target=",
// "WorkingDirectory=" and "Description=", so the start-with-Windows check finds it next start.
using System.IO;

namespace IWshRuntimeLibrary
{
    public interface IWshShortcut
    {
        string TargetPath { get; set; }
        string WorkingDirectory { get; set; }
        string Description { get; set; }
        void Save();
    }

    public class WshShell
    {
        public object CreateShortcut(string PathLink)
        {
            return new Shortcut { pathLink = PathLink };
        }

        class Shortcut : IWshShortcut
        {
            public string pathLink;
            public string TargetPath { get; set; } = "";
            public string WorkingDirectory { get; set; } = "";
            public string Description { get; set; } = "";

            public void Save()
            {
                File.WriteAllLines(pathLink, new[] { "Target=" + TargetPath, "WorkingDirectory=" + WorkingDirectory, "Description=" + Description });
            }
        }
    }
}
