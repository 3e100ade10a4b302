using System;
using System.Runtime.InteropServices;
using System.Text;
using Game_PluginAPI;

namespace RBR_GamePlugin {
    /// <summary>
    /// RBR by UDP: the game sends a UDPPacket to the game port, and GameTelemetry hands it over as
    /// Encoding.Default text.
    /// </summary>
    public class GamePlugin : IPlugin_Game {
        private UDPPacket packet;

        // Which UDPPacket field carries which motion value: m1 pitch, m2 roll, m3 yaw, m4 surge,
        // m5 sway, m6 heave, m7 speed.
        public double Get_PitchOutput() => packet.m1;
        public double Get_RollOutput() => packet.m2;
        public double Get_YawOutput() => packet.m3;
        public double Get_SurgeOutput() => packet.m4;
        public double Get_SwayOutput() => packet.m5;
        public double Get_HeaveOutput() => packet.m6;
        public string Get_Dash1_Output() => "Speed, " + packet.m7;
        public double Get_Extra1Output() => 0;
        public double Get_Extra2Output() => 0;
        public double Get_Extra3Output() => 0;

        /// <summary>
        /// Turns the text back into the packet's bytes; a shorter packet leaves the rest zero.
        /// </summary>
        public void Process_PacketRecieved(string sData) {
            byte[] raw = Encoding.Default.GetBytes(sData);
            byte[] bytes = new byte[Marshal.SizeOf(typeof(UDPPacket))];
            Array.Copy(raw, bytes, Math.Min(raw.Length, bytes.Length));
            GCHandle handle = GCHandle.Alloc(bytes, GCHandleType.Pinned);
            packet = (UDPPacket)Marshal.PtrToStructure(handle.AddrOfPinnedObject(), typeof(UDPPacket));
            handle.Free();
        }

        public void GameStart() { }
        public void GameEnd() { }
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
        public bool PatchGame(string path, string ip) => true;
        public void UnPatchGame(string path) { }

        public string ProcessName => "RichardBurnsRally_SSE";
        public bool Enable_MemoryMap => false;
        public bool Enable_MemoryHook => false;
    }
}
