/*
 * Turns game telemetry into fixed-layout text frames and streams them to a motion controller over
 * a serial port, and also finds which COM ports belong to given USB VID/PID pairs. The constructor
 * probes the port and starts a worker thread. That thread parses the configured frame template
 * once, then on each pass reads the telemetry, runs it through two axis-assignment sets (A and B),
 * and patches the motor values into the template. It writes the frame and sleeps. SetGame loads
 * per-game axis settings and switches between live output and a ramp-down to zero, which the
 * worker ends by closing the port. The static helpers walk the Windows device registry and send an
 * "INF" probe to ports to read a device serial, which they cache.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO.Ports;
using System.Windows.Forms;
using System.Threading;

namespace GameEngine
{
    /// <summary>
    /// Holds one serial link to a controller. The worker thread and the public methods share the
    /// axis fields and mode flags without locks, except for sData.
    /// </summary>
    public class SerialInterface
    {
        /// <summary>
        /// Port number, line settings, frame template and send interval for this link. The worker
        /// thread reads it on every pass.
        /// </summary>
        public InterfaceSerialData interfaceSerialData = null;
        /// <summary>
        /// Source of the Pitch, Roll, Yaw, Surge, Sway, Heave, Extra1-3 and Wind values that the
        /// worker reads each frame.
        /// </summary>
        GameTelemetry gameTelemetry = null;
        /// <summary>
        /// Last game passed to SetGame. A later SetGame call with an empty name reuses it.
        /// </summary>
        string gameName;
        /// <summary>
        /// When false, the worker skips ProcessingData for assignment set A. GetAxis values are
        /// still read from set A. The constructor sets it true and SetGame overwrites it on each
        /// start.
        /// </summary>
        public bool A
        {
            get;
            set;
        }
        /// <summary>
        /// Same gate as A, for assignment set B.
        /// </summary>
        public bool B
        {
            get;
            set;
        }
        /// <summary>
        /// Assignment set A gets the game axes with AxisIndex 0 and feeds the motor tags ending in
        /// "a". Set B below gets AxisIndex 1 and feeds the "b" tags.
        /// </summary>
        AxisAssignments axisAssignmentsA = new AxisAssignments(true);
        AxisAssignments axisAssignmentsB = new AxisAssignments(false);

        /// <summary>
        /// The worker writes this through sData once per frame, holding the ASCII text of the frame
        /// it is about to send.
        /// </summary>
        string sdata; // Объявите переменную для хранения потокобезопасной копии данных
        ComPort comPort = new ComPort();
        /// <summary>
        /// terminated ends the worker loop and is set only by Free. stopPlatformMode makes the
        /// worker ramp the axes to zero and then close the port. stop is set once that ramp has
        /// finished.
        /// </summary>
        bool terminated = false; bool stop = false; bool stopPlatformMode = false;
        /// <summary>
        /// Appended to "interface" to name the log channel that each sent frame is logged under.
        /// </summary>
        int interfaceNumber = 0;
        /// <summary>
        /// Last value sent for each motor in set A. These values persist between frames so that a
        /// ramp-down starts from the current position, not from zero.
        /// </summary>
        double lastAxis1a = 0; double lastAxis2a = 0; double lastAxis3a = 0; double lastAxis4a = 0; double lastAxis5a = 0; double lastAxis6a = 0; double lastAxis7a = 0; double lastAxis8a = 0; double lastAxis9a = 0;
        /// <summary>
        /// Last value sent for each motor in set B. These are ramped and zeroed in the same way as
        /// the set A fields.
        /// </summary>
        double lastAxis1b = 0; double lastAxis2b = 0; double lastAxis3b = 0; double lastAxis4b = 0; double lastAxis5b = 0; double lastAxis6b = 0; double lastAxis7b = 0; double lastAxis8b = 0; double lastAxis9b = 0;

        /// <summary>
        /// Opens the port once and closes it again (closeAfterOpen is true), which sets
        /// wasComPortOpened. Then it starts the worker thread. The port stays closed until SetGame
        /// starts a game.
        /// </summary>
        public SerialInterface(InterfaceSerialData interfaceSerialData, GameTelemetry gameTelemetry, int interfaceNumber)
        {
            // Both assignment sets start enabled, so the worker processes both until SetGame says
            // otherwise.
            A = true; B = true;
            this.interfaceNumber = interfaceNumber;
            this.interfaceSerialData = interfaceSerialData;
            this.gameTelemetry = gameTelemetry;
            startComPort(true);
            Start();
        }
        public bool isComPortOpened()
        {
            return comPort.isOpen();
        }
        /// <summary>
        /// Set only by a successful startComPort and cleared at the start of every attempt. It
        /// reports the result of the most recent open, not whether the port is open now.
        /// </summary>
        bool wasComPortOpened=false;
        public bool isComPortWasOpened()
        {
            return wasComPortOpened;
        }

        /// <summary>
        /// Text of the most recent frame. The lock on this instance lets other threads read it
        /// while the worker replaces it every frame.
        /// </summary>
        public string sData
        {   
            get
            {
                // Используйте блокировку для потокобезопасного доступа к переменной sdata
                lock (this)
                {
                    return sdata;
                }
            }
            set
            {
                // Используйте блокировку для потокобезопасного доступа к переменной sdata
                lock (this)
                {
                    sdata = value;
                }
            }
        }

        /// <summary>
        /// Opens the configured port and, if closeAfterOpen is set, closes it straight away as a
        /// probe. It returns true only when the open succeeded. A zero result from
        /// ComPort.StartComPort logs an error and shows a message box unless showError is false.
        /// Any exception, such as a non-numeric port or speed string, is logged and returns false
        /// without a message box.
        /// </summary>
        public bool startComPort(bool closeAfterOpen, bool showError = true)
        {
            // Cleared first so that every failure path below leaves it false.
            wasComPortOpened = false;
            try
            {
                // Any stopBits text other than "1", "1,5" or "2" leaves StopBits.None. Note that
                // the one-and-a-half value is matched with a comma.
                StopBits st = StopBits.None;
                if (interfaceSerialData.stopBits == "1") st = StopBits.One;
                if (interfaceSerialData.stopBits == "1,5") st = StopBits.OnePointFive;
                if (interfaceSerialData.stopBits == "2") st = StopBits.Two;

                MLog.Log("Opening comport "+ interfaceSerialData.comPort, MLog.LogType.INFO);
                // Port, speed and data bits are stored as strings and converted here. For example,
                // comPort "3" opens port number 3.
                var openResult = comPort.StartComPort(Convert.ToInt32(interfaceSerialData.comPort), Convert.ToInt32(interfaceSerialData.bitsPerSec), Convert.ToInt32(interfaceSerialData.dataBits), st);
                // Waits half a second after every open attempt, before the result is checked, so a
                // failed open still costs the delay.
                System.Threading.Thread.Sleep(500);
                if (openResult == 0)
                {
                    MLog.Log("Opening comport_error ", MLog.LogType.ERROR);
                    if (showError) MessageBox.Show(Settings.language.errorComPort + interfaceSerialData.comPort, "2DOF Center");
                    return false;
                }
                // The constructor passes true here, only to verify the port. SetGame passes false
                // to keep the port open for the worker's frames.
                if (closeAfterOpen)
                {
                    MLog.Log("Closing comport", MLog.LogType.INFO);
                    comPort.StopComPort();
                }
            }
            catch (Exception ex)
            {
                MLog.Log("Comport_error " + ex.Message, MLog.LogType.ERROR);
                return false;
            }
            // Reached only when the open returned non-zero and no exception was thrown.
            wasComPortOpened = true;
            return true;
        }

        public void stopComPort()
        {
            MLog.Log("Closing comport", MLog.LogType.INFO);
            comPort.StopComPort();
        }

        /// <summary>
        /// Time of the last telemetry change seen by DetectPauseGame. The default value means it
        /// has not been set yet.
        /// </summary>
        DateTime lastChangeTime = default(DateTime); 
        /// <summary>
        /// When true, the worker stops taking new axis values and runs the same zeroing branch that
        /// is used while stopping.
        /// </summary>
        bool gamePaused = false;
        /// <summary>
        /// Previous telemetry values that DetectPauseGame compares against to notice changes.
        /// </summary>
        double lastPitch = 0; double lastRoll = 0;double lastYaw = 0; double lastSurge = 0; double lastSway = 0; 
        /// <summary>
        /// Starting a game opens the port and reloads both assignment sets from Settings for that
        /// game. Stopping a game sets stopPlatformMode and calls Stop on both sets, then returns
        /// before any settings are loaded. The worker then ramps the motors to zero and closes the
        /// port itself.
        /// </summary>
        public void SetGame(string gameName, bool started, bool A = true, bool B = true)
        {
            MLog.Log("Serial_SetGame " + gameName + " " + started.ToString(), MLog.LogType.INFO);
            if (started)
            {
                // These parameters shadow the properties, so this.A and this.B are needed to store
                // the caller's choice.
                this.A = A; this.B = B;
                stop = false;
                // While a previous ramp-down is still running, stopPlatformMode is true and the
                // worker has not closed the port yet. In that case the port is not opened again.
                // Clearing the flag below cancels the ramp, and live output resumes on the same
                // open port.
                if (!stopPlatformMode)
                {
                    // Opens the port and leaves it open. The return value is ignored, so a failed
                    // open leaves the worker writing to a closed port, and its writes are caught
                    // silently.
                    startComPort(false);
                }
                stopPlatformMode = false;
                gamePaused = false;
            }
            else
            {
                // The worker sees this on its next pass and begins zeroing the motor values
                // instead of reading new ones.
                stopPlatformMode = true;
                axisAssignmentsA.Stop();
                axisAssignmentsB.Stop();
                return;
            }

            
            // An empty name means the same game again. For example, SetGame("", true) restarts the
            // last game with its stored settings.
            if (gameName == "") gameName = this.gameName;
            // Primary and secondary DOF lists for each assignment set, selected by game name and
            // AxisIndex (0 for A, 1 for B).
            AxisDofData[] axesA = Settings.gameAxes.Where(x => x.gameName == gameName && x.AxisIndex==0).ToArray();
            AxisDofData[] axesB = Settings.gameAxes.Where(x => x.gameName == gameName && x.AxisIndex == 1).ToArray();
            AxisDofData[] axes2A = Settings.gameAxes2.Where(x => x.gameName == gameName && x.AxisIndex == 0).ToArray();
            AxisDofData[] axes2B = Settings.gameAxes2.Where(x => x.gameName == gameName && x.AxisIndex == 1).ToArray();
            // Per-game data for each set. Its windProc value is passed to SetAxisDofs below.
            AxisGameData gameDataA = Settings.gameDatas.Find(x => x.gameName == gameName && x.AxisIndex == 0);
            AxisGameData gameDataB = Settings.gameDatas.Find(x => x.gameName == gameName && x.AxisIndex == 1);
            this.gameName = gameName;

            // Every limit defaults to 0 when Settings.gameSettings has no entry for this game.
            double minRoll = 0; double maxRoll = 0; double minPitch = 0; double maxPitch = 0; double maxYaw = 0; double minYaw = 0; double maxHeave=0;double minHeave = 0; double maxSurge = 0; double minSurge = 0; double maxSway = 0; double minSway = 0; double maxextra1 = 0; double maxextra2 = 0; double maxextra3 = 0;
            double minextra1 = 0; double minextra2 = 0; double minextra3 = 0;

            // Uses the first matching entry only.
            foreach (var w in Settings.gameSettings)
                if (w.gameName == this.gameName)
                {
                    minRoll = w.minRoll; maxRoll = w.maxRoll; minPitch = w.minPitch; maxPitch = w.maxPitch; maxYaw = w.maxYaw; minYaw = w.minYaw;minHeave = w.minHeave; maxHeave = w.maxHeave; maxSurge = w.maxSurge; minSurge = w.minSurge; maxSway = w.maxSway; minSway = w.minSway;
                    maxextra1 = w.maxExtra1; maxextra2 = w.maxExtra2; maxextra3 = w.maxExtra3; minextra1 = w.minExtra1; minextra2 = w.minExtra2; minextra3 = w.minExtra3;
                    break;
                }

      
            // Hands the DOF lists and the shared limits to set A. The wind coefficient comes from
            // windCoefAlwaysValue when windConst is on and from windCoefValue when it is off, and
            // the 1 or 0 passes the same choice as a number.
            axisAssignmentsA.SetAxisDofs(axesA, axes2A, 
                minPitch, maxPitch, minRoll, maxRoll, minYaw, maxYaw, minSurge , maxSurge , minSway , maxSway , minHeave , maxHeave ,
                minextra1 , maxextra1 , minextra2 , maxextra2 , minextra3 , maxextra3, 
                gameDataA.windProc , Settings.windConst? Settings.windCoefAlwaysValue: Settings.windCoefValue, Settings.windConst?1:0 , Settings.windPorog);

            // Set B gets the same limits and wind settings as set A, and only its own DOF lists
            // and windProc differ.
            axisAssignmentsB.SetAxisDofs(axesB, axes2B, 
                minPitch, maxPitch, minRoll, maxRoll, minYaw, maxYaw, minSurge, maxSurge, minSway, maxSway, minHeave, maxHeave,
                minextra1, maxextra1, minextra2, maxextra2, minextra3, maxextra3, 
                gameDataB.windProc, Settings.windConst ? Settings.windCoefAlwaysValue : Settings.windCoefValue, Settings.windConst ? 1 : 0, Settings.windPorog);
           
        }
        //<Motor1a>2</Motor1a>!!!
        private void getInterfaceAxisIndex(int[] indAxis, ref string interfaceData)
        {
            // Slots 0-7 hold the positions of Motor1a-8a, 8-15 hold Motor1b-8b, 16 holds Motor9a
            // and 17 holds Motor9b. A value of -1 means that tag is absent from the template, and
            // the worker skips the slot.
            for (int q = 0; q < 18; q++) indAxis[q] = -1;
            // Edits interfaceData while scanning it. Each recorded index is a position in the
            // shortened string, which is the same string the worker later encodes to bytes, so the
            // indices line up with the frame.
            for (int i = 0; i < interfaceData.Length; i++)
                if (interfaceData[i] == '<')
                {
                    // A '<' within the last eight characters makes Substring throw. The empty
                    // catch skips that position.
                    try{
                    // Every check looks at the same 9-character window, which is exactly the
                    // length of an opening tag such as "<Motor1a>". A closing tag such as
                    // "</Motor1a>" never matches because of the slash.
                    var Motor1a = interfaceData.Substring(i, 9).Contains("<Motor1a>");
                    var Motor2a = interfaceData.Substring(i, 9).Contains("<Motor2a>");
                    var Motor3a = interfaceData.Substring(i, 9).Contains("<Motor3a>");
                    var Motor4a = interfaceData.Substring(i, 9).Contains("<Motor4a>");
                    var Motor5a = interfaceData.Substring(i, 9).Contains("<Motor5a>");
                    var Motor6a = interfaceData.Substring(i, 9).Contains("<Motor6a>");
                    var Motor7a = interfaceData.Substring(i, 9).Contains("<Motor7a>");
                    var Motor8a = interfaceData.Substring(i, 9).Contains("<Motor8a>");
                    var Motor9a = interfaceData.Substring(i, 9).Contains("<Motor9a>");
                    var Motor1b = interfaceData.Substring(i, 9).Contains("<Motor1b>");
                    var Motor2b = interfaceData.Substring(i, 9).Contains("<Motor2b>");
                    var Motor3b = interfaceData.Substring(i, 9).Contains("<Motor3b>");
                    var Motor4b = interfaceData.Substring(i, 9).Contains("<Motor4b>");
                    var Motor5b = interfaceData.Substring(i, 9).Contains("<Motor5b>");
                    var Motor6b = interfaceData.Substring(i, 9).Contains("<Motor6b>");
                    var Motor7b = interfaceData.Substring(i, 9).Contains("<Motor7b>");
                    var Motor8b = interfaceData.Substring(i, 9).Contains("<Motor8b>");
                    var Motor9b = interfaceData.Substring(i, 9).Contains("<Motor9b>");
                    // When a tag appears more than once, the slot keeps the position of the last
                    // occurrence.
                    if (Motor1a) indAxis[0] = i;
                    if (Motor2a) indAxis[1] = i;
                    if (Motor3a) indAxis[2] = i;
                    if (Motor4a) indAxis[3] = i;
                    if (Motor5a) indAxis[4] = i;
                    if (Motor6a) indAxis[5] = i;
                    if (Motor7a) indAxis[6] = i;
                    if (Motor8a) indAxis[7] = i;
                    if (Motor1b) indAxis[8] = i;
                    if (Motor2b) indAxis[9] = i;
                    if (Motor3b) indAxis[10] = i;
                    if (Motor4b) indAxis[11] = i;
                    if (Motor5b) indAxis[12] = i;
                    if (Motor6b) indAxis[13] = i;
                    if (Motor7b) indAxis[14] = i;
                    if (Motor8b) indAxis[15] = i;
                    // Motor9a and Motor9b are stored after all the two-digit motors, in slots 16
                    // and 17.
                    if (Motor9a) indAxis[16] = i;
                    if (Motor9b) indAxis[17] = i;
                    // Shrinks a two-digit tag to a 2-character placeholder. For example,
                    // "<Motor1a>" becomes "<M" at the same index, and the worker overwrites it
                    // each frame with two hex digits.
                    if (Motor1a | Motor2a | Motor3a | Motor4a | Motor5a | Motor6a | Motor7a | Motor8a | Motor1b | Motor2b | Motor3b | Motor4b | Motor5b | Motor6b | Motor7b | Motor8b)
                        interfaceData = interfaceData.Remove(i + 2, 7);
                    else
                    if (Motor9a | Motor9b)
                        interfaceData = interfaceData.Remove(i + 3, 6);
                    }
                    catch { }
                }
        }


        /// <summary>
        /// Two uppercase hex digits as ASCII. For example, 127 gives "7F" (bytes 0x37, 0x46) and
        /// 254 gives "FE".
        /// </summary>
        private byte[] getHexBytes(byte value)
        {
            return Encoding.ASCII.GetBytes(value.ToString("X2"));
        }

        /// <summary>
        /// Three zero-padded decimal digits as ASCII, for the Motor9 placeholders. For example, 42
        /// gives "042", and 1500 is clamped to "999".
        /// </summary>
        private byte[] getDecimalBytes(int value)
        {
            if (value > 999) value = 999;
            return Encoding.ASCII.GetBytes(value.ToString("000"));
        }
        /// <summary>
        /// Flags a pause when any of the five telemetry values is non-zero but none of them has
        /// changed for more than three seconds. For example, if Pitch stays frozen at 0.2 for 3.1
        /// s, gamePaused becomes true. All-zero telemetry, or any change, clears the flag.
        /// </summary>
        private void DetectPauseGame(double Pitch, double Roll, double Yaw, double Sway, double Surge)
        {
            // Values are compared exactly, so even the smallest change resets the three-second
            // timer.
            if (Pitch != lastPitch || Roll != lastRoll || Yaw != lastYaw || Surge!=lastSurge || Sway!= lastSway)
                lastChangeTime = DateTime.Now;
            if ((Pitch != 0 || Roll != 0 || Yaw != 0 || Sway != 0 || Surge != 0) && (DateTime.Now - lastChangeTime).TotalSeconds > 3)
            {
                if (!gamePaused) gamePaused = true;
            }
            else
            {
                if (gamePaused) gamePaused = false;
            }
            // Stores this call's values as the baseline for the next comparison.
            lastPitch = Pitch; lastRoll = Roll; lastYaw = Yaw; lastSurge = Surge; lastSway = Sway;
        }
        /// <summary>
        /// Starts the worker thread, which runs until Free sets terminated. Each pass reads
        /// telemetry, updates the motor values (live, held or ramped), patches the template bytes,
        /// logs and writes the frame, and then sleeps for interfaceData_msec.
        /// </summary>
        public void Start()
        {
            Thread tr = new Thread(
            () =>
                {
                    // The template is parsed once, before the loop. Later changes to
                    // interfaceSerialData.interfaceData do not reach a running worker.
                    int[] indAxis = new int[18];
                    string interfaceData = interfaceSerialData.interfaceData;
                    getInterfaceAxisIndex(indAxis, ref interfaceData);
                    // Built once and reused. Each frame overwrites only the placeholder bytes, so
                    // the rest of the template is sent unchanged every time.
                    byte[] dataToController = Encoding.ASCII.GetBytes(interfaceData);
                    // Per-motor flags that GetAxisN sets through ref. A set flag sends the value
                    // as a raw byte instead of scaling it, and makes the ramp-down drop that motor
                    // straight to zero. They keep their last value while new axis values are not
                    // being read.
                    bool A1 = false; bool A2 = false; bool A3 = false; bool A4 = false; bool A5 = false; bool A6 = false; bool A7 = false; bool A8 = false;
                    bool B1 = false; bool B2 = false; bool B3 = false; bool B4 = false; bool B5 = false; bool B6 = false; bool B7 = false; bool B8 = false;
                    // terminated is read without a lock. The loop finishes its current pass before
                    // it sees the change.
                    while (!terminated)
                    {
                        
                        // Reads one snapshot of the telemetry per frame, so both assignment sets
                        // get the same inputs.
                        double Pitch = gameTelemetry.Pitch;
                        double Roll = gameTelemetry.Roll;
                        double Yaw = gameTelemetry.Yaw;
                        double Surge = gameTelemetry.Surge;
                        double Sway = gameTelemetry.Sway;
                        double Heave = gameTelemetry.Heave;
                        double Extra1 = gameTelemetry.Extra1;
                        double Extra2 = gameTelemetry.Extra2;
                        double Extra3 = gameTelemetry.Extra3;
                        double Wind = gameTelemetry.Wind;

                        // Each set is updated only while its A or B property is true. GetAxis is
                        // still called on both sets below.
                        if (A)axisAssignmentsA.ProcessingData(Pitch, Roll, Yaw, Surge, Sway, Heave, Extra1, Extra2, Extra3, Wind);
                        if (B) axisAssignmentsB.ProcessingData(Pitch, Roll, Yaw, Surge, Sway, Heave, Extra1, Extra2, Extra3, Wind);

                        //здесь можно перемещать шток до нуля
                        if (!stopPlatformMode && !gamePaused)
                        {
                            // Live values are read only when no stop ramp is running and no pause
                            // is flagged. Otherwise the previous values stay in the fields for the
                            // branch below to zero.
                            lastAxis1a = axisAssignmentsA.GetAxis1(ref A1);
                            lastAxis2a = axisAssignmentsA.GetAxis2(ref A2);
                            lastAxis3a = axisAssignmentsA.GetAxis3(ref A3);
                            lastAxis4a = axisAssignmentsA.GetAxis4(ref A4);
                            lastAxis5a = axisAssignmentsA.GetAxis5(ref A5);
                            lastAxis6a = axisAssignmentsA.GetAxis6(ref A6);
                            lastAxis7a = axisAssignmentsA.GetAxis7(ref A7);
                            lastAxis8a = axisAssignmentsA.GetAxis8(ref A8);

                            lastAxis1b = axisAssignmentsB.GetAxis1(ref B1);
                            lastAxis2b = axisAssignmentsB.GetAxis2(ref B2);
                            lastAxis3b = axisAssignmentsB.GetAxis3(ref B3);
                            lastAxis4b = axisAssignmentsB.GetAxis4(ref B4);
                            lastAxis5b = axisAssignmentsB.GetAxis5(ref B5);
                            lastAxis6b = axisAssignmentsB.GetAxis6(ref B6);
                            lastAxis7b = axisAssignmentsB.GetAxis7(ref B7);
                            lastAxis8b = axisAssignmentsB.GetAxis8(ref B8);

                            // The Motor9 values are read without a flag and are later sent as a
                            // 3-digit decimal, not as hex.
                            lastAxis9a = axisAssignmentsA.GetAxis9();
                            lastAxis9b = axisAssignmentsB.GetAxis9();
                        }
                        else
                        {
                            // A shutdownValue of 0 zeroes every motor in a single frame. Any other
                            // value ramps motors 1-6 of each set down step by step.
                            if (Settings.shutdownValue == 0)
                            {
                                lastAxis9a = 0;
                                lastAxis9b = 0;
                                lastAxis1a = 0;
                                lastAxis2a = 0;
                                lastAxis3a = 0;
                                lastAxis4a = 0;
                                lastAxis5a = 0;
                                lastAxis6a = 0;
                                lastAxis7a = 0;
                                lastAxis8a = 0;

                                lastAxis1b = 0;
                                lastAxis2b = 0;
                                lastAxis3b = 0;
                                lastAxis4b = 0;
                                lastAxis5b = 0;
                                lastAxis6b = 0;
                                lastAxis7b = 0;
                                lastAxis8b = 0;
                            }
                            else
                            {
                                // Flagged motors have no ramp and are zeroed at once. Unflagged
                                // motors 7 and 8 are neither zeroed nor ramped here, so they keep
                                // their last value.
                                if (A1) lastAxis1a = 0;
                                if (A2) lastAxis2a = 0;
                                if (A3) lastAxis3a = 0;
                                if (A4) lastAxis4a = 0;
                                if (A5) lastAxis5a = 0;
                                if (A6) lastAxis6a = 0;
                                if (A7) lastAxis7a = 0;
                                if (A8) lastAxis8a = 0;

                                if (B1) lastAxis1b = 0;
                                if (B2) lastAxis2b = 0;
                                if (B3) lastAxis3b = 0;
                                if (B4) lastAxis4b = 0;
                                if (B5) lastAxis5b = 0;
                                if (B6) lastAxis6b = 0;
                                if (B7) lastAxis7b = 0;
                                if (B8) lastAxis8b = 0;

                                // The Motor9 values always drop to 0 immediately, even in ramp
                                // mode.
                                lastAxis9a = 0;
                                lastAxis9b = 0;
                                // Moves the value toward zero by (101 - shutdownValue) / 10000 per
                                // frame and clamps it at zero so it never overshoots. For example,
                                // with shutdownValue 1 the step is 0.01, so 1.0 reaches 0 after
                                // 100 frames (about 1 s at a 10 ms interval). With shutdownValue
                                // 100 the step is 0.0001, which takes 10000 frames.
                                if (lastAxis1a != 0)
                                {
                                    // The sign decides the direction, so negative values rise
                                    // toward zero by the same step size.
                                    if (lastAxis1a > 0)
                                    {
                                        lastAxis1a = lastAxis1a - (101 - Settings.shutdownValue) / 10000.0;
                                        if (lastAxis1a < 0) lastAxis1a = 0;
                                    }
                                    else
                                    {
                                        lastAxis1a = lastAxis1a + (101 - Settings.shutdownValue) / 10000.0;
                                        if (lastAxis1a > 0) lastAxis1a = 0;
                                    }
                                }

                                // Same ramp as motor 1a. Motors 2a-6a and 1b-6b each repeat it
                                // with their own field.
                                if (lastAxis2a != 0)
                                {
                                    if (lastAxis2a > 0)
                                    {
                                        lastAxis2a = lastAxis2a - (101 - Settings.shutdownValue) / 10000.0;
                                        if (lastAxis2a < 0) lastAxis2a = 0;
                                    }
                                    else
                                    {
                                        lastAxis2a = lastAxis2a + (101 - Settings.shutdownValue) / 10000.0;
                                        if (lastAxis2a > 0) lastAxis2a = 0;
                                    }
                                }

                                if (lastAxis3a != 0)
                                {
                                    if (lastAxis3a > 0)
                                    {
                                        lastAxis3a = lastAxis3a - (101 - Settings.shutdownValue) / 10000.0;
                                        if (lastAxis3a < 0) lastAxis3a = 0;
                                    }
                                    else
                                    {
                                        lastAxis3a = lastAxis3a + (101 - Settings.shutdownValue) / 10000.0;
                                        if (lastAxis3a > 0) lastAxis3a = 0;
                                    }
                                }

                                if (lastAxis4a != 0)
                                {
                                    if (lastAxis4a > 0)
                                    {
                                        lastAxis4a = lastAxis4a - (101 - Settings.shutdownValue) / 10000.0;
                                        if (lastAxis4a < 0) lastAxis4a = 0;
                                    }
                                    else
                                    {
                                        lastAxis4a = lastAxis4a + (101 - Settings.shutdownValue) / 10000.0;
                                        if (lastAxis4a > 0) lastAxis4a = 0;
                                    }
                                }

                                if (lastAxis5a != 0)
                                {
                                    if (lastAxis5a > 0)
                                    {
                                        lastAxis5a = lastAxis5a - (101 - Settings.shutdownValue) / 10000.0;
                                        if (lastAxis5a < 0) lastAxis5a = 0;
                                    }
                                    else
                                    {
                                        lastAxis5a = lastAxis5a + (101 - Settings.shutdownValue) / 10000.0;
                                        if (lastAxis5a > 0) lastAxis5a = 0;
                                    }
                                }

                                if (lastAxis6a != 0)
                                {
                                    if (lastAxis6a > 0)
                                    {
                                        lastAxis6a = lastAxis6a - (101 - Settings.shutdownValue) / 10000.0;
                                        if (lastAxis6a < 0) lastAxis6a = 0;
                                    }
                                    else
                                    {
                                        lastAxis6a = lastAxis6a + (101 - Settings.shutdownValue) / 10000.0;
                                        if (lastAxis6a > 0) lastAxis6a = 0;
                                    }
                                }

                                // Set B's motors 1-6 ramp in the same way as set A's, so a stop
                                // has finished only when all twelve have reached zero.
                                if (lastAxis1b != 0)
                                {
                                    if (lastAxis1b > 0)
                                    {
                                        lastAxis1b = lastAxis1b - (101 - Settings.shutdownValue) / 10000.0;
                                        if (lastAxis1b < 0) lastAxis1b = 0;
                                    }
                                    else
                                    {
                                        lastAxis1b = lastAxis1b + (101 - Settings.shutdownValue) / 10000.0;
                                        if (lastAxis1b > 0) lastAxis1b = 0;
                                    }
                                }

                                if (lastAxis2b != 0)
                                {
                                    if (lastAxis2b > 0)
                                    {
                                        lastAxis2b = lastAxis2b - (101 - Settings.shutdownValue) / 10000.0;
                                        if (lastAxis2b < 0) lastAxis2b = 0;
                                    }
                                    else
                                    {
                                        lastAxis2b = lastAxis2b + (101 - Settings.shutdownValue) / 10000.0;
                                        if (lastAxis2b > 0) lastAxis2b = 0;
                                    }
                                }

                                if (lastAxis3b != 0)
                                {
                                    if (lastAxis3b > 0)
                                    {
                                        lastAxis3b = lastAxis3b - (101 - Settings.shutdownValue) / 10000.0;
                                        if (lastAxis3b < 0) lastAxis3b = 0;
                                    }
                                    else
                                    {
                                        lastAxis3b = lastAxis3b + (101 - Settings.shutdownValue) / 10000.0;
                                        if (lastAxis3b > 0) lastAxis3b = 0;
                                    }
                                }

                                if (lastAxis4b != 0)
                                {
                                    if (lastAxis4b > 0)
                                    {
                                        lastAxis4b = lastAxis4b - (101 - Settings.shutdownValue) / 10000.0;
                                        if (lastAxis4b < 0) lastAxis4b = 0;
                                    }
                                    else
                                    {
                                        lastAxis4b = lastAxis4b + (101 - Settings.shutdownValue) / 10000.0;
                                        if (lastAxis4b > 0) lastAxis4b = 0;
                                    }
                                }

                                if (lastAxis5b != 0)
                                {
                                    if (lastAxis5b > 0)
                                    {
                                        lastAxis5b = lastAxis5b - (101 - Settings.shutdownValue) / 10000.0;
                                        if (lastAxis5b < 0) lastAxis5b = 0;
                                    }
                                    else
                                    {
                                        lastAxis5b = lastAxis5b + (101 - Settings.shutdownValue) / 10000.0;
                                        if (lastAxis5b > 0) lastAxis5b = 0;
                                    }
                                }

                                if (lastAxis6b != 0)
                                {
                                    if (lastAxis6b > 0)
                                    {
                                        lastAxis6b = lastAxis6b - (101 - Settings.shutdownValue) / 10000.0;
                                        if (lastAxis6b < 0) lastAxis6b = 0;
                                    }
                                    else
                                    {
                                        lastAxis6b = lastAxis6b + (101 - Settings.shutdownValue) / 10000.0;
                                        if (lastAxis6b > 0) lastAxis6b = 0;
                                    }
                                }
                            }
                        }

                        // An unflagged value in the range -1..1 is scaled to 0..254: -1 gives 0, 0
                        // gives 127 and 1 gives 254. A flagged value is cast to a byte as it is.
                        byte motor1a = (!A1) ? ((byte)(127 * lastAxis1a + 127)) : (byte)lastAxis1a;
                        byte motor2a = (!A2) ? ((byte)(127 * lastAxis2a + 127)) : (byte)lastAxis2a;
                        byte motor3a = (!A3) ? ((byte)(127 * lastAxis3a + 127)) : (byte)lastAxis3a;
                        byte motor4a = (!A4) ? ((byte)(127 * lastAxis4a + 127)) : (byte)lastAxis4a;
                        byte motor5a = (!A5) ? ((byte)(127 * lastAxis5a + 127)) : (byte)lastAxis5a;
                        byte motor6a = (!A6) ? ((byte)(127 * lastAxis6a + 127)) : (byte)lastAxis6a;
                        byte motor7a = (!A7) ? ((byte)(127 * lastAxis7a + 127)) : (byte)lastAxis7a;
                        byte motor8a = (!A8) ? ((byte)(127 * lastAxis8a + 127)) : (byte)lastAxis8a;

                        byte motor1b = (!B1) ? ((byte)(127 * lastAxis1b + 127)) : (byte)lastAxis1b;
                        byte motor2b = (!B2) ? ((byte)(127 * lastAxis2b + 127)) : (byte)lastAxis2b;
                        byte motor3b = (!B3) ? ((byte)(127 * lastAxis3b + 127)) : (byte)lastAxis3b;
                        byte motor4b = (!B4) ? ((byte)(127 * lastAxis4b + 127)) : (byte)lastAxis4b;
                        byte motor5b = (!B5) ? ((byte)(127 * lastAxis5b + 127)) : (byte)lastAxis5b;
                        byte motor6b = (!B6) ? ((byte)(127 * lastAxis6b + 127)) : (byte)lastAxis6b;
                        byte motor7b = (!B7) ? ((byte)(127 * lastAxis7b + 127)) : (byte)lastAxis7b;
                        byte motor8b = (!B8) ? ((byte)(127 * lastAxis8b + 127)) : (byte)lastAxis8b;
                        // The Motor9 doubles are truncated to int before they are formatted as
                        // decimal.
                        int intmotor9a = (int)lastAxis9a;
                        int intmotor9b = (int)lastAxis9b;
                        // Each present slot gets its two hex digits written over the 2-character
                        // placeholder left by getInterfaceAxisIndex. For example, 127 writes '7'
                        // and 'F' at indAxis[0] and indAxis[0] + 1.
                        if (indAxis[0] >= 0)
                        {
                            byte[] bt = getHexBytes(motor1a);
                            dataToController[indAxis[0]] = bt[0]; dataToController[indAxis[0] + 1] = bt[1];
                        }
                        if (indAxis[1] >= 0)
                        {
                            byte[] bt = getHexBytes(motor2a);
                            dataToController[indAxis[1]] = bt[0]; dataToController[indAxis[1] + 1] = bt[1];
                        }
                        if (indAxis[2] >= 0)
                        {
                            byte[] bt = getHexBytes(motor3a);
                            dataToController[indAxis[2]] = bt[0]; dataToController[indAxis[2] + 1] = bt[1];
                        }
                        if (indAxis[3] >= 0)
                        {
                            byte[] bt = getHexBytes(motor4a);
                            dataToController[indAxis[3]] = bt[0]; dataToController[indAxis[3] + 1] = bt[1];
                        }
                        if (indAxis[4] >= 0)
                        {
                            byte[] bt = getHexBytes(motor5a);
                            dataToController[indAxis[4]] = bt[0]; dataToController[indAxis[4] + 1] = bt[1];
                        }
                        if (indAxis[5] >= 0)
                        {
                            byte[] bt = getHexBytes(motor6a);
                            dataToController[indAxis[5]] = bt[0]; dataToController[indAxis[5] + 1] = bt[1];
                        }
                        if (indAxis[6] >= 0)
                        {
                            byte[] bt = getHexBytes(motor7a);
                            dataToController[indAxis[6]] = bt[0]; dataToController[indAxis[6] + 1] = bt[1];
                        }
                        if (indAxis[7] >= 0)
                        {
                            byte[] bt = getHexBytes(motor8a);
                            dataToController[indAxis[7]] = bt[0]; dataToController[indAxis[7] + 1] = bt[1];
                        }

                        // Slots 8-15 are the "b" motors and use the same two-byte layout.
                        if (indAxis[8] >= 0)
                        {
                            byte[] bt = getHexBytes(motor1b);
                            dataToController[indAxis[8]] = bt[0]; dataToController[indAxis[8] + 1] = bt[1];
                        }
                        if (indAxis[9] >= 0)
                        {
                            byte[] bt = getHexBytes(motor2b);
                            dataToController[indAxis[9]] = bt[0]; dataToController[indAxis[9] + 1] = bt[1];
                        }
                        if (indAxis[10] >= 0)
                        {
                            byte[] bt = getHexBytes(motor3b);
                            dataToController[indAxis[10]] = bt[0]; dataToController[indAxis[10] + 1] = bt[1];
                        }
                        if (indAxis[11] >= 0)
                        {
                            byte[] bt = getHexBytes(motor4b);
                            dataToController[indAxis[11]] = bt[0]; dataToController[indAxis[11] + 1] = bt[1];
                        }
                        if (indAxis[12] >= 0)
                        {
                            byte[] bt = getHexBytes(motor5b);
                            dataToController[indAxis[12]] = bt[0]; dataToController[indAxis[12] + 1] = bt[1];
                        }
                        if (indAxis[13] >= 0)
                        {
                            byte[] bt = getHexBytes(motor6b);
                            dataToController[indAxis[13]] = bt[0]; dataToController[indAxis[13] + 1] = bt[1];
                        }
                        if (indAxis[14] >= 0)
                        {
                            byte[] bt = getHexBytes(motor7b);
                            dataToController[indAxis[14]] = bt[0]; dataToController[indAxis[14] + 1] = bt[1];
                        }
                        if (indAxis[15] >= 0)
                        {
                            byte[] bt = getHexBytes(motor8b);
                            dataToController[indAxis[15]] = bt[0]; dataToController[indAxis[15] + 1] = bt[1];
                        }

                        // Motor9 slots take three bytes, which matches the 3-character placeholder
                        // that getInterfaceAxisIndex leaves for those tags.
                        if (indAxis[16] >= 0)
                        {
                            byte[] bt = getDecimalBytes(intmotor9a);
                            dataToController[indAxis[16]] = bt[0]; dataToController[indAxis[16] + 1] = bt[1]; dataToController[indAxis[16] + 2] = bt[2];
                        }
                        if (indAxis[17] >= 0)
                        {
                            byte[] bt = getDecimalBytes(intmotor9b);
                            dataToController[indAxis[17]] = bt[0]; dataToController[indAxis[17] + 1] = bt[1]; dataToController[indAxis[17] + 2] = bt[2];
                        }

                        // Publishes the frame text through the locked property so other threads
                        // can read a complete string.
                        sData = Encoding.Default.GetString(dataToController);


                        // Logged once per frame on a channel named after this interface's number.
                        MLog.Log("data: "+ sdata, MLog.LogType.INFO, "interface" + interfaceNumber.ToString());

                        // A failed write is ignored, so the loop keeps running and tries again on
                        // the next frame.
                        try{
                            comPort.Write(dataToController);
                        }
                        catch { }
                        //stop AFTER comport const positionnings!!!
                        if (stopPlatformMode && lastAxis1a == 0 && lastAxis2a == 0 && lastAxis3a == 0 && lastAxis4a == 0 && lastAxis5a == 0 && lastAxis6a == 0
                          && lastAxis1b == 0 && lastAxis2b == 0 && lastAxis3b == 0 && lastAxis4b == 0 && lastAxis5b == 0 && lastAxis6b == 0)
                        {
                            // Once all twelve ramped motors have reached zero, stop mode ends. The
                            // zero frame has already been written above, so the controller
                            // receives it before the port is closed.
                            stopPlatformMode = false;
                            stop = true;
                            // A short pause after the final zero frame, before the port is closed.
                            System.Threading.Thread.Sleep(100);
                            comPort.StopComPort();
                        }
                        // Sets the frame rate. For example, 20 ms gives about 50 frames per
                        // second, not counting the time spent processing and writing.
                        System.Threading.Thread.Sleep(interfaceSerialData.interfaceData_msec);
                    }
                });
            tr.Start();
        }
        /// <summary>
        /// Ends the worker loop and closes the port. The worker finishes its current pass before it
        /// sees terminated.
        /// </summary>
        public void Free()
        {
            // Checked by the worker at the top of each pass.
            terminated = true;
            comPort.StopComPort();
        }
        /// <summary>
        /// Lists port names such as "COM3" for devices whose registry ID matches the VID and PID.
        /// Only ports present on the system right now are returned, and each name appears at most
        /// once. An empty VID or PID returns an empty list.
        /// </summary>
        public static List<string> ComPortNamesVidPid(string VID, string PID)
        {
            List<string> listPorts = new List<string>();
            // With an empty VID or PID the pattern below would match any ID, so the method returns
            // an empty list early.
            if (VID == "" || PID == "") return listPorts;
            // The '.' matches any single separator character. For example, VID "1234" and PID
            // "ABCD" match the device ID "VID_1234&PID_ABCD", and IgnoreCase also accepts
            // lower-case hex.
            var pattern = String.Format("^VID_{0}.PID_{1}", VID, PID);
            var _rx = new System.Text.RegularExpressions.Regex(pattern, System.Text.RegularExpressions.RegexOptions.IgnoreCase);
            // Walks the tree Enum\bus\device\instance\Device Parameters. The using declarations
            // dispose each key when its loop iteration ends.
            Microsoft.Win32.RegistryKey localMachine = Microsoft.Win32.Registry.LocalMachine;
            using Microsoft.Win32.RegistryKey enumKey = localMachine.OpenSubKey("SYSTEM\\CurrentControlSet\\Enum");
            // One level per bus, such as USB or FTDIBUS. Each level has its own try so that one
            // unreadable key skips only its own subtree.
            foreach (String busName in enumKey.GetSubKeyNames())
            {
                using Microsoft.Win32.RegistryKey busKey = enumKey.OpenSubKey(busName);
                try
                {
                    foreach (String deviceId in busKey.GetSubKeyNames())
                    {
                        try
                        {
                            // Only device keys whose name matches the pattern are opened.
                            if (_rx.Match(deviceId).Success)
                            {
                                using Microsoft.Win32.RegistryKey deviceKey = busKey.OpenSubKey(deviceId);
                                foreach (String instanceId in deviceKey.GetSubKeyNames())
                                {
                                    try
                                    {
                                        using Microsoft.Win32.RegistryKey instanceKey = deviceKey.OpenSubKey(instanceId);
                                        string location = (string)instanceKey.GetValue("LocationInformation");
                                        using Microsoft.Win32.RegistryKey parametersKey = instanceKey.OpenSubKey("Device Parameters");
                                        // The COM name is read from the PortName value under
                                        // Device Parameters.
                                        string portName = (string)parametersKey.GetValue("PortName");
                                        // Registry entries remain for devices that have been
                                        // unplugged, so a name is kept only if
                                        // SerialPort.GetPortNames lists it right now.
                                        if (!string.IsNullOrEmpty(portName) && System.IO.Ports.SerialPort.GetPortNames().Contains(portName) && !listPorts.Contains(portName))
                                            listPorts.Add(portName);
                                    }
                                    catch { }
                                }
                            }
                        }
                        catch { }
                    }
                }
                catch { }
            }
            return listPorts;
        }
        static int count=0;

        /// <summary>
        /// Serial numbers found by probing, kept for the life of the process and shared by every
        /// call. An entry is dropped only when a later call for the same VID and PID no longer sees
        /// its port.
        /// </summary>
        static List<ConnectedDevice> cachedDevices = new List<ConnectedDevice>();

        /// <summary>
        /// Returns one entry per matching port, with its number and the serial read from the
        /// device. Cached results are reused. New ports are opened, sent "INF" and read for five
        /// bytes, with one retry after a failure. A port that fails both tries is recorded with an
        /// empty serial, and a port that cannot be opened is left out.
        /// </summary>
        public static List<ConnectedDevice> GetConnectedDevices(string VID, string PID, 
            string stopbits, string baudrate, string databits)
        {
            List<ConnectedDevice> conndev = new List<ConnectedDevice>();
            MLog.Log("GetConnectedDevices1 " + VID.ToString()+" "+ PID.ToString(), MLog.LogType.INFO);
            // Any blank or "-" line setting returns an empty list without touching the registry or
            // the ports.
            if ((stopbits == "" || stopbits == "-" || baudrate == "" || baudrate == "-" || databits == "" || databits == "-")) return conndev;

            MLog.Log("GetConnectedDevices2 " + VID.ToString() + " " + PID.ToString(), MLog.LogType.INFO);
            List<string> comPorts = ComPortNamesVidPid(VID, PID);
            foreach(var port in comPorts)
                MLog.Log("GetConnectedDevices3 " + port, MLog.LogType.INFO);
            // Drops cached devices of this VID and PID whose port has gone. Entries store only the
            // number, so for example "3" is checked as "COM3". The i-- keeps the index right after
            // RemoveAt.
            for (int i=0; i<cachedDevices.Count; i++){
                if (cachedDevices[i].vid == VID && cachedDevices[i].pid == PID &&
                    !comPorts.Contains("COM" + cachedDevices[i].comPort)){
                    cachedDevices.RemoveAt(i);
                    i--;
                }
            }

            for (int i=0; i<comPorts.Count; i++)
            {
                ComPort cp = new ComPort(); string portname = comPorts[i];
                // Turns the port name into its number, so "COM7" gives 7.
                int comNumber = Convert.ToInt32(portname.Replace("COM", ""));
                // Matches the cache by port number alone, whatever VID and PID the entry was
                // cached under. A hit is returned without opening the port.
                ConnectedDevice cd = cachedDevices.Find(x=> Convert.ToInt32(x.comPort.Replace("COM", "")) == comNumber);
                if(cd!=null){
                    conndev.Add(cd); continue;
                }
                // Same stop-bits mapping as startComPort. Unrecognised text gives StopBits.None.
                StopBits st = StopBits.None;
                if (stopbits == "1") st = StopBits.One;
                if (stopbits == "1,5") st = StopBits.OnePointFive;
                if (stopbits == "2") st = StopBits.Two;

                MLog.Log("GetConnectedDevices3_open " + comNumber.ToString(), MLog.LogType.INFO);
                var openResult = cp.StartComPort(comNumber, Convert.ToInt32(baudrate), Convert.ToInt32(databits), st);
                // A port that cannot be opened is skipped without being cached, so it is probed
                // again on the next call.
                if (openResult == 0) continue;
                MLog.Log("GetConnectedDevices3_write " + comNumber.ToString(), MLog.LogType.INFO);
                // Sends "INF" and waits 100 ms for the reply before reading.
                cp.Write("INF");
                System.Threading.Thread.Sleep(100);
                // Reads at most five bytes. Removing NUL characters means a short reply gives a
                // string shorter than 5, so only a full five-character reply counts as a serial.
                byte[] data = new byte[5];
                cp.Read(data);
                string serialID = Encoding.ASCII.GetString(data).Replace("\0", "");
                cp.StopComPort();
                MLog.Log("GetConnectedDevices3_readed " + serialID, MLog.LogType.INFO);
                // A full serial is returned and cached, and the port is not probed again while it
                // stays present.
                if (serialID.Length >= 5)
                {
                    conndev.Add(new ConnectedDevice { serial = serialID, comPort = comNumber.ToString() });
                    cachedDevices.Add(new ConnectedDevice { serial = serialID, comPort = comNumber.ToString(), vid = VID, pid = PID });
                    continue;
                }

                // After a short or empty reply, waits half a second and runs the same open, write
                // and read sequence once more.
                System.Threading.Thread.Sleep(500);


                MLog.Log("GetConnectedDevices4_open " + comNumber.ToString(), MLog.LogType.INFO);
                openResult = cp.StartComPort(comNumber, Convert.ToInt32(baudrate), Convert.ToInt32(databits), st);
                if (openResult == 0) continue;
                MLog.Log("GetConnectedDevices4_write " + comNumber.ToString(), MLog.LogType.INFO);
                cp.Write("INF");
                System.Threading.Thread.Sleep(100);
                data = new byte[5];
                cp.Read(data);
                serialID = Encoding.ASCII.GetString(data).Replace("\0", "");
                cp.StopComPort();
                MLog.Log("GetConnectedDevices4_readed " + serialID, MLog.LogType.INFO);
                if (serialID.Length >= 5)
                {
                    conndev.Add(new ConnectedDevice { serial = serialID, comPort = comNumber.ToString() });
                    cachedDevices.Add(new ConnectedDevice { serial = serialID, comPort = comNumber.ToString(), vid = VID, pid = PID });
                    continue;
                }
                else
                {
                    // A port that answers neither probe is still listed and cached with an empty
                    // serial. Later calls then return that empty entry without probing again until
                    // the port disappears.
                    conndev.Add(new ConnectedDevice { serial = "", comPort = comNumber.ToString() });
                    cachedDevices.Add(new ConnectedDevice { serial = "", comPort = comNumber.ToString(), vid = VID, pid = PID });
                }
            }
            return conndev;
        }

        /// <summary>
        /// Combines the ports found for three VID/PID pairs. Any pair with an empty part adds
        /// nothing.
        /// </summary>
        public static List<string> ComPortNames(string VID, string PID,string VID2, string PID2, string VID3, string PID3)
        {
            List<string> listPorts = new List<string>();
            List<string> listPorts1 = ComPortNamesVidPid(VID, PID);
            List<string> listPorts2 = ComPortNamesVidPid(VID2, PID2);
            List<string> listPorts3 = ComPortNamesVidPid(VID3, PID3);
            // Keeps the order in which ports are found, first pair first, and drops names already
            // added. For example, COM3 found under the first and third pairs appears once, in its
            // first-pair position.
            foreach (var port in listPorts1) if (!listPorts.Contains(port)) listPorts.Add(port);
            foreach (var port in listPorts2) if (!listPorts.Contains(port)) listPorts.Add(port);
            foreach (var port in listPorts3) if (!listPorts.Contains(port)) listPorts.Add(port);
            return listPorts;
        }
    }
}
