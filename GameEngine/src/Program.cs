/*
 * Starts the WinForms application, allowing only one running instance through a named mutex; a
 * second instance shows a localized error from the language .ini file and exits. The other helpers
 * keep a usage counter. readData decodes a data file to get a file name, which must run before the
 * others because they build their path from it. writefile buries a date and count inside random
 * bytes in the system folder. GetLic reads that record, advances the count, rewrites it and
 * compares it with a limit.
 */
using System;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using System.IO;
using System.Text;

namespace GameEngine
{
    static class Program
    {
        static string str = "";
        static string name = "";
        /// <summary>
        /// Главная точка входа для приложения.
        /// </summary>
        [STAThread]
        static void Main()
        {
            Settings.ReadFileLangSettings();

            MLog.Log("Starting...", MLog.LogType.INFO, "");

            // Недопустимо запускать несколько копий программы!!
            bool createdNew;

            // Holding initial ownership makes createdNew false in any later process that opens the
            // same name while this one runs.
            System.Threading.Mutex _myMutex = new System.Threading.Mutex(true, "32468732-dsfhjkfd-324hjff-jidfsh", out createdNew);
            if (!createdNew)
            {
                string path = Path.GetDirectoryName(Application.ExecutablePath) + @"\SetUp\lang";
                string whatlangSetUp = "Русский";
                if (File.Exists(path))
                {
                    using (BinaryReader br = new BinaryReader(new FileStream(path, FileMode.Open)))
                        whatlangSetUp = br.ReadString();
                }
                string pathsLang = Path.GetDirectoryName(Application.ExecutablePath) + @"\SetUp\Languages";
                // Each line is expected to look like "$Key = text"; the message is the text after
                // the first '=', trimmed.
                string[] data = File.ReadAllLines(pathsLang + @"\" + whatlangSetUp + @".ini");
                string Application_Starting_Error = data.First(x => x.Contains("$Application_Starting_Error")).Split(new char[] { '=' })[1].Trim();
                MessageBox.Show(Application_Starting_Error, "2DOF Center");
                return;
            }

            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            loadingForm mf = new loadingForm();
            Application.Run(mf);
            // Keeps the mutex reachable until Application.Run returns, so it is not collected and
            // released while the form is open.
            GC.KeepAlive(_myMutex);

        }

        private static string dc(byte[] bytes, int length)
        {
            byte[] encryption = Encoding.ASCII.GetBytes("KEY_PLACEHOLDER_22BYTE");
            int index;
            for (int i = 0; i < length; i++)
            {
                // This equals i % 22, so the key repeats every 22 bytes; for example, i = 45 gives
                // 45 - 44 = 1.
                index = i - 22 * (i / 22);
                bytes[i] = (byte)(bytes[i] ^ encryption[index]);
            }

            string strr = Encoding.Unicode.GetString(bytes);
            // The result is five single characters from the decoded text followed by its last ten
            // characters, so the decoded text needs at least 13 characters.
            return strr[2].ToString() + strr[5].ToString() + strr[10].ToString() + strr[12].ToString() + strr[8].ToString() + strr.Substring(strr.Length - 10, 10);
        }

        static void readData()
        {
            var data = File.ReadAllBytes(Path.GetDirectoryName(Application.ExecutablePath) + @"\SetUp\dt");
            str = dc(data, data.Length);
            // The file name is the last ten characters, which are the same as the tail of the
            // decoded text.
            name = str.Substring(str.Length - 10, 10);
        }

        static void writefile(int day, int month, int year, short count)
        {
            string path = Environment.GetFolderPath(Environment.SpecialFolder.System);
            path = path + @"\" + name;

            DateTime dt = DateTime.Now;
            byte[] arr = new byte[8224];
            Random random = new Random();
            random.NextBytes(arr);
            arr[5232] = (byte)day;
            arr[5233] = (byte)month;
            // Only the last two digits of the year are kept; 2024 is stored as 24.
            arr[5234] = Convert.ToByte(year.ToString().Substring(2, 2));
            // The count takes two bytes, stored at offsets 5235 and 5236 in BitConverter's byte
            // order.
            byte[] bytes = BitConverter.GetBytes(count);
            arr[5235] = bytes[0];
            arr[5236] = bytes[1];
            FileStream fs = new FileStream(path, FileMode.Create);
            BinaryWriter wr = new BinaryWriter(fs);
            wr.Write(arr, 0, arr.Length);
            wr.Close();
        }

        private static bool GetLic(int TypeLicense, int InfoLicense, ref int remain)
        {
            string path = Environment.GetFolderPath(Environment.SpecialFolder.System);
            path = path + @"\" + name;
            DateTime dt = DateTime.Now;
            if (File.Exists(path))
            {
                FileStream fs = new FileStream(path, FileMode.Open);
                BinaryReader br = new BinaryReader(fs);
                // Only the first 5500 bytes are read, which covers the stored fields at offsets
                // 5232 to 5236.
                byte[] arr = br.ReadBytes(5500);
                br.Close();

                byte day = arr[5232];
                byte month = arr[5233];
                byte year = arr[5234];
                short count = BitConverter.ToInt16(arr, 5235);

                DateTime dateBD = new DateTime(Convert.ToInt32("20" + year.ToString()), month, day);
                // The number of days since the last write, without sign; for example, a record
                // from three days ago gives 3.
                int dif = Math.Abs((DateTime.Now.Date - dateBD).Days);
                // The count is capped at 32760 so that it stays within short. Type 2 adds the
                // elapsed days, type 3 adds one per call, and any other type leaves the count
                // unchanged; for example, type 2 with count 10 and dif 3 gives 13.
                if (dif + count > 32760)
                    count = 32760;
                else
                    if (TypeLicense == 2)
                    count = (short)(count + dif);
                else if (TypeLicense == 3)
                    count++;

                writefile(dt.Day, dt.Month, dt.Year, count);
                // With a limit of 30 and a count of 13, remain is 17 and the method returns true.
                remain = InfoLicense - count;
                if (count >= InfoLicense)
                    return false;
            }
            else
            {
                // When no record exists yet, a fresh one is started with count zero and the full
                // limit remains.
                writefile(dt.Day, dt.Month, dt.Year, 0);
                remain = InfoLicense;
            }
            return true;
        }
    }
}
