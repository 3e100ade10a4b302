/*
 * Turns the UDP text packets built by Module1 into motion values for the host:
 * Process_PacketRecieved parses each packet into private fields, and the Get_*Output getters
 * return whatever the last accepted packet held. GameStart and GameEnd only start and stop
 * Module1's sending thread. The memory-map and memory-hook paths are switched off, and their
 * methods do nothing or return 0.
 */
using System.Globalization;
using Game_PluginAPI;

namespace MFS2020_GamePlugin
{
    /// <summary>
    /// MFS2020 by UDP: GameStart starts Module1, which sends the sim's data as "S:…:E" packets to
    /// 127.0.0.1:20778 (the game port), and each packet is read back in Module1's field order.
    /// </summary>
    public class GamePlugin : IPlugin_Game
    {
        /// <summary>
        /// All start at 0 and keep the last accepted values; GameEnd does not reset them.
        /// </summary>
        private double pitch, roll, yaw, surge, sway, heave, speed;

        public void GameStart()
        {
            Module1.start();
        }

        public void GameEnd()
        {
            Module1.stop();
        }

        /// <summary>
        /// "S:Pitch:Roll:Yaw:Surge:Sway:Heave:RollSpeed:PitchSpeed:YawSpeed:Speed:…:E", 29 values
        /// written with the invariant culture.
        /// </summary>
        public void Process_PacketRecieved(string sData)
        {
            string[] v = sData.Split(':');
            // "S", 29 values and "E" split into 31 parts; a shorter packet, or one not starting
            // with "S", is dropped and the previous values stay.
            if (v.Length < 31 || v[0] != "S")
                return;
            // A value that fails to parse throws out of this method, leaving the fields before it
            // already updated from this packet.
            pitch = double.Parse(v[1], CultureInfo.InvariantCulture);
            roll = double.Parse(v[2], CultureInfo.InvariantCulture);
            yaw = double.Parse(v[3], CultureInfo.InvariantCulture);
            surge = double.Parse(v[4], CultureInfo.InvariantCulture);
            sway = double.Parse(v[5], CultureInfo.InvariantCulture);
            heave = double.Parse(v[6], CultureInfo.InvariantCulture);
            // Index 10 is Speed; indexes 7 to 9 and everything after 10 are not read.
            speed = double.Parse(v[10], CultureInfo.InvariantCulture);
        }

        public double Get_PitchOutput() => pitch;
        public double Get_RollOutput() => roll;
        public double Get_YawOutput() => yaw;
        public double Get_SurgeOutput() => surge;
        public double Get_SwayOutput() => sway;
        public double Get_HeaveOutput() => heave;
        /// <summary>
        /// The three extra axes always report 0.
        /// </summary>
        public double Get_Extra1Output() => 0;
        public double Get_Extra2Output() => 0;
        public double Get_Extra3Output() => 0;

        /// <summary>In the thread's culture, which GameTelemetry parses it back with.</summary>
        public string Get_Dash1_Output() => "Speed, " + speed;

        public void Process_MemoryMap() { }
        public void Process_MemoryHook() { }
        public double Get_PitchMemMap() => 0;
        public double Get_RollMemMap() => 0;
        public double Get_YawMemMap() => 0;
        public double Get_SurgeMemMap() => 0;
        public double Get_SwayMemMap() => 0;
        public double Get_HeaveMemMap() => 0;
        public double Get_Extra1MemMap() => 0;
        public double Get_Extra2MemMap() => 0;
        public double Get_Extra3MemMap() => 0;
        public double Get_PitchMemHook() => 0;
        public double Get_RollMemHook() => 0;
        public double Get_YawMemHook() => 0;
        public double Get_SurgeMemHook() => 0;
        public double Get_SwayMemHook() => 0;
        public double Get_HeaveMemHook() => 0;
        public double Get_Extra1MemHook() => 0;
        public double Get_Extra2MemHook() => 0;
        public double Get_Extra3MemHook() => 0;

        /// <summary>No game files are changed.</summary>
        public bool RequiresPatchingPath => false;
        /// <summary>
        /// Reports success without touching any files.
        /// </summary>
        public bool PatchGame(string path, string ip) => true;
        public void UnPatchGame(string path) { }

        public string ProcessName => "FlightSimulator";
        public bool Enable_MemoryMap => false;
        public bool Enable_MemoryHook => false;
    }
}
