/*
 * Holds settings records that are marked for binary serialization: one ties a game name to an IP
 * and port, and one ties a game to an axis index, a port, a window procedure value and an axis
 * mode. DeviceData groups the serial settings of one device's interfaces. ConnectedDevice reads a
 * device and an interface index out of fixed character positions of its serial string.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;


namespace GameEngine
{
    [Serializable]
    public class RedirectData
    {
        public string gameName { get; set; }            
        public string Ip { get; set; }
        public int Port { get; set; }
        public RedirectData(string Ip, int Port, string gameName)
        {
            this.Ip = Ip;
            this.Port = Port;
            this.gameName = gameName;           
        }
    }

    [Serializable]
    public class AxisGameData
    {
        public string gameName { get; set; }
        public byte AxisIndex { get; set; }
        public int windProc { get; set; }
        public int gamePort { get; set; }
        public int axisMode { get; set; }
        public AxisGameData(string gameName, byte AxisIndex, int gamePort, int windProc, int axisMode)
        {         
            this.gameName = gameName;
            this.AxisIndex = AxisIndex;
            this.gamePort = gamePort;         
            this.axisMode = axisMode;
            this.windProc = windProc;
        }
    }

    public class DeviceData
    {
        /// <summary>
        /// Starts as an empty list, not null, so callers can add interfaces at once.
        /// </summary>
        public List<InterfaceSerialData> interfaces = new List<InterfaceSerialData>();
        public DeviceData()
        {
            
        }
    }
    public class ConnectedDevice
    {       
        public string comPort{ get; set; }        
        public string serial { get; set; }
        public string vid { get; set; }
        public string pid { get; set; }
        /// <summary>
        /// Takes the first serial character as a digit and maps 2..4 to 0..2 and 6..8 to 3..5, so
        /// "7A3xy" gives 7 - 3 = 4; any other digit, or a serial shorter than five characters,
        /// gives -1.
        /// </summary>
        public int devIndex()
        {
            int index = -1;
            if (serial.Length >= 5)
            {
                // A non-digit character makes Convert.ToInt32 throw a FormatException instead of
                // falling through to -1.
                index = Convert.ToInt32(serial[0].ToString());

                switch (index)
                {
                    case 2:
                    case 3:
                    case 4: index -= 2; break;

                    case 6:
                    case 7:
                    case 8: index -= 3; break;

                    default: index = -1; break;

                }
            }
                return index;
        }
        public int interfaceIndex()
        {
            // The length check comes first and || short-circuits, so serial[2] is read only when
            // the serial has at least five characters.
            if (serial.Length < 5 || 
                Convert.ToInt32(serial[2].ToString()) < 0 ||
                Convert.ToInt32(serial[2].ToString()) > 8)
                {
                    return -1;
                }
            // Returns the third character as a digit, so "7A3xy" gives 3, while '9' falls outside
            // 0..8 and gives -1.
            return Convert.ToInt32(serial[2].ToString());
        }
    }

}
