namespace Game_PluginAPI
{
    /// <summary>
    /// What GameEngine asks of a game plug-in (SetUp\Plugins\&lt;game&gt;_GamePlugin.dll, type
    /// &lt;game&gt;_GamePlugin.GamePlugin): telemetry by UDP (Output), memory map (MemMap) or
    /// memory hook (MemHook), and patching the game.
    /// </summary>
    public interface IPlugin_Game
    {
        void GameStart();
        void GameEnd();

        void Process_PacketRecieved(string sData);
        void Process_MemoryMap();
        void Process_MemoryHook();

        double Get_PitchOutput();
        double Get_RollOutput();
        double Get_YawOutput();
        double Get_SurgeOutput();
        double Get_SwayOutput();
        double Get_HeaveOutput();
        double Get_Extra1Output();
        double Get_Extra2Output();
        double Get_Extra3Output();

        double Get_PitchMemMap();
        double Get_RollMemMap();
        double Get_YawMemMap();
        double Get_SurgeMemMap();
        double Get_SwayMemMap();
        double Get_HeaveMemMap();
        double Get_Extra1MemMap();
        double Get_Extra2MemMap();
        double Get_Extra3MemMap();

        double Get_PitchMemHook();
        double Get_RollMemHook();
        double Get_YawMemHook();
        double Get_SurgeMemHook();
        double Get_SwayMemHook();
        double Get_HeaveMemHook();
        double Get_Extra1MemHook();
        double Get_Extra2MemHook();
        double Get_Extra3MemHook();

        /// <summary>"Name, value", e.g. "Speed, 42.5": the value after the comma drives the wind.</summary>
        string Get_Dash1_Output();

        bool RequiresPatchingPath { get; }
        bool PatchGame(string path, string ip);
        void UnPatchGame(string path);

        string ProcessName { get; }
        bool Enable_MemoryMap { get; }
        bool Enable_MemoryHook { get; }
    }
}
