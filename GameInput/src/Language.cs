/*
 * Loads the interface text for one language from a key=value file into public string fields that
 * other code reads. A Language is built with the folder that holds the files. Load then reads
 * "<folder>\<lang>.ini" and fills every field from the line that holds its "$"-prefixed key. The
 * fields stay null until Load runs, and calling Load again replaces them with another language's
 * text.
 */
using System.IO;
using System.Linq;

namespace GameInput 
{
    public class Language
    {
        // MainForm
        public string AddAxis;
        public string SaveAxis;
        public string DataSaved;
        public string DeleteAxis;
        public string ChangeMode;
        public string SaveMode;
        public string ChangeMinMaxMode;
        public string SaveMinMaxMode;
        public string Dir;
        public string Flt;
        public string Force;
        public string DeathZoneMiddle;
        public string DeathZoneLeft;
        public string DeathZoneRight;
        public string OK;
        public string Cancel;
        // Titles
        public string MainForm;
        public string SettingsForm;
        // ToolTip
        public string AddAxis_ToolTip;
        public string SaveAxis_ToolTip;
        public string Dir_ToolTip;
        public string Flt_ToolTip;
        public string Force_ToolTip;
        public string DeleteAxis_ToolTip;
        public string ChangeMode_ToolTip;
        public string SaveMode_ToolTip;
        public string ChangeMinMaxMode_ToolTip;
        public string SaveMinMaxMode_ToolTip;

        public string Pitch;
        public string Roll;
        public string Yaw;
        public string Surge;
        public string Sway;
        public string Heave;

        public string Extra1;
        public string Extra2;
        public string Extra3;

        public string Fast;
        public string Fast_ToolTip;

        public string Vibration_ToolTip;
        public string VibrationAll_ToolTip;
        public string VibrationCoef_ToolTip;

        public string Device_ToolTip;
        public string Center_ToolTip;

        // Presets
        public string Presets_ToolTip;
        public string SavePresets_ToolTip;
        public string SavePreset;

        // Main Title version
        public string Version;

        /// <summary>
        /// Folder of the language files. Load joins it to the file name with a backslash, so a
        /// folder "C:\Lang" with lang "en" reads "C:\Lang\en.ini".
        /// </summary>
        private string langPath = "";

        /// <summary>
        /// Only stores the folder; no file is read until Load.
        /// </summary>
        public Language(string langPath)
        {
            this.langPath = langPath;
        }

        /// <summary>
        /// Reads the whole file at once, then for each field takes the first line that contains its
        /// key, splits that line on '=' and keeps the trimmed second piece. A missing file stops
        /// the load with an exception, as does a key with no matching line (First throws
        /// InvalidOperationException) or a matching line with no '=' (IndexOutOfRangeException).
        /// Fields assigned before the failure are already overwritten.
        /// </summary>
        public void Load(string lang)
        {
            string[] lines = File.ReadAllLines(langPath + @"\" + lang + ".ini");

            // Example: the line "$AddAxis = Add" splits into "$AddAxis " and " Add", which gives
            // "Add". Only the text between the first and second '=' is kept, so a value that
            // contains '=' is cut short. Matching is by substring, so "$AddAxis" also matches the
            // "$AddAxis_ToolTip" line. The plain key's line must therefore come before the longer
            // key's line in the file.
            AddAxis = lines.First(x => x.Contains("$AddAxis")).Split('=')[1].Trim();
            SaveAxis = lines.First(x => x.Contains("$SaveAxis")).Split('=')[1].Trim();
            DataSaved = lines.First(x => x.Contains("$DataSaved")).Split('=')[1].Trim();
            DeleteAxis = lines.First(x => x.Contains("$DeleteAxis")).Split('=')[1].Trim();
            // "$ChangeMode", "$SaveMode", "$Dir", "$Flt" and "$Force" are likewise prefixes of
            // their tooltip keys, so line order in the file decides which value they get.
            ChangeMode = lines.First(x => x.Contains("$ChangeMode")).Split('=')[1].Trim();
            SaveMode = lines.First(x => x.Contains("$SaveMode")).Split('=')[1].Trim();
            Dir = lines.First(x => x.Contains("$Dir")).Split('=')[1].Trim();
            Flt = lines.First(x => x.Contains("$Flt")).Split('=')[1].Trim();
            Force = lines.First(x => x.Contains("$Force")).Split('=')[1].Trim();
            DeathZoneMiddle = lines.First(x => x.Contains("$DeathZoneMiddle")).Split('=')[1].Trim();
            DeathZoneLeft = lines.First(x => x.Contains("$DeathZoneLeft")).Split('=')[1].Trim();
            DeathZoneRight = lines.First(x => x.Contains("$DeathZoneRight")).Split('=')[1].Trim();
            OK = lines.First(x => x.Contains("$OK")).Split('=')[1].Trim();
            Cancel = lines.First(x => x.Contains("$Cancel")).Split('=')[1].Trim();

            MainForm = lines.First(x => x.Contains("$MainForm")).Split('=')[1].Trim();
            SettingsForm = lines.First(x => x.Contains("$SettingsForm")).Split('=')[1].Trim();

            AddAxis_ToolTip = lines.First(x => x.Contains("$AddAxis_ToolTip")).Split('=')[1].Trim();
            SaveAxis_ToolTip = lines.First(x => x.Contains("$SaveAxis_ToolTip")).Split('=')[1].Trim();
            Dir_ToolTip = lines.First(x => x.Contains("$Dir_ToolTip")).Split('=')[1].Trim();
            Flt_ToolTip = lines.First(x => x.Contains("$Flt_ToolTip")).Split('=')[1].Trim();
            Force_ToolTip = lines.First(x => x.Contains("$Force_ToolTip")).Split('=')[1].Trim();
            DeleteAxis_ToolTip = lines.First(x => x.Contains("$DeleteAxis_ToolTip")).Split('=')[1].Trim();
            ChangeMode_ToolTip = lines.First(x => x.Contains("$ChangeMode_ToolTip")).Split('=')[1].Trim();
            SaveMode_ToolTip = lines.First(x => x.Contains("$SaveMode_ToolTip")).Split('=')[1].Trim();

            Pitch = lines.First(x => x.Contains("$Pitch")).Split('=')[1].Trim();
            Roll = lines.First(x => x.Contains("$Roll")).Split('=')[1].Trim();
            Yaw = lines.First(x => x.Contains("$Yaw")).Split('=')[1].Trim();
            Surge = lines.First(x => x.Contains("$Surge")).Split('=')[1].Trim();
            Sway = lines.First(x => x.Contains("$Sway")).Split('=')[1].Trim();
            Heave = lines.First(x => x.Contains("$Heave")).Split('=')[1].Trim();

            Extra1 = lines.First(x => x.Contains("$Extra1")).Split('=')[1].Trim();
            Extra2 = lines.First(x => x.Contains("$Extra2")).Split('=')[1].Trim();
            Extra3 = lines.First(x => x.Contains("$Extra3")).Split('=')[1].Trim();

            Vibration_ToolTip = lines.First(x => x.Contains("$Vibration_ToolTip")).Split('=')[1].Trim();
            VibrationAll_ToolTip = lines.First(x => x.Contains("$VibrationAll_ToolTip")).Split('=')[1].Trim();
            VibrationCoef_ToolTip = lines.First(x => x.Contains("$VibrationCoef_ToolTip")).Split('=')[1].Trim();

            // The order of these statements does not matter. Only the order of lines in the file
            // decides which line First returns for the shorter keys.
            ChangeMinMaxMode = lines.First(x => x.Contains("$ChangeMinMaxMode")).Split('=')[1].Trim();
            SaveMinMaxMode = lines.First(x => x.Contains("$SaveMinMaxMode")).Split('=')[1].Trim();
            ChangeMinMaxMode_ToolTip = lines.First(x => x.Contains("$ChangeMinMaxMode_ToolTip")).Split('=')[1].Trim();
            SaveMinMaxMode_ToolTip = lines.First(x => x.Contains("$SaveMinMaxMode_ToolTip")).Split('=')[1].Trim();

            Center_ToolTip = lines.First(x => x.Contains("$Center_ToolTip")).Split('=')[1].Trim();
            Device_ToolTip = lines.First(x => x.Contains("$Device_ToolTip")).Split('=')[1].Trim();
            Presets_ToolTip = lines.First(x => x.Contains("$Presets_ToolTip")).Split('=')[1].Trim();
            SavePresets_ToolTip = lines.First(x => x.Contains("$SavePresets_ToolTip")).Split('=')[1].Trim();
            // The search text includes " = " because "$SavePreset" alone is also found inside
            // "$SavePresets_ToolTip". The file must write this key with exactly one space on each
            // side of '='.
            SavePreset = lines.First(x => x.Contains("$SavePreset = ")).Split('=')[1].Trim();

            Fast_ToolTip = lines.First(x => x.Contains("$Fast_ToolTip")).Split('=')[1].Trim();
            // The same spacing rule keeps the "$Fast_ToolTip" line from being read as "$Fast".
            Fast = lines.First(x => x.Contains("$Fast = ")).Split('=')[1].Trim();

            // Version is read from the language file like every other field.
            Version = lines.First(x => x.Contains("$Version")).Split('=')[1].Trim();
        }
    }
}
