using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.Serialization.Formatters.Binary;
using System.Threading.Tasks;
using System.Windows.Forms;

namespace GameEngine
{
    /// <summary>
    /// Everything the program keeps between runs. Save writes it with BinaryFormatter to
    /// SetUp\settings (the plug-in list to SetUp\plugins) and the language name to SetUp\lang.
    /// Until a first Save the defaults come from the text files SetUp\Interfaces.txt,
    /// SetUp\Games.txt and SetUp\Axes.txt (their first lines say what each column holds).
    /// </summary>
    public static class Settings
    {
        public static List<InterfaceSerialData> interfaces = new List<InterfaceSerialData>();
        public static List<Plugin> plugins = new List<Plugin>();
        public static List<AxisGameData> gameDatas = new List<AxisGameData>();
        /// <summary>
        /// Axis cells of DOF 1–6 (gameAxes) and DOF 7–12 (gameAxes2): 48 per game and side, in
        /// the order saveGameAxis reads them.
        /// </summary>
        public static List<AxisDofData> gameAxes = new List<AxisDofData>();
        public static List<AxisDofData> gameAxes2 = new List<AxisDofData>();
        public static List<GameSettingsData> gameSettings = new List<GameSettingsData>();
        public static Dictionary<string, string> gameAxisPresets = new Dictionary<string, string>();
        public static List<RedirectData> redirectDatas = new List<RedirectData>();
        public static List<RedirectData> userRedirectDatas = new List<RedirectData>();
        public static List<string> mayDeletePatchGames = new List<string>();
        public static Dictionary<string, string> gamesHelp = new Dictionary<string, string>();
        public static List<ConnectedDevice> connectedDevices = new List<ConnectedDevice>();
        public static List<string> comPortsForNullInterface = new List<string>();
        public static bool deviceSerialInNullInterface = false;
        public static int modelPlatform = (int)ModPl.plM2;
        public static int shutdownValue = 50;
        public static bool windConst = false, windFromGame = true;
        public static int windCoefValue = 50, windCoefAlwaysValue = 50, windPorog = 10;
        public static int redirectPort = 0;
        public static bool listenLocalPackets = false, logging = false, isRunning = true, pointSeparator = true;
        public static Language language = new Language();
        public static mainForm mainForm = null;

        static string setUp = Path.GetDirectoryName(Application.ExecutablePath) + @"\SetUp\";

        /// <summary>
        /// The lines of a default-data file, without blank lines and "#" comments, split at ';'.
        /// </summary>
        static IEnumerable<string[]> ReadTable(string file)
        {
            return File.ReadAllLines(setUp + file).Where(x => x.Trim() != "" && !x.StartsWith("#")).Select(x => x.Split(';'));
        }

        static object Deserialize(string file)
        {
            using (Stream s = File.Open(setUp + file, FileMode.Open))
                return new BinaryFormatter().Deserialize(s);
        }

        static void Serialize(string file, object o)
        {
            using (Stream s = File.Create(setUp + file))
                new BinaryFormatter().Serialize(s, o);
        }

        /// <summary>
        /// Reads the saved settings (or the default interfaces) and the game list.
        /// </summary>
        public static Task Load()
        {
            return Task.Run(() =>
            {
                if (File.Exists(setUp + "settings"))
                {
                    object[] d = (object[])Deserialize("settings");
                    interfaces = (List<InterfaceSerialData>)d[0];
                    gameDatas = (List<AxisGameData>)d[1];
                    gameAxes = (List<AxisDofData>)d[2];
                    gameAxes2 = (List<AxisDofData>)d[3];
                    gameSettings = (List<GameSettingsData>)d[4];
                    gameAxisPresets = (Dictionary<string, string>)d[5];
                    redirectDatas = (List<RedirectData>)d[6];
                    userRedirectDatas = (List<RedirectData>)d[7];
                    mayDeletePatchGames = (List<string>)d[8];
                    modelPlatform = (int)d[9];
                    shutdownValue = (int)d[10];
                    windConst = (bool)d[11];
                    windFromGame = (bool)d[12];
                    windCoefValue = (int)d[13];
                    windCoefAlwaysValue = (int)d[14];
                    windPorog = (int)d[15];
                    redirectPort = (int)d[16];
                    listenLocalPackets = (bool)d[17];
                    logging = (bool)d[18];
                }
                else
                    interfaces = ReadTable("Interfaces.txt").Select(f => new InterfaceSerialData(f[0], f[1], f[2], f[3], f[4], f[5], f[6], 0,
                        Convert.ToInt32(f[7]), Convert.ToInt32(f[8])) { Vid1 = f[9], Pid1 = f[10], Vid2 = f[11], Pid2 = f[12], Vid3 = f[13], Pid3 = f[14], SerialNumber = f[15] }).ToList();

                // "Default" drives the output test and is no plug-in game.
                if (File.Exists(setUp + "plugins"))
                    plugins = (List<Plugin>)Deserialize("plugins");
                else
                    plugins = ReadTable("Games.txt").Where(f => f[0] != "Default").Select(f => new Plugin(f[0], "", "", f[1] == "1", "", "", f[2] == "1")).ToList();
            });
        }

        public static void Save()
        {
            Serialize("settings", new object[] { interfaces, gameDatas, gameAxes, gameAxes2, gameSettings, gameAxisPresets, redirectDatas,
                userRedirectDatas, mayDeletePatchGames, modelPlatform, shutdownValue, windConst, windFromGame, windCoefValue,
                windCoefAlwaysValue, windPorog, redirectPort, listenLocalPackets, logging });
            using (BinaryWriter w = new BinaryWriter(File.Create(setUp + "lang")))
                w.Write(language.lang);
            savePatches();
        }

        /// <summary>
        /// Saves the plug-in list (patch paths, process names).
        /// </summary>
        public static void savePatches()
        {
            Serialize("plugins", plugins);
        }

        public static void ReadFileLangSettings()
        {
            if (File.Exists(setUp + "lang"))
                using (BinaryReader r = new BinaryReader(File.Open(setUp + "lang", FileMode.Open)))
                    language.SetLanguage(r.ReadString());
        }

        /// <summary>
        /// Loads each game's help text (SetUp\Helps\&lt;game&gt;_Eng.txt or _Rus.txt) and, for a
        /// game the settings do not hold yet, its defaults from Games.txt and Axes.txt: game data
        /// of sides A and B, limits, and 48 axis cells per side on each DOF page.
        /// </summary>
        public static void LoadGameSettings()
        {
            string help = language.lang == "English" ? "_Eng.txt" : "_Rus.txt";
            List<string> added = new List<string>();
            foreach (string[] f in ReadTable("Games.txt"))
            {
                string game = f[0];
                if (File.Exists(setUp + @"Helps\" + game + help))
                    gamesHelp[game] = File.ReadAllText(setUp + @"Helps\" + game + help);
                if (gameDatas.Any(x => x.gameName == game)) continue;
                added.Add(game);
                gameDatas.Add(new AxisGameData(game, 0, Convert.ToInt32(f[3]), Convert.ToInt32(f[4]), Convert.ToInt32(f[6])));
                gameDatas.Add(new AxisGameData(game, 1, Convert.ToInt32(f[3]), Convert.ToInt32(f[5]), Convert.ToInt32(f[6])));
                double[] limits = f.Skip(7).Select(x => Convert.ToDouble(x, CultureInfo.InvariantCulture)).ToArray();
                gameSettings.Add(new GameSettingsData(game)
                {
                    minPitch = limits[0], maxPitch = limits[1], minRoll = limits[2], maxRoll = limits[3], minYaw = limits[4], maxYaw = limits[5], minSurge = limits[6], maxSurge = limits[7],
                    minSway = limits[8], maxSway = limits[9], minHeave = limits[10], maxHeave = limits[11], minExtra1 = limits[12], maxExtra1 = limits[13],
                    minExtra2 = limits[14], maxExtra2 = limits[15], minExtra3 = limits[16], maxExtra3 = limits[17]
                });
                for (byte side = 0; side < 2; side++)
                    for (int i = 0; i < 48; i++)
                    {
                        gameAxes.Add(new AxisDofData(game, side));
                        gameAxes2.Add(new AxisDofData(game, side));
                    }
            }
            foreach (string[] f in ReadTable("Axes.txt").Where(x => added.Contains(x[0])))
            {
                int dof = Convert.ToInt32(f[2]);
                AxisDofData cell = (dof <= 6 ? gameAxes : gameAxes2).Where(x => x.gameName == f[0] && x.AxisIndex == (f[1] == "A" ? 0 : 1))
                    .ElementAt((Convert.ToInt32(f[3]) - 1) * 6 + (dof - 1) % 6);
                cell.Proc = Convert.ToInt32(f[4]);
                cell.Dir = f[5] == "1";
                cell.Force = f[6];
            }
        }

        /// <summary>
        /// Fills each device's interface from its serial: the third character names the
        /// interface, the first the device tile. Ports whose serial names neither are left for
        /// interface 0 to be chosen by hand.
        /// </summary>
        public static Task LoadConnectedDevices()
        {
            return Task.Run(() =>
            {
                InterfaceSerialData i0 = interfaces[(int)Inters.main];
                List<ConnectedDevice> found = SerialInterface.GetConnectedDevices(i0.Vid1, i0.Pid1, i0.stopBits, i0.bitsPerSec, i0.dataBits);
                found.AddRange(SerialInterface.GetConnectedDevices(i0.Vid2, i0.Pid2, i0.stopBits, i0.bitsPerSec, i0.dataBits));
                found.AddRange(SerialInterface.GetConnectedDevices(i0.Vid3, i0.Pid3, i0.stopBits, i0.bitsPerSec, i0.dataBits));
                bool inNull = false;
                foreach (ConnectedDevice d in found.Where(x => x.devIndex() >= 0 && x.interfaceIndex() >= 0))
                {
                    interfaces[d.interfaceIndex()].comPort = d.comPort;
                    interfaces[d.interfaceIndex()].dev_index = d.devIndex();
                    inNull |= d.interfaceIndex() == (int)Inters.main;
                }
                comPortsForNullInterface = found.Where(x => x.devIndex() < 0 || x.interfaceIndex() < 0).Select(x => x.comPort).ToList();
                deviceSerialInNullInterface = inNull;
                connectedDevices = found;
            });
        }

        /// <summary>
        /// For each game and side whose Min/Standard/Max choice (axisMode 0–2) is set, loads that
        /// preset of the chosen platform model (2Dof for models 0–1, 4Dof for 2–3, 6Dof for 4)
        /// into its DOF 1–6 cells and wind share.
        /// </summary>
        public static void LoadDataFromSelectedModel()
        {
            string model = modelPlatform <= (int)ModPl.plM2M4 ? "2Dof" : modelPlatform <= (int)ModPl.plM4 ? "4Dof" : "6Dof";
            string[] modes = { "Min", "Standart", "Max" };
            foreach (AxisGameData d in gameDatas.Where(x => x.axisMode >= 0 && x.axisMode <= 2))
            {
                string mode = modes[d.axisMode];
                string file = setUp + @"AxisAssignmentsPresets\" + d.gameName + @"\" + (d.AxisIndex == 0 ? "A" : "B") + @"\" + model + @"\" + mode + @"\" + mode.ToLower() + "_preset";
                if (!File.Exists(file)) continue;
                using (Stream s = File.Open(file, FileMode.Open))
                {
                    BinaryFormatter formatter = new BinaryFormatter() { Binder = new PresetBinder() };
                    List<AxisDofData> cells = (List<AxisDofData>)formatter.Deserialize(s);
                    d.windProc = ((AxisGameData)formatter.Deserialize(s)).windProc;
                    cells.ForEach(x => { x.gameName = d.gameName; x.AxisIndex = d.AxisIndex; });
                    gameAxes.RemoveAll(x => x.gameName == d.gameName && x.AxisIndex == d.AxisIndex);
                    gameAxes.AddRange(cells);
                }
            }
        }
    }
}
