/*
 * Keeps one serial interface's settings: port, speed, stop bits and data bits as strings. It also
 * holds start-up, interface-data and shut-down strings, each with its own millisecond value, plus
 * three VID/PID pairs and a serial number. The class is marked for binary serialization.
 */
using System;
using System.IO.Compression;
using System.Runtime.Serialization;
using System.Windows.Forms;

namespace GameEngine
{
    [Serializable]
    public class InterfaceSerialData
    {     
        public int dev_index { get; set; }
        public string comPort {get;set;}
        public string bitsPerSec { get; set;}
        public string stopBits {get;set;}
        public string dataBits {get;set;}
        public string startUp {get;set;}
        // Optional, so settings saved before it was kept still read back (as 0).
        [field: OptionalField]
        public int startUp_msec {get;set;}
        public string interfaceData {get;set;}
        public string shutDown { get; set; }
        public int interfaceData_msec {get;set;}
        public int shutDown_msec {get;set;}
        public string Vid1 { get; set; }
        public string Pid1 { get; set; }
        public string Vid2 { get; set; }
        public string Pid2 { get; set; }
        public string Vid3 { get; set; }
        public string Pid3 { get; set; }
        public string SerialNumber { get; set; }
        /// <summary>
        /// The three millisecond values follow the three strings in the same start-up, data,
        /// shut-down order. dev_index, the VID/PID pairs and SerialNumber are not set here.
        /// </summary>
        public InterfaceSerialData(string comPort, string bitsPerSec, string stopBits, string dataBits,
            string startUp, string interfaceData, string shutDown, int startUp_msec, int interfaceData_msec, int shutDown_msec)
        {
            this.comPort = comPort;
            this.bitsPerSec = bitsPerSec;
            this.stopBits = stopBits;
            this.dataBits = dataBits;
            this.startUp = startUp;
            this.startUp_msec = startUp_msec;
            this.interfaceData = interfaceData;
            this.shutDown = shutDown;          
            this.interfaceData_msec = interfaceData_msec;
            this.shutDown_msec = shutDown_msec;          
        }
        /// <summary>
        /// Sets every string setting to "" so readers never see null there. startUp_msec,
        /// dev_index, the VID/PID pairs and SerialNumber keep their defaults of 0 or null.
        /// </summary>
        public InterfaceSerialData()
        {
            
            comPort = "";
            bitsPerSec = "";
            stopBits = "";
            dataBits = "";
            startUp = "";
            interfaceData = "";
            shutDown = "";
            interfaceData_msec = 0;
            shutDown_msec = 0;          
        }       
    }
}
