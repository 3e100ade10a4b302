using System.Collections.Generic;
using System.Windows.Forms;
using System.Net.Http;
using System.IO.Ports;

namespace GameEngine {
    public partial class mainForm : Form {
        /// <summary>
        /// Loads one interface's serial settings into the form controls. When index is -1 the
        /// caller must pass interfaceSerial, and the per-index steps are skipped.
        /// </summary>
        private void selectInterface(int index, InterfaceSerialData interfaceSerial = null) {
            if (interfaceSerial == null) {
                interfaceSerial = Settings.interfaces[index];
            }
            comCombo.Items.Clear();
            // Gets detected ports whose USB IDs match any of the three VID/PID pairs.
            List<string> comPortList = SerialInterface.ComPortNames(interfaceSerial.Vid1, interfaceSerial.Pid1, interfaceSerial.Vid2, interfaceSerial.Pid2, interfaceSerial.Vid3, interfaceSerial.Pid3);
            if (index != -1) {
                generateComPortString(label73, comPortList, index);
            }
            // "-" is the first entry and stands for no port selected.
            comCombo.Items.Add("-");
            // Admin mode lists every system port, not only the ports that match the VID/PID pairs.
            if (adminMode) {
                string[] ports = SerialPort.GetPortNames();

                foreach (string port in ports) {
                    // Drops the first three characters, so a name such as "COM5" is shown and
                    // compared as "5".
                    comCombo.Items.Add(port.Remove(0, 3));
                }
            } else {
                foreach (string comPort in comPortList) {
                    // Hides matching ports already claimed by a connected device. The comparison
                    // uses the same stripped form.
                    if (Settings.connectedDevices.Find(x => x.comPort == comPort.Remove(0, 3)) == null) {
                        comCombo.Items.Add(comPort.Remove(0, 3));
                    }
                }
            }



            // Keeps the saved port in the list even when it is not currently detected or is
            // claimed elsewhere. An empty saved port needs no entry because "-" already covers it.
            if (index != -1) {
                bool isPortAdded = false;
                if (Settings.interfaces[index].comPort != "") {
                    for (int i = 0; i < comCombo.Items.Count; i++) {
                        if (comCombo.Items[i].ToString() == Settings.interfaces[index].comPort) {
                            isPortAdded = true;
                            break;
                        }
                    }
                } else {
                    isPortAdded = true;
                }

                if (!isPortAdded) {
                    comCombo.Items.Add(Settings.interfaces[index].comPort);
                }
            }
            // Empty strings and zero millisecond values are shown as "-".
            comCombo.Text = interfaceSerial.comPort == "" ? "-" : interfaceSerial.comPort;
            bitsCombo.Text = interfaceSerial.bitsPerSec == "" ? "-" : interfaceSerial.bitsPerSec;
            dataCombo.Text = interfaceSerial.dataBits == "" ? "-" : interfaceSerial.dataBits;
            stopCombo.Text = interfaceSerial.stopBits == "" ? "-" : interfaceSerial.stopBits;
            startupText.Text = interfaceSerial.startUp;
            interfaceText.Text = interfaceSerial.interfaceData;
            shutdownText.Text = interfaceSerial.shutDown;
            interfaceMsCombo.Text = interfaceSerial.interfaceData_msec == 0 ? "-" : interfaceSerial.interfaceData_msec.ToString();
            shutdownMsCombo.Text = interfaceSerial.shutDown_msec == 0 ? "-" : interfaceSerial.shutDown_msec.ToString();
            vidText.Text = interfaceSerial.Vid1;
            pidText.Text = interfaceSerial.Pid1;
            vidText2.Text = interfaceSerial.Vid2;
            pidText2.Text = interfaceSerial.Pid2;
            vidText3.Text = interfaceSerial.Vid3;
            pidText3.Text = interfaceSerial.Pid3;
            serNumberText.Text = interfaceSerial.SerialNumber;
        }
    }
}
