/*
 * Detects when a supported game starts and stops by scanning the process list, and while one runs,
 * fills nine axis values, a wind value and the last raw packet from a per-game plugin. The
 * constructor collects local IPv4 addresses and starts a background watcher that checks processes
 * about once a second. On a match it raises StartGame and starts one data thread. That thread
 * either polls the plugin's memory-map or memory-hook reads every 50 ms, or receives UDP packets,
 * forwards them to redirect targets and hands them to the plugin. The watcher and the data thread
 * share the terminated flag: setting it ends the data loop, and the data thread clears it again as
 * it leaves.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.NetworkInformation;
using System.Net.Sockets;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Game_PluginAPI;
using System.Text;
using System.Net.Http;

namespace GameEngine
{
    /// <summary>
    /// One instance serves one game at a time; consumers read the values through the locked
    /// properties and learn of starts and stops through the StartGame event.
    /// </summary>
    public class GameTelemetry
    {
        /// <summary>
        /// UDP socket bound to the game's port in server mode. The watcher closes it on game exit
        /// and Free closes it too, so a pending receive is broken off; only server mode assigns it.
        /// </summary>
        private Socket SrvSock;
        /// <summary>
        /// Backing fields for the public axis properties, written by the data thread and read by
        /// other threads through the locked properties.
        /// </summary>
        private double pitch;
        private double roll;
        private double yaw;
        private double surge;
        private double sway;
        private double heave;
        private double extra1;
        private double extra2;
        private double extra3;

        private double wind = 0;

        /// <summary>
        /// Text of the last UDP packet of at least 6 bytes; cleared when the game stops.
        /// </summary>
        private string srawdata;

        /// <summary>
        /// Collects the IPv4 addresses of interfaces that have at least one gateway; the server
        /// thread uses the list to tell local senders from others. Any exception ends the scan and
        /// returns the addresses gathered so far, possibly none.
        /// </summary>
        List<string> GetLocalIpAddresses()
        {
            List<string> addresses = new List<string>();
            try
            {
                NetworkInterface[] interfaces = NetworkInterface.GetAllNetworkInterfaces();

                for (int i = 0; i < interfaces.Length; i++)
                {
                    NetworkInterface netI = interfaces[i];

                    // The Where predicate ignores the address and tests the interface, so it keeps
                    // all or none of an interface's addresses; an interface without a gateway adds
                    // nothing.
                    foreach (UnicastIPAddressInformation ip in netI.GetIPProperties().UnicastAddresses.Where(x => netI.GetIPProperties().GatewayAddresses.Count > 0)) //only interfaces with Gateway
                    {
                        if(ip.Address.AddressFamily == AddressFamily.InterNetwork)
                            addresses.Add(ip.Address.ToString().Trim());
                    }
                }
            }
            catch { }

            return addresses;
        }


        /// <summary>
        /// Parallel lists: entry i of sockRedirects sends to entry i of endPointRedirects. They are
        /// filled and cleared together, which keeps the indexes aligned.
        /// </summary>
        private List<Socket> sockRedirects = new List<Socket>();
        private List<IPEndPoint> endPointRedirects = new List<IPEndPoint>();

        /// <summary>
        /// Shared stop flag. True ends the data thread's loop and is also the watcher's loop
        /// condition; the data thread sets it back to false as its last step.
        /// </summary>
        bool terminated = false;

        /// <summary>
        /// Games the watcher has started, each with the lowercase process names currently seen for
        /// it; only the watcher thread touches this list.
        /// </summary>
        List<RunningGameProccess> runningGames = new List<RunningGameProccess>();

        /// <summary>
        /// Last data thread started; on game exit the watcher checks IsAlive to decide whether to
        /// raise terminated.
        /// </summary>
        Thread thData = null;

        /// <summary>
        /// While true, the readers keep polling but skip writing the axis and wind values, so the
        /// properties hold their last values.
        /// </summary>
        bool disabled = false;

        /// <summary>
        /// Name of the game last started by the watcher; it is not cleared when that game stops.
        /// </summary>
        public string gameName = "";

        List<string> localIpList = null;

        /// <summary>
        /// Set when a game starts and cleared at the end of its stop handling, so a second game
        /// cannot start while one is served.
        /// </summary>
        bool isAnyGameRunning = false;

        double count = 0;

        /// <summary>
        /// The address list is built and extended before the watcher starts, so it is complete
        /// before any server thread reads it. The watcher starts right away.
        /// </summary>
        public GameTelemetry()
        {
         
            localIpList = GetLocalIpAddresses();
            // Added by hand so packets sent over loopback from the same machine count as local.
            localIpList.Add("127.0.0.1");
            
            findRunningGames();

        }

        /// <summary>
        /// Builds one UDP socket per redirect entry (expert and user) for this game. An entry whose
        /// Ip or Port is malformed is left out, so the session and the other targets go on.
        /// </summary>
        void InitRedirectSocket(string gameName)
        {
            sockRedirects.Clear();
            endPointRedirects.Clear();

            // Expert entries come before user entries and duplicates are kept, so a target listed
            // twice gets two sockets and receives each packet twice.
            RedirectData[] redirectDatas = Settings.redirectDatas.Concat(Settings.userRedirectDatas).Where(x => x.gameName == gameName).ToArray();

            foreach (RedirectData rData in redirectDatas)
            {
                IPAddress sendTo_address;
                if (!IPAddress.TryParse(rData.Ip, out sendTo_address) || rData.Port < IPEndPoint.MinPort || rData.Port > IPEndPoint.MaxPort)
                    continue;
                //Create socket        
                Socket sockR = new Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp);
                // The socket is not bound here; the first SendTo binds it to a local port chosen
                // by the system.
                IPEndPoint ep = new IPEndPoint(sendTo_address, rData.Port);

                sockRedirects.Add(sockR);
                endPointRedirects.Add(ep);
            }
        }

        /// <summary>
        /// Closes every redirect socket, ignoring close errors, then empties both lists; the server
        /// thread calls it after its receive loop ends.
        /// </summary>
        void FreeRedirectSocket()
        {
            foreach(Socket sock in sockRedirects)
            {
                try
                {
                    sock.Close();
                }
                catch { }
            }
            sockRedirects.Clear();
            endPointRedirects.Clear();

        }

        /// <summary>
        /// Disabling only sets the flag and leaves the last values in place. Enabling first zeros
        /// the nine axis values and then clears the flag, so values from before the pause are not
        /// shown while the next poll or packet is pending. Wind and sRawData are not reset here.
        /// </summary>
        public void setDisabled(bool disabled)
        {
            if (!disabled)
            {
                //reset all the reported values
                Pitch = 0;
                Roll = 0;
                Yaw = 0;
                Surge = 0;
                Sway = 0;
                Heave = 0;
                Extra1 = 0;
                Extra2 = 0;
                Extra3 = 0;
            }

            this.disabled = disabled;
        }


        /// <summary>
        /// Each property locks this for one read or one write. Values from one update are not
        /// written as a group, so a reader may see some axes from the new update and the rest from
        /// the previous one.
        /// </summary>
        public String sRawData
        {
            get
            {
                lock (this)
                {
                    return srawdata;
                }
            }
            set
            {
                lock (this)
                {
                    srawdata = value;
                }
            }
        }

        public double Pitch
        {
            get
            {
                lock (this)
                {
                    return pitch;
                }
            }
            set
            {
                lock (this)
                {
                    pitch = value;
                }
            }
        }


        public double Roll
        {
            get
            {
                lock (this)
                {
                    return roll;
                }
            }
            set
            {
                lock (this)
                {
                    roll = value;
                }
            }
        }
        public double Yaw
        {
            get
            {
                lock (this)
                {
                    return yaw;
                }
            }
            set
            {
                lock (this)
                {
                    yaw = value;
                }
            }
        }


        public double Surge
        {
            get
            {
                lock (this)
                {
                    return surge;
                }
            }
            set
            {
                lock (this)
                {
                    surge = value;
                }
            }
        }

        public double Sway
        {
            get
            {
                lock (this)
                {
                    return sway;
                }
            }
            set
            {
                lock (this)
                {
                    sway = value;
                }
            }
        }
        public double Heave
        {
            get
            {
                lock (this)
                {
                    return heave;
                }
            }
            set
            {
                lock (this)
                {
                    heave = value;
                }
            }
        }
        public double Extra1
        {
            get
            {
                lock (this)
                {
                    return extra1;
                }
            }
            set
            {
                lock (this)
                {
                    extra1 = value;
                }
            }
        }
        public double Extra2
        {
            get
            {
                lock (this)
                {
                    return extra2;
                }
            }
            set
            {
                lock (this)
                {
                    extra2 = value;
                }
            }
        }
        public double Extra3
        {
            get
            {
                lock (this)
                {
                    return extra3;
                }
            }
            set
            {
                lock (this)
                {
                    extra3 = value;
                }
            }
        }
        /// <summary>
        /// Parsed from the plugin's Dash1 text by GetValueFromSpeedString; 0 when that text has no
        /// comma or its tail does not parse.
        /// </summary>
        public double Wind
        {
            get
            {
                lock (this)
                {
                    return wind;
                }
            }
            set
            {
                lock (this)
                {
                    wind = value;
                }
            }
        }

        /// <summary>
        /// Runs the watcher on a background thread, so it does not keep the process alive. Each
        /// pass matches running processes to plugins and may start a game, then checks tracked
        /// games for processes that have gone and may stop one. Passes are one second apart plus
        /// the time the scan takes.
        /// </summary>
        private void findRunningGames()
        {
            Thread th = new Thread(new ThreadStart(() => 
            {
                while (!terminated)
                {
                    // A process that ends while the list is read has no name to read (Mono reads
                    // it on first use and keeps it), so it is left out of this pass.
                    Process[] processlist = Process.GetProcesses().Where(x => { try { return x.ProcessName != null; } catch { return false; } }).ToArray();
                    foreach (Process theprocess in processlist)
                    {
                        foreach (Plugin plugin in Settings.plugins)
                        {
                            // Plugins with an empty gameName are never matched.
                            if (plugin.gameName != "")
                            {
                                // processName may list several names separated by commas; each is
                                // trimmed and compared in lowercase. For example, "GameA,
                                // GameA_x64" yields "gamea" and "gamea_x64", and a running process
                                // named GameA_x64 matches the second.
                                string[] processNames = plugin.processName.Split(',');
                                for (int nameIndex = 0; nameIndex < processNames.Length; nameIndex++)
                                {
                                    string procName = processNames[nameIndex];
                                    if (procName.Trim().ToLower() == theprocess.ProcessName.ToLower())
                                    {
                                        // A name already tracked under any game is skipped, so a
                                        // process seen on every pass starts its game only once.
                                        if (!runningGames.Any(x => x.processes.Contains(procName.Trim().ToLower())))
                                        {
                                            RunningGameProccess rp = runningGames.Find(x => x.gameName == plugin.gameName);
                                            // No record means the game is not running yet; an
                                            // existing record means a further process of the same
                                            // game appeared, and its name is just added.
                                            if (rp == null)
                                            {
                                                // While another game runs, the match is dropped.
                                                // Since nothing is recorded, it is tried again on
                                                // later passes and starts once the first game has
                                                // stopped.
                                                if (!isAnyGameRunning)
                                                {
                                                    gameName = plugin.gameName;

                                                    MLog.Log("OnStartGame " + gameName, MLog.LogType.INFO);
                                                    isAnyGameRunning = true;
                                                    OnStartGame(plugin.gameName, true);
                                                    // startWith names a program relative to the
                                                    // executable's folder; it is launched after the
                                                    // start event is raised.
                                                    if (plugin.startWith != "")
                                                        Process.Start(Path.GetDirectoryName(Application.ExecutablePath) + @"\" + plugin.startWith);

                                                    // The record is added before the reader starts, so
                                                    // the exit check later in this same pass already
                                                    // sees it.
                                                    runningGames.Add(new RunningGameProccess(gameName, procName.Trim().ToLower()));

                                                    // Mode choice: memory map wins over memory hook, and
                                                    // the UDP server is used when neither flag is set.
                                                    if (plugin.enableMemoryMap)
                                                        StartMemoryReader(plugin.gameName);
                                                    else if (plugin.enableMemoryHook)
                                                        StartMemoryHook(plugin.gameName);
                                                    else
                                                        StartGameEngineServer(plugin.gameName);
                                                }
                                            }
                                            else
                                            {
                                                rp.processes.Add(procName.Trim().ToLower());
                                            }
                                        }
                                        // Stops trying this plugin's other names once one matched.
                                        // Other plugins are still checked, and the Any test above
                                        // keeps a shared name from being counted twice.
                                        break;
                                    }
                                }
                            }
                        }
                    }

                    // Exit check. At most one missing name is removed per game per pass, because
                    // the break right after Remove leaves the foreach before the changed list is
                    // read again. Example: for a game tracked under two names that both close, the
                    // first pass leaves one name and the second empties the list and sets exited.
                    foreach (RunningGameProccess rp in runningGames)
                    {
                        bool exited = false;
                        foreach (string processName in rp.processes)
                        {
                            if (!processlist.Any(x => x.ProcessName.ToLower() == processName.ToLower()))
                            {
                                rp.processes.Remove(processName.ToLower());
                                if (rp.processes.Count == 0)
                                {
                                    exited = true;
                                }
                                break;
                            }
                        }

                        if (exited)
                        {
                            MLog.Log("OnStopGame " + rp.gameName, MLog.LogType.INFO);
                            // The same event reports the stop, with started false.
                            OnStartGame(rp.gameName, false);

                            // This stops the running reader, if one started. Closing the socket makes a
                            // pending ReceiveFrom return at once instead of waiting for its 3 s timeout.
                            terminated = thData != null && thData.IsAlive;
                            try
                            {
                                if (SrvSock != null)
                                    SrvSock.Close();
                            }
                            catch
                            {

                            }

                            // The break below leaves the loop right after this Remove, so at most
                            // one game stops per pass.
                            runningGames.Remove(rp);
                            // Gives the data thread time to leave its loop and set terminated back
                            // to false, because this watcher loop also stops while terminated is
                            // true. Without a data thread it stays false.
                            Thread.Sleep(500);
                            // Values are zeroed after the wait, so a write from the reader's last
                            // pass is overwritten rather than left behind.
                            sRawData = "";
                            Pitch = 0;
                            Roll = 0;
                            Yaw = 0;
                            Surge = 0;
                            Sway = 0;
                            Heave = 0;
                            Extra1 = 0;
                            Extra2 = 0;
                            Extra3 = 0;
                            Wind = 0;
                            // Cleared last, after the values are zeroed, so the next game can
                            // start on a later pass.
                            isAnyGameRunning = false;
                            break;
                        }
                    }

                    Thread.Sleep(1000);
                }
            }));
            th.IsBackground = true;
            th.Start();
        }

        /// <summary>
        /// Holds one started game and the lowercase names of its processes still seen; the game
        /// counts as exited once the list is empty.
        /// </summary>
        public class RunningGameProccess
        {
            public string gameName;
            public List<string> processes = new List<string>();

            public RunningGameProccess(string gameName, string process)
            { 
                this.gameName = gameName;
                this.processes.Add(process);
            }
        }

        double GetValueFromSpeedString(string s)
        {
            int pos = s.IndexOf(",");
            if (pos != -1)
            {
                try
                {
                    return Convert.ToDouble(s.Substring(pos + 1, s.Length - pos - 1).Trim());
                }
                catch { }
            }
            return 0;
        }

        /// <summary>
        /// Plugins are found by convention: SetUp\Plugins\&lt;game&gt;_GamePlugin.dll in the
        /// program's folder, holding the type &lt;game&gt;_GamePlugin.GamePlugin. A missing file or
        /// type throws.
        /// </summary>
        public static IPlugin_Game LoadPlugin(string gameName)
        {
            Assembly pluginAssembly = Assembly.LoadFrom(Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "SetUp", "Plugins", gameName + "_GamePlugin.dll"));
            Type pluginType = pluginAssembly.GetType(gameName + "_GamePlugin.GamePlugin");
            // The cast throws if the loaded type does not implement IPlugin_Game.
            return (IPlugin_Game)Activator.CreateInstance(pluginType);
        }

        /// <summary>
        /// Loads the plugin on the calling watcher thread and, if that works, starts a foreground
        /// data thread. It calls GameStart once, then Process_MemoryHook and the MemHook reads
        /// every 50 ms until terminated is set, then GameEnd. The thread is stored in thData so the
        /// watcher can see whether it is alive.
        /// </summary>
        void StartMemoryHook(string gameName)
        {
            MLog.Log("StartMemoryHook " + gameName, MLog.LogType.INFO);

            // A missing file or type is logged and no reader starts.
            IPlugin_Game gamePlugin;
            try
            {
                gamePlugin = LoadPlugin(gameName);
            }
            catch (Exception e)
            {
                MLog.Log("MemoryHook_Error: " + e.Message, MLog.LogType.ERROR);
                return;
            }

            thData = new Thread(new ThreadStart(delegate ()
            {
                try
                {
                    // When the plugin names a decimal separator, the thread uses a fr-FR culture
                    // with that separator put in. This affects parsing and formatting on this
                    // thread, including GetValueFromSpeedString and the log text.
                    Plugin ps = Settings.plugins.Find(x => x.gameName == gameName);
                    if (ps.numberDecimalSeparator.Trim() != "")
                    {
                        Thread.CurrentThread.CurrentCulture = new CultureInfo("fr-FR");
                        Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator = ps.numberDecimalSeparator;
                    }

                    gamePlugin.GameStart();

                    while (!terminated)
                    {
                        try
                        {
                            // One plugin step per pass. An exception here or in the reads is
                            // logged and the next pass runs 50 ms later, so a plugin error does
                            // not end the loop.
                            gamePlugin.Process_MemoryHook();

                            if (!disabled)
                            {
                                Pitch = gamePlugin.Get_PitchMemHook();
                                Roll = gamePlugin.Get_RollMemHook();
                                Yaw = gamePlugin.Get_YawMemHook();
                                Surge = gamePlugin.Get_SurgeMemHook();
                                Sway = gamePlugin.Get_SwayMemHook();
                                Heave = gamePlugin.Get_HeaveMemHook();
                                Extra1 = gamePlugin.Get_Extra1MemHook();
                                Extra2 = gamePlugin.Get_Extra2MemHook();
                                Extra3 = gamePlugin.Get_Extra3MemHook();
                                string strWind = gamePlugin.Get_Dash1_Output();
                                Wind = GetValueFromSpeedString(strWind);

                                // This log reads the backing fields directly and shows the raw
                                // Dash1 text rather than the parsed Wind.
                                MLog.Log("GameData_Plugin: " + 
                                    "Pitch: " + pitch.ToString() +
                                    " Roll: " + roll.ToString() +
                                    " Yaw: " + yaw.ToString() +
                                    " Surge: " + surge.ToString() +
                                    " Sway: " + sway.ToString() +
                                    " Heave: " + heave.ToString() +
                                    " Speed: " + strWind, MLog.LogType.INFO);
                            }
                        }
                        catch (Exception e)
                        {
                            MLog.Log("MemoryHook_Error: " + e.Message, MLog.LogType.ERROR);
                        }

                        // About 20 polls per second, plus the time the plugin takes.
                        Thread.Sleep(50);

                    }

                    // GameEnd runs only after the loop ends; an exception from GameStart skips
                    // both the loop and GameEnd.
                    gamePlugin.GameEnd();
                }
                catch (Exception e)
                {
                    MLog.Log("MemoryHook_Error: " + e.Message, MLog.LogType.ERROR);
                }
                // Reached on both paths, so terminated is cleared even after an error; the watcher
                // loop, which shares the flag, depends on this to keep running.
                terminated = false;

            }));

            thData.Start();
        }

        /// <summary>
        /// Same flow as StartMemoryHook, but with Process_MemoryMap and the MemMap reads, and its
        /// own log prefix.
        /// </summary>
        void StartMemoryReader(string gameName)
        {
            MLog.Log("StartMemoryReader " + gameName, MLog.LogType.INFO);

            IPlugin_Game gamePlugin;
            try
            {
                gamePlugin = LoadPlugin(gameName);
            }
            catch (Exception e)
            {
                MLog.Log("MemoryReader_Error: " + e.Message, MLog.LogType.ERROR);
                return;
            }
            
            thData = new Thread(new ThreadStart(delegate ()
                {
                    try
                    {
                        Plugin ps = Settings.plugins.Find(x => x.gameName == gameName);
                        if (ps.numberDecimalSeparator.Trim() != "")
                        {
                            Thread.CurrentThread.CurrentCulture = new CultureInfo("fr-FR");
                            Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator = ps.numberDecimalSeparator;
                        }

                        gamePlugin.GameStart();

                        while (!terminated)
                        {
                            try
                            {

                                gamePlugin.Process_MemoryMap();

                                if (!disabled)
                                {
                                    Pitch = gamePlugin.Get_PitchMemMap();
                                    Roll = gamePlugin.Get_RollMemMap();
                                    Yaw = gamePlugin.Get_YawMemMap();
                                    Surge = gamePlugin.Get_SurgeMemMap();
                                    Sway = gamePlugin.Get_SwayMemMap();
                                    Heave = gamePlugin.Get_HeaveMemMap();
                                    Extra1 = gamePlugin.Get_Extra1MemMap();
                                    Extra2 = gamePlugin.Get_Extra2MemMap();
                                    Extra3 = gamePlugin.Get_Extra3MemMap();
                                    string strWind = gamePlugin.Get_Dash1_Output();
                                    Wind = GetValueFromSpeedString(strWind);

                                    // Unlike the memory hook, this log reads the locked properties
                                    // and the parsed Wind.
                                    MLog.Log("GameData_Plugin: " +
                                        "Pitch: " + Pitch.ToString() +
                                        " Roll: " + Roll.ToString() +
                                        " Yaw: " + Yaw.ToString() +
                                        " Surge: " + Surge.ToString() +
                                        " Sway: " + Sway.ToString() +
                                        " Heave: " + Heave.ToString() + 
                                        " Speed: " + Wind.ToString(), MLog.LogType.INFO);
                                }
                            }
                            catch (Exception e)
                            {
                                MLog.Log("MemoryReader_Error: " + e.Message, MLog.LogType.ERROR);
                            }

                            Thread.Sleep(50);

                        }

                        gamePlugin.GameEnd();
                    }
                    catch (Exception e)
                    {
                        MLog.Log("MemoryReader_Error: " + e.Message, MLog.LogType.ERROR);
                    }
                    terminated = false;

                }));

            thData.Start();
        }


        /// <summary>
        /// Binds a UDP socket on every local address at the port of the game's axis 0 entry, loads
        /// the plugin, and starts a foreground thread that receives packets, forwards them and
        /// passes them to the plugin. Setup errors, such as no axis 0 entry, a port in use or a
        /// plugin that fails to load, are logged and no thread starts.
        /// </summary>
        void StartGameEngineServer(string gameName)
        {
            MLog.Log("StartGameEngineServer " + gameName, MLog.LogType.INFO);

            // recv, data and Remote are captured by the thread lambda and reused for every packet.
            int recv = 0;
            byte[] data = new byte[4096];
            try
            {
                AxisGameData gameData = Settings.gameDatas.Find(x => x.gameName == gameName && x.AxisIndex == 0);
                IPEndPoint ipep = new IPEndPoint(IPAddress.Any, gameData.gamePort);
                SrvSock = new Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp);

                // The 3 s receive timeout makes ReceiveFrom throw when no packet arrives. The loop
                // treats that as recv 0 and zeros the values, so the outputs fall to 0 about 3 s
                // after the game stops sending.
                SrvSock.ReceiveTimeout = 3000;
                SrvSock.SendTimeout = 3000;


                SrvSock.Bind(ipep);
                IPEndPoint sender = new IPEndPoint(IPAddress.Any, 0);


                EndPoint Remote = sender;


                // Loaded on the watcher thread before the data thread exists, so a load error
                // lands in the catch below.
                IPlugin_Game gamePlugin = LoadPlugin(gameName);

                thData = new Thread(new ThreadStart(() => 
                {
                    
                    // Redirect sockets are built on the data thread and freed there after the
                    // loop.
                    InitRedirectSocket(gameName);

                    Plugin ps = Settings.plugins.Find(x => x.gameName == gameName);
                    if (ps.numberDecimalSeparator.Trim() != "")
                    {
                        Thread.CurrentThread.CurrentCulture = new CultureInfo("fr-FR");
                        Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator = ps.numberDecimalSeparator;
                    }

                    gamePlugin.GameStart();
                    while (!terminated)
                    {
                        // Reset on each pass so a failed receive leaves 0 and reaches the zeroing
                        // branch instead of reusing the previous length.
                        recv = 0;
                        try
                        {
                            // Remote is overwritten with the sender of this packet.
                            recv = SrvSock.ReceiveFrom(data, ref Remote);
                            string remoteIp = ((IPEndPoint)Remote).Address.ToString();
                            if (!localIpList.Contains(remoteIp))
                            {
                                if (Settings.listenLocalPackets)
                                    continue;
                            }
                        }
                        catch (Exception ex)
                        {
                            // Timeouts and a closed socket both land here with recv still 0.
                            MLog.Log("GameSocket_error: " + ex.Message, MLog.LogType.ERROR);
                        }

                        // Packets of 1 to 5 bytes match neither branch and are ignored, leaving
                        // the values as they were.
                        if (recv >= 6)
                        {
                            // Raw bytes are forwarded before parsing. A plugin error therefore
                            // never blocks forwarding, and a send error is ignored so the other
                            // targets and parsing still run.
                            if (sockRedirects.Count > 0)
                            {
                                for (int i = 0; i < sockRedirects.Count; i++)
                                {
                                    try
                                    {
                                        sockRedirects[i].SendTo(data, recv, SocketFlags.None, endPointRedirects[i]);
                                    }
                                    catch
                                    {

                                    }
                                }
                            }

                            MLog.Log("GameData_Plugin Processing...", MLog.LogType.INFO);
                            // Only the received bytes are decoded, not the whole 4096-byte buffer.
                            string sData = Encoding.Default.GetString(data, 0, recv);

                            sRawData = sData;

                            // As in the memory readers, an error in one packet is logged and the
                            // loop goes on.
                            try
                            {
                                gamePlugin.Process_PacketRecieved(sData);

                                if (!disabled)
                                {
                                    Pitch = gamePlugin.Get_PitchOutput();
                                    Roll = gamePlugin.Get_RollOutput();
                                    Yaw = gamePlugin.Get_YawOutput();
                                    Surge = gamePlugin.Get_SurgeOutput();
                                    Sway = gamePlugin.Get_SwayOutput();
                                    Heave = gamePlugin.Get_HeaveOutput();
                                    Extra1 = gamePlugin.Get_Extra1Output();
                                    Extra2 = gamePlugin.Get_Extra2Output();
                                    Extra3 = gamePlugin.Get_Extra3Output();
                                    string strWind = gamePlugin.Get_Dash1_Output();
                                    Wind = GetValueFromSpeedString(strWind);

                                    MLog.Log("GameData_Plugin: " + 
                                        "Pitch: " + Pitch.ToString() +
                                        " Roll: " + Roll.ToString() +
                                        " Yaw: " + Yaw.ToString() +
                                        " Surge: " + Surge.ToString() +
                                        " Sway: " + Sway.ToString() +
                                        " Heave: " + Heave.ToString() +
                                        " Speed: " + Wind.ToString(), MLog.LogType.INFO);
                                }
                            }
                            catch (Exception e)
                            {
                                MLog.Log("GameEngineServer_Error: " + e.Message, MLog.LogType.ERROR);
                            }


                        }
                        else if (recv <= 0 && !terminated)
                        {
                            // Reached on a timeout or receive error; when the loop is stopping,
                            // the terminated test skips this.
                            Pitch = 0;
                            Roll = 0;
                            Yaw = 0;
                            Surge = 0;
                            Sway = 0;
                            Heave = 0;
                            Extra1 = 0;
                            Extra2 = 0;
                            Extra3 = 0;
                            Wind = 0;
                        }
                    }

                    // After the loop, the plugin is told the game ended and the redirect sockets
                    // are closed. terminated is cleared last, so the watcher loop keeps running.
                    gamePlugin.GameEnd();
                    FreeRedirectSocket();

                    terminated = false;
                }));

                thData.Start();
            }
            catch (Exception e)
            {
                MLog.Log("GameEngineServer_Error: " + e.Message, MLog.LogType.ERROR);
            }
        }

        /// <summary>
        /// Setting terminated ends the data loop; the watcher loop also tests this flag, but the
        /// data thread clears it again when it leaves. Closing SrvSock makes a waiting receive
        /// return at once, and a memory reader ends within about 50 ms. If SrvSock is null, the
        /// call throws and the empty catch absorbs it.
        /// </summary>
        public void Free()
        {
            terminated = true;
            try
            {
                SrvSock.Close();
            }
            catch
            {

            }
        }

        

        /// <summary>
        /// A and B default to true. OnStartGame passes only game and started, so handlers always
        /// receive true for both.
        /// </summary>
        public delegate void StartGameEventHandler(String game, bool started, bool A = true, bool B = true);
        public event StartGameEventHandler StartGame;

        /// <summary>
        /// Called from the watcher thread, so handlers run there and not on the UI thread. It is
        /// raised with true before the reader starts, and with false before the data thread is told
        /// to stop.
        /// </summary>
        protected virtual void OnStartGame(string game, bool started)
        {
            if (StartGame != null)
            {
                StartGame(game, started);
            }
        }
    }
}
