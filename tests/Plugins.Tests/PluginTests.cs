/*
 * Tests two game plugins through IPlugin_Game. The RBR test marshals a UDPPacket into 800 bytes
 * and feeds those bytes to the plugin as text. The SimConnect tests write a file of 29 sim datums
 * and point both the SimConnect_UDP sender (run under mono) and the MFS2020 plugin at it through
 * SIMCONNECT_STUB_DATA. They then listen on loopback port 20778 for "S:…:E" packets and check the
 * value order, the send rate, the plugin's parsing under a comma-decimal culture, and that sending
 * stops after GameEnd.
 */
using System;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;
using Game_PluginAPI;
using Xunit;

public class RBRPluginTests
{
    [Fact]
    public void PacketTextBecomesMotionValues()
    {
        // The game's bytes as GameTelemetry hands them over: Encoding.Default text (Latin-1 here).
        var packet = new RBR_GamePlugin.UDPPacket { m1 = 2.5f, m2 = -1.25f, m3 = 0.75f, m4 = -0.5f, m5 = 0.125f, m6 = -3f, m7 = 87.5f, m8 = 9f };
        // StructureToPtr writes into unmanaged memory, so the struct must fit in the 800 bytes;
        // that memory is freed once the bytes have been copied out.
        IntPtr buffer = Marshal.AllocHGlobal(800);
        Marshal.StructureToPtr(packet, buffer, false);
        byte[] bytes = new byte[800];
        Marshal.Copy(buffer, bytes, 0, 800);
        Marshal.FreeHGlobal(buffer);
        IPlugin_Game plugin = new RBR_GamePlugin.GamePlugin();

        plugin.Process_PacketRecieved(Encoding.Default.GetString(bytes));

        // m1 to m6 map in order to pitch, roll, yaw, surge, sway and heave; the extras stay 0, and
        // m8 = 9 appears in no output.
        Assert.Equal(new[] { 2.5, -1.25, 0.75, -0.5, 0.125, -3, 0, 0, 0 }, new[] { plugin.Get_PitchOutput(), plugin.Get_RollOutput(), plugin.Get_YawOutput(),
            plugin.Get_SurgeOutput(), plugin.Get_SwayOutput(), plugin.Get_HeaveOutput(), plugin.Get_Extra1Output(), plugin.Get_Extra2Output(), plugin.Get_Extra3Output() });
        Assert.Equal("Speed, 87.5", plugin.Get_Dash1_Output());
    }
}

/// <summary>Both senders go to 127.0.0.1:20778 and read the SimConnect stand-in's file.</summary>
public class SimConnectTests
{
    /// <summary>
    /// Lists the 29 datums in the order each packet must carry them; datum i gets the value i +
    /// 0.5, so a misplaced datum shows up as a wrong number.
    /// </summary>
    static readonly string[] datums = { "PLANE PITCH DEGREES", "PLANE BANK DEGREES", "PLANE HEADING DEGREES TRUE", "ACCELERATION BODY Z",
        "ACCELERATION BODY X", "ACCELERATION BODY Y", "ROTATION VELOCITY BODY Z", "ROTATION VELOCITY BODY X", "ROTATION VELOCITY BODY Y",
        "TOTAL WORLD VELOCITY", "GENERAL ENG RPM:1", "PROP RPM:1", "GENERAL ENG RPM:2", "PROP RPM:2", "GENERAL ENG RPM:3", "PROP RPM:3",
        "GENERAL ENG RPM:4", "PROP RPM:4", "TRAILING EDGE FLAPS LEFT ANGLE", "TRAILING EDGE FLAPS RIGHT ANGLE", "LEADING EDGE FLAPS LEFT ANGLE",
        "LEADING EDGE FLAPS RIGHT ANGLE", "GEAR TOTAL PCT EXTENDED", "INDICATED ALTITUDE", "PLANE LATITUDE", "PLANE LONGITUDE", "STALL WARNING",
        "OVERSPEED WARNING", "SIM ON GROUND" };

    static readonly string dir = Path.Combine(Path.GetTempPath(), "Plugins.Tests");

    /// <summary>The sim's file: datum i is i + 0.5, written in reverse so order comes from the definitions.</summary>
    static string SimData()
    {
        Directory.CreateDirectory(dir);
        string path = Path.Combine(dir, "sim.txt");
        // Reversing the lines puts SIM ON GROUND first, so matching the expected order proves the
        // sender does not follow the file's line order.
        File.WriteAllLines(path, datums.Select((d, i) => d + "=" + (i + 0.5).ToString(CultureInfo.InvariantCulture)).Reverse());
        return path;
    }

    /// <summary>
    /// Builds "S:0.5:1.5:2.5:…:28.5:E" with 29 values, using invariant formatting.
    /// </summary>
    static readonly string expected = "S:" + string.Join(":", datums.Select((d, i) => (i + 0.5).ToString(CultureInfo.InvariantCulture))) + ":E";

    [Fact]
    public void SimConnectUdpSendsTheSimsValuesInOrderAtTheConfiguredRate()
    {
        string config = Path.Combine(dir, "SimTools", "MFS2020");
        Directory.CreateDirectory(config);
        File.WriteAllLines(Path.Combine(config, "SimConnect_UDP_config.txt"), new[] { "PacketRate(Hz)=10", "TargetIP=127.0.0.1" });
        var start = new ProcessStartInfo("mono", "SimConnect_UDP.exe") { UseShellExecute = false, RedirectStandardOutput = true };
        start.EnvironmentVariables["SIMCONNECT_STUB_DATA"] = SimData();
        // Setting XDG_DATA_HOME to dir places the config written above under the sender's data
        // folder.
        start.EnvironmentVariables["XDG_DATA_HOME"] = dir;
        // MONO_IOMAP=all makes Mono ignore filename case and accept backslash paths.
        start.EnvironmentVariables["MONO_IOMAP"] = "all";

        // The port is bound before the sender starts, so its first packet is not lost.
        using (var udp = new UdpClient(new IPEndPoint(IPAddress.Loopback, 20778)))
        using (var sender = Process.Start(start))
        {
            try
            {
                udp.Client.ReceiveTimeout = 5000;
                var from = new IPEndPoint(IPAddress.Any, 0);
                Assert.Equal(expected, Encoding.ASCII.GetString(udp.Receive(ref from)));
                var watch = Stopwatch.StartNew();
                for (int i = 0; i < 10; i++)
                    udp.Receive(ref from);
                // Eleven packets at 10 Hz should take about 1 s; the 0.9–3 s range allows for
                // scheduling delay but fails a sender that runs unthrottled or far too slowly.
                Assert.InRange(watch.Elapsed.TotalSeconds, 0.9, 3);
            }
            finally
            {
                // Kills the sender even when an assertion fails.
                sender.Kill();
            }
        }
    }

    [Fact]
    public void MFS2020PluginSendsFromGameStartToGameEndAndReadsItsPackets()
    {
        // Set in the test's own process environment, because here the plugin, not the test, drives
        // the sending.
        Environment.SetEnvironmentVariable("SIMCONNECT_STUB_DATA", SimData());
        IPlugin_Game plugin = new MFS2020_GamePlugin.GamePlugin();
        var culture = Thread.CurrentThread.CurrentCulture;
        using (var udp = new UdpClient(new IPEndPoint(IPAddress.Loopback, 20778)))
        {
            udp.Client.ReceiveTimeout = 2000;
            var from = new IPEndPoint(IPAddress.Any, 0);
            plugin.GameStart();
            // The connection GameStart opens has no data definition (zeros are sent) until the
            // sender's reconnect after 10 s defines them.
            string packet;
            var watch = Stopwatch.StartNew();
            do
                packet = Encoding.ASCII.GetString(udp.Receive(ref from));
            while (packet != expected && watch.Elapsed.TotalSeconds < 15);
            plugin.GameEnd();

            // GameTelemetry's thread may use a culture with a decimal comma; the packet is invariant.
            Thread.CurrentThread.CurrentCulture = new CultureInfo("fr-FR");
            plugin.Process_PacketRecieved(packet);
            // The six motion outputs are datums 0–5, that is pitch, bank, heading and the three
            // body accelerations.
            Assert.Equal(new[] { 0.5, 1.5, 2.5, 3.5, 4.5, 5.5, 0, 0, 0 }, new[] { plugin.Get_PitchOutput(), plugin.Get_RollOutput(), plugin.Get_YawOutput(),
                plugin.Get_SurgeOutput(), plugin.Get_SwayOutput(), plugin.Get_HeaveOutput(), plugin.Get_Extra1Output(), plugin.Get_Extra2Output(), plugin.Get_Extra3Output() });
            // Datum 9, TOTAL WORLD VELOCITY = 9.5, is formatted in the current culture, which
            // gives "9,5" under fr-FR.
            Assert.Equal("Speed, 9,5", plugin.Get_Dash1_Output());
            Thread.CurrentThread.CurrentCulture = culture;

            // Drains packets that were queued before GameEnd; a further Receive must then time out
            // after 2 s with SocketException.
            Thread.Sleep(500);
            while (udp.Available > 0)
                udp.Receive(ref from);
            Assert.Throws<SocketException>(() => udp.Receive(ref from));
        }
    }
}
