/*
 * Wraps one serial port that must be opened with StartComPort before Write or Read do anything
 * useful, and closed with StopComPort. Every operation catches its exceptions and passes them to
 * MLog.Log instead of throwing. Writes on a closed port are silently skipped, while a failed open
 * is reported by returning 0 instead of 1.
 */
using System;
using System.IO.Ports;

namespace GameEngine
{
    public class ComPort
    {
        /// <summary>
        /// One SerialPort instance is reused for the object's lifetime; StartComPort reapplies all
        /// settings before each open.
        /// </summary>
        SerialPort sp = new SerialPort();
        /// <summary>
        /// Returns 1 after a successful Open and 0 when Open throws, for example when the port is
        /// busy or absent. The port number becomes the name, so 3 gives "COM3". Parity is fixed to
        /// None, and ReadTimeout of 2000 ms applies to each individual sp.Read call.
        /// </summary>
        public int StartComPort(int ComPortNumber, int baudrate, int databits, StopBits stopbits)
        {
            sp.BaudRate = baudrate;
            sp.DataBits = databits;
            sp.Parity = Parity.None;
            sp.StopBits = stopbits;
            sp.ReadBufferSize = 4096;
            sp.WriteBufferSize = 4096;
            sp.ReadTimeout = 2000;

            sp.PortName = "COM" + ComPortNumber.ToString();

            try
            {
                sp.Open();
            }
            catch (Exception e)
            {
                MLog.Log("StartComPort_error: " + e.Message, MLog.LogType.ERROR);
                return 0;
            }

            return 1;
        }

        public void StopComPort()
        {
            try
            {
                // Closes only when open, so calling it before StartComPort or twice does nothing.
                if (sp.IsOpen)
                    sp.Close();
            }
            catch (Exception mess)
            {
                MLog.Log("StopComPort_error: " + mess.Message, MLog.LogType.ERROR);
            }
        }

        public void Write(string s)
        {
            try
            {
                // A closed port is skipped without any log entry.
                if (sp.IsOpen)
                    sp.Write(s);
            }
            catch (Exception mess)
            {
                MLog.Log("WriteComPort_error: " + mess.Message, MLog.LogType.ERROR);
            }
        }
        public bool isOpen()
        {
            return sp.IsOpen;
        }
        public void Write(byte[] bytes)
        {
            try
            {
                if (sp.IsOpen)
                {
                    // A null array fails on bytes.Length inside the try, so it is logged rather
                    // than thrown.
                    sp.Write(bytes, 0, bytes.Length);
                }
            }
            catch (Exception mess)
            {
                MLog.Log("WriteComPort_error: " + mess.Message, MLog.LogType.ERROR);
            }
        }
        /// <summary>
        /// Unlike the writes, there is no IsOpen check. Reads until the buffer is full, as the data
        /// may arrive in pieces. On a closed port or a timeout the exception is logged and the rest
        /// of the buffer keeps its old contents.
        /// </summary>
        public void Read(byte[] bytes)
        {
            try
            {
                // Each pass asks only for the bytes still missing: with a 10-byte buffer and a
                // first read of 4, n becomes 4 and the next read requests 6 at offset 4.
                for (int n = 0; n < bytes.Length; )
                    n += sp.Read(bytes, n, bytes.Length - n);
            }
            catch (Exception e)
            {
                MLog.Log("ReadComPort_error: " + e.Message, MLog.LogType.ERROR);
            }
        }
    }
}
