// Stand-in for the Assetto Corsa host. Mono keeps named memory maps inside one process, so this one
// process plays the game and GameEngine: it creates the physics page "Local\acpmf_physics", fills
// it from the values it is given, loads the plug-in as GameTelemetry does, lets it read the page and
// prints what the plug-in reports.
// Start: mono AcHost.exe <plug-in dll> <pitch> <roll> <heading> <accG.X> <accG.Y> <accG.Z> <speedKmh>
using System;
using System.Globalization;
using System.IO.MemoryMappedFiles;
using System.Reflection;
using System.Runtime.InteropServices;
using AssettoCorsa_GamePlugin;
using Game_PluginAPI;

static class Program
{
    static void Main(string[] args)
    {
        float V(int i) => float.Parse(args[i], CultureInfo.InvariantCulture);
        var physics = new AC_MemStruct.SPageFilePhysics { pitch = V(1), roll = V(2), heading = V(3), speedKmh = V(7) };
        physics.accG.X = V(4);
        physics.accG.Y = V(5);
        physics.accG.Z = V(6);
        int size = Marshal.SizeOf(physics);
        byte[] bytes = new byte[size];
        IntPtr buffer = Marshal.AllocHGlobal(size);
        Marshal.StructureToPtr(physics, buffer, false);
        Marshal.Copy(buffer, bytes, 0, size);

        using (var map = MemoryMappedFile.CreateNew("Local\\acpmf_physics", size))
        {
            using (var view = map.CreateViewStream())
                view.Write(bytes, 0, size);

            Assembly a = Assembly.LoadFrom(args[0]);
            var plugin = (IPlugin_Game)Activator.CreateInstance(a.GetType("AssettoCorsa_GamePlugin.GamePlugin"));
            plugin.GameStart();
            plugin.Process_MemoryMap();
            Console.WriteLine("Pitch " + plugin.Get_PitchMemMap() + ", Roll " + plugin.Get_RollMemMap() + ", Yaw " + plugin.Get_YawMemMap() +
                ", Surge " + plugin.Get_SurgeMemMap() + ", Sway " + plugin.Get_SwayMemMap() + ", Heave " + plugin.Get_HeaveMemMap() + ", " + plugin.Get_Dash1_Output());
            plugin.GameEnd();
        }
    }
}
