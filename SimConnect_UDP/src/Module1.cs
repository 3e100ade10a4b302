/*
 * Bridges a running flight simulator to a UDP listener. It reads a packet rate and target address
 * from a text config file, then loops forever. Each pass polls SimConnect for one snapshot of 29
 * aircraft values and sends them as a colon-separated ASCII line to port 20778. Main and the
 * thread-pool close routine share static fields: the current and previous SimConnect handles, the
 * connection flags and the last decoded snapshot. Clearing SimConnected makes the next pass open a
 * fresh connection, queue the old handle for closing and register the data definition again; a
 * ten-second timer does this, and so do receive and send errors. Values are decoded by copying
 * native memory straight into structs, so field order is significant.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic.Devices;
using System;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Net.Sockets;
using System.Runtime.InteropServices;
using System.Threading;

namespace SimConnect_UDP
{
    internal static class Module1
    {
        const int S_OK = 0;
        /// <summary>
        /// Last result code from a SimConnect call; each call overwrites it, and only the open and
        /// dispatch results are compared with S_OK.
        /// </summary>
        public static int hr = 0;
        /// <summary>
        /// Handle of the current connection; it changes only when an open returns S_OK.
        /// </summary>
        public static IntPtr hSimConnect = IntPtr.Zero;
        /// <summary>
        /// Handle captured just before each open, so CloseConnection can release the connection
        /// being replaced; it is Zero before the first open.
        /// </summary>
        public static IntPtr hSimConnectOld = IntPtr.Zero;
        /// <summary>
        /// Definition ID that all 29 datums are added to and that every data request names.
        /// </summary>
        const int DEFINITION_1 = 0;
        const int PORT = 20778;

        /// <summary>
        /// Common header at the start of each dispatched message; its three ints make 12 bytes,
        /// which the reader skips before the message body.
        /// </summary>
        public struct SIMCONNECT_RECV
        {
            public int dwSize;
            public int dwVersion;
            public int dwID;
        }

        /// <summary>
        /// Message kinds numbered from zero in declaration order, so each member's position must
        /// match the dwID values received; only SIMCONNECT_RECV_ID_SIMOBJECT_DATA_BYTYPE, value 9,
        /// is acted on.
        /// </summary>
        public enum SIMCONNECT_RECV_ID
        {
            SIMCONNECT_RECV_ID_NULL,
            SIMCONNECT_RECV_ID_EXCEPTION,
            SIMCONNECT_RECV_ID_OPEN,
            SIMCONNECT_RECV_ID_QUIT,
            SIMCONNECT_RECV_ID_EVENT,
            SIMCONNECT_RECV_ID_EVENT_OBJECT_ADDREMOVE,
            SIMCONNECT_RECV_ID_EVENT_FILENAME,
            SIMCONNECT_RECV_ID_EVENT_FRAME,
            SIMCONNECT_RECV_ID_SIMOBJECT_DATA,
            SIMCONNECT_RECV_ID_SIMOBJECT_DATA_BYTYPE,
            SIMCONNECT_RECV_ID_WEATHER_OBSERVATION,
            SIMCONNECT_RECV_ID_CLOUD_STATE,
            SIMCONNECT_RECV_ID_ASSIGNED_OBJECT_ID,
            SIMCONNECT_RECV_ID_RESERVED_KEY,
            SIMCONNECT_RECV_ID_CUSTOM_ACTION,
            SIMCONNECT_RECV_ID_SYSTEM_STATE,
            SIMCONNECT_RECV_ID_CLIENT_DATA
        }

        /// <summary>
        /// Passed to SimConnect_AddToDataDefinition as its ordinal; every datum here uses
        /// SIMCONNECT_DATATYPE_FLOAT64, value 4.
        /// </summary>
        public enum SIMCONNECT_DATATYPE
        {
            SIMCONNECT_DATATYPE_INVALID,
            SIMCONNECT_DATATYPE_INT32,
            SIMCONNECT_DATATYPE_INT64,
            SIMCONNECT_DATATYPE_FLOAT32,
            SIMCONNECT_DATATYPE_FLOAT64,
            SIMCONNECT_DATATYPE_STRING8,
            SIMCONNECT_DATATYPE_STRING32,
            SIMCONNECT_DATATYPE_STRING64,
            SIMCONNECT_DATATYPE_STRING128,
            SIMCONNECT_DATATYPE_STRING256,
            SIMCONNECT_DATATYPE_STRING260,
            SIMCONNECT_DATATYPE_STRINGV,
            SIMCONNECT_DATATYPE_INITPOSITION,
            SIMCONNECT_DATATYPE_MARKERSTATE,
            SIMCONNECT_DATATYPE_WAYPOINT,
            SIMCONNECT_DATATYPE_LATLONALT,
            SIMCONNECT_DATATYPE_XYZ,
            SIMCONNECT_DATATYPE_MAX
        }

        /// <summary>
        /// Body that follows the header in a by-type data reply; its eight ints span 32 bytes, and
        /// dwData marks where the datum values begin, which is why the reader steps back 4 bytes
        /// after it.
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
        /// Sent as the request ID and checked on the reply; DATA_REQUEST_POSITION is 0.
        /// </summary>
        public enum DATA_REQUEST_ID
        {
            DATA_REQUEST_POSITION,
        }

        /// <summary>
        /// Twenty-nine doubles, 232 bytes, filled in one copy from the reply; field order must
        /// match datum IDs 0 to 28 in Main, and it also fixes the order of values in each UDP
        /// packet.
        /// </summary>
        public struct SimDataStructure
        {
            public double Pitch;
            public double Roll;
            public double Yaw;
            public double Surge;
            public double Sway;
            public double Heave;
            public double RollSpeed;
            public double PitchSpeed;
            public double YawSpeed;
            public double Speed;
            public double RPMEng1;
            public double RPMProp1;
            public double RPMEng2;
            public double RPMProp2;
            public double RPMEng3;
            public double RPMProp3;
            public double RPMEng4;
            public double RPMProp4;
            public double FlapsTrailLeft;
            public double FlapsTrailRight;
            public double FlapsLeadLeft;
            public double FlapsLeadRight;
            public double LandingGear;
            public double Altitude;
            public double Latitude;
            public double Longitude;
            public double StallWarning;
            public double OverspeedWarning;
            public double OnGround;
        }

        /// <summary>
        /// Starts all zero and keeps its values on passes where no data reply is decoded, so those
        /// passes resend the previous values.
        /// </summary>
        public static SimDataStructure SimData;
        public static bool SimConnected = false;
        public static string TargetIP = "127.0.0.1";
        /// <summary>
        /// Only a failing connect clears this, so after one success Connect is not called again.
        /// </summary>
        public static bool UDPConnected = false;
        /// <summary>
        /// Loop rate in Hz; each pass sleeps 1000 / PacketRate ms, so 100 gives 10 ms and 60 gives
        /// 16.67, rounded to 17.
        /// </summary>
        public static double PacketRate = 100;
        /// <summary>
        /// One client for the whole run; Connect fixes its default destination, so Send takes no
        /// address.
        /// </summary>
        public static UdpClient UDPClient = new UdpClient();
        public static string LastMessage;

        [DllImport("SimConnect.dll", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        public static extern int SimConnect_AddToDataDefinition(IntPtr hSimConnect, int DefineID, string DatumName, string UnitsName, int DatumType, float fEpsilon = 0, int DatumID = 0);

        /// <summary>
        /// Writes the new handle through the ref parameter; Main passes zeros for the window and
        /// event arguments and fetches messages by polling SimConnect_GetNextDispatch.
        /// </summary>
        [DllImport("SimConnect.dll", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        public static extern uint SimConnect_Open(ref IntPtr hSimConnect, string AppName, uint hWnd, uint UserEventWin32, uint hEventHandle, int ConfigIndex);

        [DllImport("SimConnect.dll", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        public static extern uint SimConnect_Close(IntPtr hSimConnect);

        /// <summary>
        /// Sets ppData to the next queued message and pcbData to its size; Main reads the message
        /// directly at ppData.
        /// </summary>
        [DllImport("SimConnect.dll", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        public static extern int SimConnect_GetNextDispatch(IntPtr hSimConnect, ref IntPtr ppData, ref IntPtr pcbData);

        [DllImport("SimConnect.dll", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        public static extern uint SimConnect_RequestDataOnSimObjectType(IntPtr hSimConnect, int RequestID, uint DefineID, uint dwRadiusMeters, uint ObjectType);

        /// <summary>
        /// After reading the config, each pass sleeps one tick, recycles SimConnect every ten
        /// seconds, ensures both connections, reads one message and sends one packet. A pass that
        /// opens SimConnect ends after registering the definition, so the first request comes a
        /// tick later.
        /// </summary>
        [STAThread]
        public static void Main()
        {
            Console.WriteLine("*** UDP application for SimConnect to SimTools communication ***");
            DateTime LastTime;
            TimeSpan TimeInterval;
            try
            {
                // A missing file throws when opened and is reported by the catch below, leaving
                // the default rate and address.
                string ConfigFileName = EnsureSlash(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)) + "SimTools\\MFS2020\\SimConnect_UDP_config.txt";
                using var FileReader = new Computer().FileSystem.OpenTextFileReader(ConfigFileName);
                while (FileReader.Peek() != -1)
                {
                    var ConfigText = FileReader.ReadLine();

                    // Keys must start the line exactly, case included; the length test needs a
                    // character after the key, so a bare 'PacketRate(Hz)=' is ignored.
                    if (ConfigText.Length > 15 && ConfigText.Substring(0, 15) == "PacketRate(Hz)=")
                    {
                        // A value that is not a number throws, ending the read at this line while
                        // keeping anything set earlier.
                        double PotentialPacketRate = Conversions.ToDouble(ConfigText.Substring(15));
                        // Zero and negative rates are ignored, so the sleep below never divides by
                        // zero.
                        if (PotentialPacketRate > 0.0)
                        {
                            PacketRate = PotentialPacketRate;
                        }
                    }

                    if (ConfigText.Length > 9 && ConfigText.Substring(0, 9) == "TargetIP=")
                    {
                        // Everything after the equals sign is taken as is, trailing spaces
                        // included.
                        TargetIP = ConfigText.Substring(9);
                    }
                }
            }
            catch (Exception ex)
            {
                PrintMessage("Read config exception: " + ex.Message);
            }
            PrintMessage("Packet rate is " + Conversions.ToString(PacketRate) + " Hz");
            PrintMessage("Target IP address is " + TargetIP);
            LastTime = DateAndTime.Now;

            while (true)
            {
                Thread.Sleep(checked((int)Math.Round(1000.0 / PacketRate)));
                TimeInterval = DateAndTime.Now.Subtract(LastTime);
                // Drops and reopens SimConnect on this same pass, then restarts the timer; at 100
                // Hz that is at most about once per thousand passes.
                if (TimeInterval.TotalSeconds > 10)
                {
                    SimConnected = false;
                    LastTime = DateAndTime.Now;
                }
                // On failure the pass is skipped and the next tick tries again.
                if (!UDPConnected)
                {
                    try
                    {
                        UDPClient.Connect(TargetIP, PORT);
                        UDPConnected = true;
                    }
                    catch (Exception ex)
                    {
                        PrintMessage("Connect exception: " + ex.Message);
                        UDPConnected = false;
                        continue;
                    }
                }

                if (!SimConnected)
                {
                    try
                    {
                        // Saved before the open so the close queued below releases the handle this
                        // open replaces.
                        hSimConnectOld = hSimConnect;
                        // The handle is pointer-sized, and it replaces the stored one only once
                        // the open has succeeded.
                        IntPtr hSimConnectNew = hSimConnect;
                        uint hrUint = SimConnect_Open(ref hSimConnectNew, "SimConnect_UDP", 0, 0, 0, -1);
                        // Any return above int.MaxValue, which covers HRESULT failure codes with
                        // the high bit set, makes this checked cast throw, so such failures reach
                        // the catch below.
                        hr = checked((int)hrUint);
                        // Any other non-throwing result leaves the handle and SimConnected
                        // unchanged.
                        if (hr == S_OK)
                        {
                            hSimConnect = hSimConnectNew;
                            SimConnected = true;
                        }
                    }
                    catch (Exception ex)
                    {
                        PrintMessage("Open exception: " + ex.Message);
                        SimConnected = false;
                        continue;
                    }
                    // Closing on a pool thread keeps retries from stalling the loop; on the first
                    // open the saved handle is Zero and nothing is closed.
                    ThreadPool.QueueUserWorkItem(CloseConnection);
                    try
                    {
                        // Registers datum IDs 0 to 28 under DEFINITION_1, all as 8-byte doubles;
                        // adding, removing or reordering a line needs the same change in
                        // SimDataStructure and in the packet builder, since the reply is copied
                        // into the struct as one block.
                        hr = SimConnect_AddToDataDefinition(hSimConnect, DEFINITION_1, "PLANE PITCH DEGREES", "degree", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 0);
                        hr = SimConnect_AddToDataDefinition(hSimConnect, DEFINITION_1, "PLANE BANK DEGREES", "degree", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 1);
                        hr = SimConnect_AddToDataDefinition(hSimConnect, DEFINITION_1, "PLANE HEADING DEGREES TRUE", "degree", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 2);
                        hr = SimConnect_AddToDataDefinition(hSimConnect, DEFINITION_1, "ACCELERATION BODY Z", "gforce", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 3);
                        hr = SimConnect_AddToDataDefinition(hSimConnect, DEFINITION_1, "ACCELERATION BODY X", "gforce", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 4);
                        hr = SimConnect_AddToDataDefinition(hSimConnect, DEFINITION_1, "ACCELERATION BODY Y", "gforce", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 5);
                        hr = SimConnect_AddToDataDefinition(hSimConnect, DEFINITION_1, "ROTATION VELOCITY BODY Z", "degree per second", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 6);
                        hr = SimConnect_AddToDataDefinition(hSimConnect, DEFINITION_1, "ROTATION VELOCITY BODY X", "degree per second", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 7);
                        hr = SimConnect_AddToDataDefinition(hSimConnect, DEFINITION_1, "ROTATION VELOCITY BODY Y", "degree per second", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 8);
                        hr = SimConnect_AddToDataDefinition(hSimConnect, DEFINITION_1, "TOTAL WORLD VELOCITY", "knots", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 9);
                        hr = SimConnect_AddToDataDefinition(hSimConnect, DEFINITION_1, "GENERAL ENG RPM:1", "rpm", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 10);
                        hr = SimConnect_AddToDataDefinition(hSimConnect, DEFINITION_1, "PROP RPM:1", "rpm", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 11);
                        hr = SimConnect_AddToDataDefinition(hSimConnect, DEFINITION_1, "GENERAL ENG RPM:2", "rpm", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 12);
                        hr = SimConnect_AddToDataDefinition(hSimConnect, DEFINITION_1, "PROP RPM:2", "rpm", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 13);
                        hr = SimConnect_AddToDataDefinition(hSimConnect, DEFINITION_1, "GENERAL ENG RPM:3", "rpm", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 14);
                        hr = SimConnect_AddToDataDefinition(hSimConnect, DEFINITION_1, "PROP RPM:3", "rpm", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 15);
                        hr = SimConnect_AddToDataDefinition(hSimConnect, DEFINITION_1, "GENERAL ENG RPM:4", "rpm", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 16);
                        hr = SimConnect_AddToDataDefinition(hSimConnect, DEFINITION_1, "PROP RPM:4", "rpm", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 17);
                        hr = SimConnect_AddToDataDefinition(hSimConnect, DEFINITION_1, "TRAILING EDGE FLAPS LEFT ANGLE", "degree", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 18);
                        hr = SimConnect_AddToDataDefinition(hSimConnect, DEFINITION_1, "TRAILING EDGE FLAPS RIGHT ANGLE", "degree", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 19);
                        hr = SimConnect_AddToDataDefinition(hSimConnect, DEFINITION_1, "LEADING EDGE FLAPS LEFT ANGLE", "degree", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 20);
                        hr = SimConnect_AddToDataDefinition(hSimConnect, DEFINITION_1, "LEADING EDGE FLAPS RIGHT ANGLE", "degree", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 21);
                        hr = SimConnect_AddToDataDefinition(hSimConnect, DEFINITION_1, "GEAR TOTAL PCT EXTENDED", "percent", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 22);
                        hr = SimConnect_AddToDataDefinition(hSimConnect, DEFINITION_1, "INDICATED ALTITUDE", "feet", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 23);
                        hr = SimConnect_AddToDataDefinition(hSimConnect, DEFINITION_1, "PLANE LATITUDE", "degree", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 24);
                        hr = SimConnect_AddToDataDefinition(hSimConnect, DEFINITION_1, "PLANE LONGITUDE", "degree", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 25);
                        hr = SimConnect_AddToDataDefinition(hSimConnect, DEFINITION_1, "STALL WARNING", "bool", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 26);
                        hr = SimConnect_AddToDataDefinition(hSimConnect, DEFINITION_1, "OVERSPEED WARNING", "bool", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 27);
                        hr = SimConnect_AddToDataDefinition(hSimConnect, DEFINITION_1, "SIM ON GROUND", "bool", (int)SIMCONNECT_DATATYPE.SIMCONNECT_DATATYPE_FLOAT64, 0.0f, 28);
                        // Ends the pass once the definition is registered; the first data request
                        // happens on the next tick.
                        continue;
                    }
                    catch (Exception ex)
                    {
                        PrintMessage("AddToDataDefinition exception: " + ex.Message);
                        SimConnected = false;
                        continue;
                    }
                }

                try
                {
                    // A request goes out every pass but only one queued message is read, and it
                    // may be of another kind or answer an earlier request.
                    hr = checked((int)SimConnect_RequestDataOnSimObjectType(hSimConnect, (int)DATA_REQUEST_ID.DATA_REQUEST_POSITION, DEFINITION_1, 0, 0));
                    IntPtr pData = new IntPtr();
                    IntPtr pcbData = new IntPtr();
                    // Any non-zero result skips decoding, and the previous SimData is sent again.
                    hr = SimConnect_GetNextDispatch(hSimConnect, ref pData, ref pcbData);
                    if (hr == S_OK)
                    {
                        // The ?? fallback turns a null result into an all-zero header, whose dwID
                        // of 0 matches nothing handled here.
                        var data_recv = (SIMCONNECT_RECV)(Marshal.PtrToStructure(pData, typeof(SIMCONNECT_RECV)) ?? new SIMCONNECT_RECV());
                        if ((SIMCONNECT_RECV_ID)data_recv.dwID == SIMCONNECT_RECV_ID.SIMCONNECT_RECV_ID_SIMOBJECT_DATA_BYTYPE)
                        {
                            // Skips the 12-byte header so pData points at the body.
                            pData += Marshal.SizeOf(data_recv);
                            var simObjectData = (SIMCONNECT_RECV_SIMOBJECT_DATA)(Marshal.PtrToStructure(pData, typeof(SIMCONNECT_RECV_SIMOBJECT_DATA)) ?? new SIMCONNECT_RECV_SIMOBJECT_DATA());
                            if ((DATA_REQUEST_ID)simObjectData.dwRequestID == DATA_REQUEST_ID.DATA_REQUEST_POSITION)
                            {
                                // Advances 32 - 4 = 28 bytes onto dwData, the first datum, so the
                                // values start 40 bytes into the message.
                                pData += Marshal.SizeOf(simObjectData) - 4;
                                // Replaces the whole snapshot with 232 bytes, one double per datum
                                // in definition order.
                                SimData = (SimDataStructure)(Marshal.PtrToStructure(pData, typeof(SimDataStructure)) ?? new SimDataStructure());
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    PrintMessage("GetNextDispatch exception: " + ex.Message);
                    // Any request or decode exception forces a reopen on the next pass.
                    SimConnected = false;
                    continue;
                }

                try
                {
                    // Packet is 'S:', the 29 values in SimDataStructure order separated by colons,
                    // then ':E'; pitch 1.5 and roll -2 begin it as 'S:1.5:-2:'.
                    var UDPData = new StringBuilder("S:");
                    // Invariant culture keeps '.' as the decimal separator whatever the system
                    // locale.
                    UDPData.Append(SimData.Pitch.ToString(CultureInfo.InvariantCulture) + ":");
                    UDPData.Append(SimData.Roll.ToString(CultureInfo.InvariantCulture) + ":");
                    UDPData.Append(SimData.Yaw.ToString(CultureInfo.InvariantCulture) + ":");
                    UDPData.Append(SimData.Surge.ToString(CultureInfo.InvariantCulture) + ":");
                    UDPData.Append(SimData.Sway.ToString(CultureInfo.InvariantCulture) + ":");
                    UDPData.Append(SimData.Heave.ToString(CultureInfo.InvariantCulture) + ":");
                    UDPData.Append(SimData.RollSpeed.ToString(CultureInfo.InvariantCulture) + ":");
                    UDPData.Append(SimData.PitchSpeed.ToString(CultureInfo.InvariantCulture) + ":");
                    UDPData.Append(SimData.YawSpeed.ToString(CultureInfo.InvariantCulture) + ":");
                    UDPData.Append(SimData.Speed.ToString(CultureInfo.InvariantCulture) + ":");
                    UDPData.Append(SimData.RPMEng1.ToString(CultureInfo.InvariantCulture) + ":");
                    UDPData.Append(SimData.RPMProp1.ToString(CultureInfo.InvariantCulture) + ":");
                    UDPData.Append(SimData.RPMEng2.ToString(CultureInfo.InvariantCulture) + ":");
                    UDPData.Append(SimData.RPMProp2.ToString(CultureInfo.InvariantCulture) + ":");
                    UDPData.Append(SimData.RPMEng3.ToString(CultureInfo.InvariantCulture) + ":");
                    UDPData.Append(SimData.RPMProp3.ToString(CultureInfo.InvariantCulture) + ":");
                    UDPData.Append(SimData.RPMEng4.ToString(CultureInfo.InvariantCulture) + ":");
                    UDPData.Append(SimData.RPMProp4.ToString(CultureInfo.InvariantCulture) + ":");
                    UDPData.Append(SimData.FlapsTrailLeft.ToString(CultureInfo.InvariantCulture) + ":");
                    UDPData.Append(SimData.FlapsTrailRight.ToString(CultureInfo.InvariantCulture) + ":");
                    UDPData.Append(SimData.FlapsLeadLeft.ToString(CultureInfo.InvariantCulture) + ":");
                    UDPData.Append(SimData.FlapsLeadRight.ToString(CultureInfo.InvariantCulture) + ":");
                    UDPData.Append(SimData.LandingGear.ToString(CultureInfo.InvariantCulture) + ":");
                    UDPData.Append(SimData.Altitude.ToString(CultureInfo.InvariantCulture) + ":");
                    UDPData.Append(SimData.Latitude.ToString(CultureInfo.InvariantCulture) + ":");
                    UDPData.Append(SimData.Longitude.ToString(CultureInfo.InvariantCulture) + ":");
                    UDPData.Append(SimData.StallWarning.ToString(CultureInfo.InvariantCulture) + ":");
                    UDPData.Append(SimData.OverspeedWarning.ToString(CultureInfo.InvariantCulture) + ":");
                    UDPData.Append(SimData.OnGround.ToString(CultureInfo.InvariantCulture) + ":E");
                    byte[] UDPBytes = Encoding.ASCII.GetBytes(UDPData.ToString());
                    UDPClient.Send(UDPBytes, UDPBytes.Length);
                    // PrintMessage drops repeats, so this line appears once per run of successful
                    // sends.
                    PrintMessage("Sending packets successfully");
                }
                catch (Exception EX)
                {
                    PrintMessage("Send data exception: " + EX.Message);
                    // Clears SimConnected, not UDPConnected, so the next pass reopens SimConnect
                    // but keeps the UDP endpoint.
                    SimConnected = false;
                }
            }
        }

        /// <summary>
        /// Reads hSimConnectOld when it starts and retries once a second until SimConnect_Close
        /// returns S_OK; a Zero handle skips the loop.
        /// </summary>
        private static void CloseConnection(object State)
        {
            IntPtr SimConnectionOld = hSimConnectOld;
            while (SimConnectionOld != IntPtr.Zero)
            {
                try
                {
                    // A return above int.MaxValue throws in the checked cast and is reported and
                    // retried like any other failure.
                    if (checked((int)SimConnect_Close(SimConnectionOld)) == S_OK)
                        break;
                }
                catch (Exception EX)
                {
                    PrintMessage("Close exception: " + EX.Message);
                }
                Thread.Sleep(1000);
            }
        }

        /// <summary>
        /// Prefixes the time of day and drops a message equal to the one printed just before, so a
        /// repeating error shows once until the text changes.
        /// </summary>
        private static void PrintMessage(string Message)
        {
            if (Message != LastMessage)
            {
                Console.WriteLine(Conversions.ToString(DateAndTime.TimeOfDay) + ": " + Message);
                LastMessage = Message;
            }
        }

        /// <summary>
        /// A path ending in 'Local' becomes 'Local\', one already ending in a backslash is returned
        /// unchanged, and an empty string becomes a lone backslash.
        /// </summary>
        private static string EnsureSlash(string MyPath)
        {
            if (Strings.Right(MyPath, 1) == "\\")
            {
                return MyPath;
            }
            else
            {
                return MyPath + "\\";
            }
        }
    }
}
