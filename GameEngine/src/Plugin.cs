/*
 * Carries one game's settings as a serializable object of public properties. A constructor fills
 * them by copying each argument unchanged.
 */
using System;

namespace GameEngine
{
    [Serializable]
    public class Plugin
    {
        public string gameName { get; set; }
        public string processName { get; set; }
        public string path { get; set; }
        public bool enableMemoryMap { get; set; }
        public bool enableMemoryHook { get; set; }
        public string numberDecimalSeparator { get; set; }
        public string startWith { get; set; }

        /// <summary>
        /// The argument order differs from the property order: path comes before processName, and
        /// enableMemoryHook comes last. Positional calls must follow this signature, or values of
        /// the same type will swap silently.
        /// </summary>
        public Plugin(string gameName, string path, string processName, bool enableMemoryMap, string numberDecimalSeparator, string startWith, bool enableMemoryHook)
        {
            this.gameName = gameName;
            this.path = path;
            this.processName = processName;
            this.enableMemoryMap = enableMemoryMap;
            this.enableMemoryHook = enableMemoryHook;
            this.numberDecimalSeparator = numberDecimalSeparator;
            this.startWith = startWith;
        }
    }
}
