/*
 * Streams flight-simulator telemetry over UDP by polling SimConnect through P/Invoke. start resets
 * shared static state, tries one SimConnect open, then runs a worker thread that wakes PacketRate
 * times a second. Each pass of that thread either opens a connection (registering 29 values and
 * queuing the old handle for closing on a pool thread) or requests one sample, parses it into
 * SimData and sends it as a colon-separated ASCII text line. Every failure clears SimConnected,
 * and so does a 10-second timer, which makes the next pass reopen the connection. stop ends the
 * loop and closes both the UDP client and the SimConnect handle.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.IO;
using System.Net.Sockets;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Runtime.CompilerServices;
using System.Text;
using System.Threading;

namespace MFS2020_GamePlugin
{
    /// <summary>
    /// A VB standard module: every member is static and is shared by the caller of start and stop,
    /// the worker thread and the thread-pool thread that runs CloseConnection, with no locking.
    /// </summary>
    [StandardModule]
    internal sealed class Module1
    {
        /// <summary>
        /// The worker thread built by start; the thread sets this back to null when its loop exits.
        /// </summary>
        private static Thread th = null;

        /// <summary>
        /// Last result code from a SimConnect call. Each call overwrites it, so after the
        /// definition block only the result of the last AddToDataDefinition remains.
        /// </summary>
        public static int hr;
        /// <summary>
        /// Handle in current use; stop sets it to IntPtr.Zero.
        /// </summary>
        public static IntPtr hSimConnect;
        /// <summary>
        /// Handle that was current just before the latest open attempt; CloseConnection reads it to
        /// release that connection.
        /// </summary>
        public static IntPtr hSimConnectOld;
        /// <summary>
        /// Last sample parsed successfully. When a pass receives no new sample, this value is sent
        /// again unchanged.
        /// </summary>
        public static Module1.SimDataStructure SimData;

        /// <summary>
        /// Request ID 0 is passed to RequestDataOnSimObjectType and checked again against
        /// dwRequestID in the reply.
        /// </summary>
        public enum DATA_REQUEST_ID : int
        {
            DATA_REQUEST_POSITION = 0,
        }

        /// <summary>
        /// Passed as an int. Only FLOAT64 (4) is used, so each datum arrives as an 8-byte double.
        /// </summary>
        public enum SIMCONNECT_DATATYPE : int
        {
            SIMCONNECT_DATATYPE_INVALID = 0,
            SIMCONNECT_DATATYPE_INT32 = 1,
            SIMCONNECT_DATATYPE_INT64 = 2,
            SIMCONNECT_DATATYPE_FLOAT32 = 3,
            SIMCONNECT_DATATYPE_FLOAT64 = 4,
            SIMCONNECT_DATATYPE_STRING8 = 5,
            SIMCONNECT_DATATYPE_STRING32 = 6,
            SIMCONNECT_DATATYPE_STRING64 = 7,
            SIMCONNECT_DATATYPE_STRING128 = 8,
            SIMCONNECT_DATATYPE_STRING256 = 9,
            SIMCONNECT_DATATYPE_STRING260 = 10,
            SIMCONNECT_DATATYPE_STRINGV = 11,
            SIMCONNECT_DATATYPE_INITPOSITION = 12,
            SIMCONNECT_DATATYPE_MARKERSTATE = 13,
            SIMCONNECT_DATATYPE_WAYPOINT = 14,
            SIMCONNECT_DATATYPE_LATLONALT = 15,
            SIMCONNECT_DATATYPE_XYZ = 16,
            SIMCONNECT_DATATYPE_MAX = 17,
        }

        /// <summary>
        /// Header of every dispatched message: three ints, 12 bytes. dwID is read as a
        /// SIMCONNECT_RECV_ID.
        /// </summary>
        public struct SIMCONNECT_RECV
        {
            public int dwSize;
            public int dwVersion;
            public int dwID;
        }

        /// <summary>
        /// The parser checks only for SIMOBJECT_DATA_BYTYPE (9). Every other message type is
        /// dropped.
        /// </summary>
        public enum SIMCONNECT_RECV_ID : int
        {
            SIMCONNECT_RECV_ID_NULL = 0,
            SIMCONNECT_RECV_ID_EXCEPTION = 1,
            SIMCONNECT_RECV_ID_OPEN = 2,
            SIMCONNECT_RECV_ID_QUIT = 3,
            SIMCONNECT_RECV_ID_EVENT = 4,
            SIMCONNECT_RECV_ID_EVENT_OBJECT_ADDREMOVE = 5,
            SIMCONNECT_RECV_ID_EVENT_FILENAME = 6,
            SIMCONNECT_RECV_ID_EVENT_FRAME = 7,
            SIMCONNECT_RECV_ID_SIMOBJECT_DATA = 8,
            SIMCONNECT_RECV_ID_SIMOBJECT_DATA_BYTYPE = 9,
            SIMCONNECT_RECV_ID_WEATHER_OBSERVATION = 10,
            SIMCONNECT_RECV_ID_CLOUD_STATE = 11,
            SIMCONNECT_RECV_ID_ASSIGNED_OBJECT_ID = 12,
            SIMCONNECT_RECV_ID_RESERVED_KEY = 13,
            SIMCONNECT_RECV_ID_CUSTOM_ACTION = 14,
            SIMCONNECT_RECV_ID_SYSTEM_STATE = 15,
            SIMCONNECT_RECV_ID_CLIENT_DATA = 16,
        }

        /// <summary>
        /// Eight ints (32 bytes) that follow the header. dwData overlaps the first 4 bytes of the
        /// payload, which is why the parser steps back 4 bytes.
        /// </summary>
        public struct SIMCONNECT_RECV_SIMOBJECT_DATA
        {
            public int dwRequestID;
            public int dwObjectID;
            public int dwDefineID;
            public int dwFlags;
            public int dwentrynumber;
            public int dwoutof;
            public int dwDefineCount;
            public int dwData;
        }

        /// <summary>
        /// 29 doubles, 232 bytes, filled by Marshal.PtrToStructure in field order. The order must
        /// match datum IDs 0 to 28 in the definition calls and the order of values in the packet,
        /// so a new field needs a definition and a packet entry at the same position.
        /// </summary>
        public struct SimDataStructure
        {
            public double Pitch;
            public double Roll;
            public double Yaw;

            // Body acceleration and rotation rate
            public double Surge;
            public double Sway;
            public double Heave;
            public double RollSpeed;
            public double PitchSpeed;
            public double YawSpeed;

            // Extra
            public double Speed;

            // Engines data
            public double RPMEng1;
            public double RPMProp1;
            public double RPMEng2;
            public double RPMProp2;
            public double RPMEng3;
            public double RPMProp3;
            public double RPMEng4;
            public double RPMProp4;

            // Controls data
            public double FlapsTrailLeft;
            public double FlapsTrailRight;
            public double FlapsLeadLeft;
            public double FlapsLeadRight;
            public double LandingGear;

            // Extra
            public double Altitude;
            public double Latitude;
            public double Longitude;
            public double StallWarning;
            public double OverspeedWarning;
            public double OnGround;
        }

        /// <summary>
        /// False means the next worker pass opens a new connection instead of requesting data.
        /// Failures and the 10-second timer both clear it.
        /// </summary>
        public static bool SimConnected = false;
        /// <summary>
        /// Read only when the UDP client connects. start is the only place that clears
        /// UDPConnected, so a new value takes effect at the next start.
        /// </summary>
        public static string TargetIP = "127.0.0.1";
        public static bool UDPConnected = false;
        /// <summary>
        /// Sleep per pass is round(1000 / PacketRate) ms: 100 gives 10 ms and 3 gives 333 ms. A
        /// rate of 0 gives infinity, and the checked int cast then throws OverflowException outside
        /// any try in the loop.
        /// </summary>
        public static double PacketRate = 100d;
        /// <summary>
        /// start replaces this client because stop closes it.
        /// </summary>
        public static UdpClient UDPClient = new UdpClient();
        /// <summary>
        /// Checked once at the top of each pass, so the worker finishes the pass it is in after
        /// stop sets this.
        /// </summary>
        private static bool terminated = false;

        /// <summary>
        /// UDP destination port on TargetIP.
        /// </summary>
        private const int PORT = 20778;
        public static string LastMessage;

        /// <summary>
        /// All five imports load SimConnect.dll from this relative path with ANSI strings. If the
        /// library cannot be loaded, the call throws DllNotFoundException, which the handlers
        /// around each call treat as a failed step.
        /// </summary>
        [DllImport("SetUp\\Plugins\\SimConnect.dll", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.StdCall)]
        public static extern int SimConnect_AddToDataDefinition([In] IntPtr hSimConnect, [In] int DefineID, string DatumName, string UnitsName, [In] int DatumType, [In] float fEpsilon = 0f, [In] int DatumID = 0);

        /// <summary>
        /// Returns an HRESULT as uint. No window or event handle is passed, so messages arrive only
        /// through the GetNextDispatch polling below.
        /// </summary>
        [DllImport("SetUp\\Plugins\\SimConnect.dll", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.StdCall)]
        public static extern uint SimConnect_Open(ref IntPtr hSimConnect, string AppName, uint hWnd, uint UserEventWin32, uint hEventHandle, [In] int ConfigIndex);

        [DllImport("SetUp\\Plugins\\SimConnect.dll", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.StdCall)]
        public static extern uint SimConnect_Close([In] IntPtr hSimConnect);

        /// <summary>
        /// Sets ppData to a message buffer. The code only reads from it, straight after the call,
        /// and never frees it.
        /// </summary>
        [DllImport("SetUp\\Plugins\\SimConnect.dll", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.StdCall)]
        public static extern int SimConnect_GetNextDispatch([In] IntPtr hSimConnect, ref IntPtr ppData, ref IntPtr pcbData);

        [DllImport("SetUp\\Plugins\\SimConnect.dll", CharSet = CharSet.Ansi, CallingConvention = CallingConvention.StdCall)]
        public static extern uint SimConnect_RequestDataOnSimObjectType([In] IntPtr hSimConnect, [In] int RequestID, [In] uint DefineID, [In] uint dwRadiusMeters, [In] uint ObjectType);

        // Tasks:
        // 1. Connect to SimConnect
        // 2. Get new data from SimConnect
        // 3. Send the data over UDP
        // 4. Start a new thread for sending packets at predefined rate
        // 5. Execute procedures 2 and 3 in a loop with a predefined scan rate in the thread
        public static void start()
        {
            // Resets the session state and tries one open before starting the worker. If that open
            // succeeds, the worker begins in the request branch, and the definition calls first
            // run at the reopen forced by the 10-second timer.
            IntPtr handle;
            int result;
            // stop closed the client and set terminated: a later game session starts afresh,
            // without the last session's sim data.
            terminated = false;
            // Until the first sample is parsed, packets carry all zeros.
            SimData = new SimDataStructure();
            UDPClient = new UdpClient();
            UDPConnected = false;
            try
            {
                // The current handle is kept so CloseConnection can release it once a new one is
                // opened. The handle is pointer-sized, and it replaces the stored one only once
                // the open has succeeded.
                Module1.hSimConnectOld = Module1.hSimConnect;
                handle = Module1.hSimConnect;
                // The app name is also what gets logged on each attempt. ConfigIndex -1 is passed
                // unchanged to SimConnect.
                result = (int)Module1.SimConnect_Open(ref handle, "SimConnect_UDP", 0U, 0U, 0U, -1);
                File.AppendAllLines("logs.txt", new string[] { "SimConnect_UDP" });

                // A failing HRESULT has its top bit set, so result is negative here. Converting it
                // to uint inside checked throws OverflowException, which lands in the catch below,
                // so only non-negative codes reach the comparison.
                Module1.hr = checked((int)((uint)result));
                if (Module1.hr == 0)
                {
                    Module1.hSimConnect = handle;
                    Module1.SimConnected = true;
                }
            }
            catch (Exception ex)
            {
                File.AppendAllLines("logs.txt", new string[] { "Not_SimConnect_UDP" });
                // SetProjectError and ClearProjectError keep VB's Err object in step with the
                // exception being handled.
                ProjectData.SetProjectError(ex);
                PrintMessage("Open exception: " + ex.Message);
                Module1.SimConnected = false;
                ProjectData.ClearProjectError();
            }

            // Start of the current 10-second window. The lambda captures this local and resets it.
            DateTime now = DateTime.Now;
            th = new Thread(() =>
            {
                while (!terminated)
                {
                    Thread.Sleep(checked((int)Math.Round(1000d / PacketRate)));

                    // Every 10 seconds the connection is forced to reopen. At 100 packets per
                    // second that happens about every 1000 passes.
                    if (DateTime.Now.Subtract(now).TotalSeconds > 10)
                    {
                        SimConnected = false;
                        now = DateTime.Now;
                    }

                    // For UDP, Connect only fixes the default remote endpoint used by Send. On
                    // failure, continue skips the simulator work and retries on the next pass.
                    if (!UDPConnected)
                    {
                        try
                        {
                            UDPClient.Connect(TargetIP, PORT);
                            UDPConnected = true;
                            File.AppendAllLines("logs.txt", new string[] { "connected" });
                        }
                        catch (Exception ex)
                        {
                            ProjectData.SetProjectError(ex);
                            PrintMessage("Connect exception: " + ex.Message);
                            UDPConnected = false;
                            ProjectData.ClearProjectError();
                            File.AppendAllLines("logs.txt", new string[] { "not_connected" });
                            continue;
                        }
                    }
                    if (!SimConnected)
                    {
                        try
                        {
                            // The handle is recorded before the open so that the close queued
                            // below releases the connection being replaced. For example, if start
                            // opened H1, the first forced reopen opens H2, stores it and queues
                            // the close of H1.
                            hSimConnectOld = hSimConnect;
                            IntPtr handle = hSimConnect;
                            int result = (int)SimConnect_Open(ref handle, "SimConnect_UDP", 0U, 0U, 0U, -1);
                            File.AppendAllLines("logs.txt", new string[] { "SimConnect_UDP" });

                            hr = checked((int)((uint)result));
                            if (hr == 0)
                            {
                                hSimConnect = handle;
                                SimConnected = true;
                            }
                        }
                        catch (Exception ex)
                        {
                            File.AppendAllLines("logs.txt", new string[] { "Not_SimConnect_UDP" });
                            ProjectData.SetProjectError(ex);
                            PrintMessage("Open exception: " + ex.Message);
                            SimConnected = false;
                            ProjectData.ClearProjectError();
                            // A thrown open skips both the queued close and the definitions, and
                            // the next pass tries again.
                            continue;
                        }

                        // Runs on a thread-pool thread so the close retries never delay the send
                        // loop.
                        ThreadPool.QueueUserWorkItem(CloseConnection);

                        try
                        {
                            // All 29 datums go into definition 0, with datum IDs 0 to 28 in the
                            // order of SimDataStructure's fields. Boolean values such as STALL
                            // WARNING arrive as 0.0 or 1.0 doubles, and an epsilon of 0 is passed
                            // for each one.
                            hr = SimConnect_AddToDataDefinition(hSimConnect, 0, "PLANE PITCH DEGREES", "degree", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 0);
                            hr = SimConnect_AddToDataDefinition(hSimConnect, 0, "PLANE BANK DEGREES", "degree", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 1);
                            hr = SimConnect_AddToDataDefinition(hSimConnect, 0, "PLANE HEADING DEGREES TRUE", "degree", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 2);
                            hr = SimConnect_AddToDataDefinition(hSimConnect, 0, "ACCELERATION BODY Z", "gforce", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 3);
                            hr = SimConnect_AddToDataDefinition(hSimConnect, 0, "ACCELERATION BODY X", "gforce", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 4);
                            hr = SimConnect_AddToDataDefinition(hSimConnect, 0, "ACCELERATION BODY Y", "gforce", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 5);
                            hr = SimConnect_AddToDataDefinition(hSimConnect, 0, "ROTATION VELOCITY BODY Z", "degree per second", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 6);
                            hr = SimConnect_AddToDataDefinition(hSimConnect, 0, "ROTATION VELOCITY BODY X", "degree per second", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 7);
                            hr = SimConnect_AddToDataDefinition(hSimConnect, 0, "ROTATION VELOCITY BODY Y", "degree per second", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 8);
                            hr = SimConnect_AddToDataDefinition(hSimConnect, 0, "TOTAL WORLD VELOCITY", "knots", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 9);
                            hr = SimConnect_AddToDataDefinition(hSimConnect, 0, "GENERAL ENG RPM:1", "rpm", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 10);
                            hr = SimConnect_AddToDataDefinition(hSimConnect, 0, "PROP RPM:1", "rpm", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 11);
                            hr = SimConnect_AddToDataDefinition(hSimConnect, 0, "GENERAL ENG RPM:2", "rpm", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 12);
                            hr = SimConnect_AddToDataDefinition(hSimConnect, 0, "PROP RPM:2", "rpm", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 13);
                            hr = SimConnect_AddToDataDefinition(hSimConnect, 0, "GENERAL ENG RPM:3", "rpm", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 14);
                            hr = SimConnect_AddToDataDefinition(hSimConnect, 0, "PROP RPM:3", "rpm", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 15);
                            hr = SimConnect_AddToDataDefinition(hSimConnect, 0, "GENERAL ENG RPM:4", "rpm", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 16);
                            hr = SimConnect_AddToDataDefinition(hSimConnect, 0, "PROP RPM:4", "rpm", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 17);
                            hr = SimConnect_AddToDataDefinition(hSimConnect, 0, "TRAILING EDGE FLAPS LEFT ANGLE", "degree", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 18);
                            hr = SimConnect_AddToDataDefinition(hSimConnect, 0, "TRAILING EDGE FLAPS RIGHT ANGLE", "degree", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 19);
                            hr = SimConnect_AddToDataDefinition(hSimConnect, 0, "LEADING EDGE FLAPS LEFT ANGLE", "degree", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 20);
                            hr = SimConnect_AddToDataDefinition(hSimConnect, 0, "LEADING EDGE FLAPS RIGHT ANGLE", "degree", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 21);
                            hr = SimConnect_AddToDataDefinition(hSimConnect, 0, "GEAR TOTAL PCT EXTENDED", "percent", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 22);
                            hr = SimConnect_AddToDataDefinition(hSimConnect, 0, "INDICATED ALTITUDE", "feet", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 23);
                            hr = SimConnect_AddToDataDefinition(hSimConnect, 0, "PLANE LATITUDE", "degree", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 24);
                            hr = SimConnect_AddToDataDefinition(hSimConnect, 0, "PLANE LONGITUDE", "degree", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 25);
                            hr = SimConnect_AddToDataDefinition(hSimConnect, 0, "STALL WARNING", "bool", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 26);
                            hr = SimConnect_AddToDataDefinition(hSimConnect, 0, "OVERSPEED WARNING", "bool", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 27);
                            hr = SimConnect_AddToDataDefinition(hSimConnect, 0, "SIM ON GROUND", "bool", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 28);
                        }
                        catch (Exception ex)
                        {
                            ProjectData.SetProjectError(ex);
                            PrintMessage("AddToDataDefinition exception: " + ex.Message);
                            SimConnected = false;
                            ProjectData.ClearProjectError();
                        }
                    }
                    else
                    {
                        try
                        {
                            // A failing HRESULT makes the checked uint-to-int cast throw. The
                            // catch then clears SimConnected, which forces a reopen.
                            hr = checked((int)SimConnect_RequestDataOnSimObjectType(hSimConnect, (int)DATA_REQUEST_ID.DATA_REQUEST_POSITION, 0U, 0U, 0U));
                            IntPtr pData = IntPtr.Zero;
                            IntPtr pcbData = IntPtr.Zero;
                            // Only one message is read per pass. A nonzero result skips the parse,
                            // and the previous SimData is sent.
                            hr = SimConnect_GetNextDispatch(hSimConnect, ref pData, ref pcbData);
                            if (hr == 0)
                            {
                                SIMCONNECT_RECV simconnect_RECV = (SIMCONNECT_RECV)Marshal.PtrToStructure(pData, typeof(SIMCONNECT_RECV));
                                if ((SIMCONNECT_RECV_ID)simconnect_RECV.dwID == SIMCONNECT_RECV_ID.SIMCONNECT_RECV_ID_SIMOBJECT_DATA_BYTYPE)
                                {
                                    // Skips the 12-byte header.
                                    pData += Marshal.SizeOf(simconnect_RECV);
                                    SIMCONNECT_RECV_SIMOBJECT_DATA data = (SIMCONNECT_RECV_SIMOBJECT_DATA)Marshal.PtrToStructure(pData, typeof(SIMCONNECT_RECV_SIMOBJECT_DATA));
                                    if ((DATA_REQUEST_ID)data.dwRequestID == DATA_REQUEST_ID.DATA_REQUEST_POSITION)
                                    {
                                        // The result sits 32 - 4 = 28 bytes further on, 40 bytes
                                        // from the start of the message, at dwData, where the
                                        // first double begins.
                                        pData = pData + Marshal.SizeOf(data) - 4;
                                        // Copies 232 bytes into SimData, which replaces the
                                        // previous sample in full.
                                        SimData = (SimDataStructure)Marshal.PtrToStructure(pData, typeof(SimDataStructure));
                                    }
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            ProjectData.SetProjectError(ex);
                            PrintMessage("GetNextDispatch exception: " + ex.Message);
                            SimConnected = false;
                            ProjectData.ClearProjectError();
                            // Skips the send, so no packet goes out on a pass whose receive threw.
                            continue;
                        }
                        try
                        {
                            // Builds "S:" followed by the 29 values, each ending in ':', and
                            // closes with ":E", for example "S:2.5:-1:...:1:E". The invariant
                            // culture keeps '.' as the decimal separator whatever the machine's
                            // locale is.
                            StringBuilder stringBuilder = new StringBuilder("S:");
                            stringBuilder.Append(SimData.Pitch.ToString(CultureInfo.InvariantCulture) + ":");
                            stringBuilder.Append(SimData.Roll.ToString(CultureInfo.InvariantCulture) + ":");
                            stringBuilder.Append(SimData.Yaw.ToString(CultureInfo.InvariantCulture) + ":");
                            stringBuilder.Append(SimData.Surge.ToString(CultureInfo.InvariantCulture) + ":");
                            stringBuilder.Append(SimData.Sway.ToString(CultureInfo.InvariantCulture) + ":");
                            stringBuilder.Append(SimData.Heave.ToString(CultureInfo.InvariantCulture) + ":");
                            stringBuilder.Append(SimData.RollSpeed.ToString(CultureInfo.InvariantCulture) + ":");
                            stringBuilder.Append(SimData.PitchSpeed.ToString(CultureInfo.InvariantCulture) + ":");
                            stringBuilder.Append(SimData.YawSpeed.ToString(CultureInfo.InvariantCulture) + ":");
                            stringBuilder.Append(SimData.Speed.ToString(CultureInfo.InvariantCulture) + ":");
                            stringBuilder.Append(SimData.RPMEng1.ToString(CultureInfo.InvariantCulture) + ":");
                            stringBuilder.Append(SimData.RPMProp1.ToString(CultureInfo.InvariantCulture) + ":");
                            stringBuilder.Append(SimData.RPMEng2.ToString(CultureInfo.InvariantCulture) + ":");
                            stringBuilder.Append(SimData.RPMProp2.ToString(CultureInfo.InvariantCulture) + ":");
                            stringBuilder.Append(SimData.RPMEng3.ToString(CultureInfo.InvariantCulture) + ":");
                            stringBuilder.Append(SimData.RPMProp3.ToString(CultureInfo.InvariantCulture) + ":");
                            stringBuilder.Append(SimData.RPMEng4.ToString(CultureInfo.InvariantCulture) + ":");
                            stringBuilder.Append(SimData.RPMProp4.ToString(CultureInfo.InvariantCulture) + ":");
                            stringBuilder.Append(SimData.FlapsTrailLeft.ToString(CultureInfo.InvariantCulture) + ":");
                            stringBuilder.Append(SimData.FlapsTrailRight.ToString(CultureInfo.InvariantCulture) + ":");
                            stringBuilder.Append(SimData.FlapsLeadLeft.ToString(CultureInfo.InvariantCulture) + ":");
                            stringBuilder.Append(SimData.FlapsLeadRight.ToString(CultureInfo.InvariantCulture) + ":");
                            stringBuilder.Append(SimData.LandingGear.ToString(CultureInfo.InvariantCulture) + ":");
                            stringBuilder.Append(SimData.Altitude.ToString(CultureInfo.InvariantCulture) + ":");
                            stringBuilder.Append(SimData.Latitude.ToString(CultureInfo.InvariantCulture) + ":");
                            stringBuilder.Append(SimData.Longitude.ToString(CultureInfo.InvariantCulture) + ":");
                            stringBuilder.Append(SimData.StallWarning.ToString(CultureInfo.InvariantCulture) + ":");
                            stringBuilder.Append(SimData.OverspeedWarning.ToString(CultureInfo.InvariantCulture) + ":");
                            stringBuilder.Append(SimData.OnGround.ToString(CultureInfo.InvariantCulture) + ":E");
                            byte[] bytes = Encoding.ASCII.GetBytes(stringBuilder.ToString());
                            // With no endpoint given, the datagram goes to TargetIP:PORT as set by
                            // Connect.
                            UDPClient.Send(bytes, bytes.Length);
                            // This logs every packet, so at a PacketRate of 100 about 100 lines a
                            // second are appended to logs.txt.
                            PrintMessage("Sending packets successfully");
                        }
                        catch (Exception ex)
                        {
                            ProjectData.SetProjectError(ex);
                            PrintMessage("Send data exception: " + ex.Message);
                            // A send failure clears SimConnected but leaves UDPConnected set, so
                            // the next pass reopens SimConnect and does not reconnect UDP.
                            SimConnected = false;
                            ProjectData.ClearProjectError();
                        }
                    }
                }

                // Runs only after terminated is seen true, once the last pass has finished.
                th = null;
            });

            th.Start();
        }

        /// <summary>
        /// Does not wait for the worker. A Send made on the closed client later in the same pass
        /// throws ObjectDisposedException, which the send catch logs. Every exception in stop
        /// itself is swallowed.
        /// </summary>
        public static void stop()
        {
            terminated = true;
            try
            {
                UDPClient.Close();
                // The SimConnect connection is closed too; the next start opens a new one.
                if (hSimConnect != IntPtr.Zero)
                    SimConnect_Close(hSimConnect);
                // With the handle zeroed, the next start records IntPtr.Zero as the old handle, so
                // a CloseConnection queued from that value does nothing.
                hSimConnect = IntPtr.Zero;
            }
            catch
            {
            }
        }

        /// <summary>
        /// Closes the connection that was replaced by the latest open. It retries once a second
        /// until SimConnect_Close returns 0, with no limit on attempts.
        /// </summary>
        private static void CloseConnection(object State)
        {
            // Taken as a snapshot because a later reopen can overwrite hSimConnectOld while these
            // retries are still running.
            IntPtr SimConnectionOld = hSimConnectOld;
            while (SimConnectionOld != IntPtr.Zero)
            {
                try
                {
                    // A failing HRESULT makes the checked cast throw. The catch logs the failure
                    // and the loop tries again after the one-second sleep.
                    if (checked((int)SimConnect_Close(SimConnectionOld)) == 0)
                        break;
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    PrintMessage("Close exception: " + ex.Message);
                    ProjectData.ClearProjectError();
                }
                Thread.Sleep(1000);
            }
        }

        /// <summary>
        /// Prefixes each line with the current time formatted by the current culture. logs.txt is
        /// resolved against the current directory and is created if it does not exist.
        /// </summary>
        private static void PrintMessage(string Message)
        {
            File.AppendAllLines("logs.txt", new string[] { DateTime.Now.ToString() + " " + Message });
        }

        /// <summary>
        /// Compares the last character in binary mode and appends a backslash if it is not one:
        /// "C:\Sim" becomes "C:\Sim\", "C:\Sim\" stays unchanged, and "" becomes "\".
        /// </summary>
        private static string EnsureSlash(string MyPath)
        {
            return (Operators.CompareString(Strings.Right(MyPath, 1), "\\", false) != 0 ? (MyPath + "\\") : MyPath);
        }

        /// <summary>
        /// Every member is static, so an instance carries no state.
        /// </summary>
        public Module1()
        {
        }
    }
}
