using System;

namespace GameEngine
{
    /// <summary>
    /// One cell of the axis grid: what DOF row of one motor adds to that motor, for one game and
    /// side (AxisIndex 0 = A, 1 = B). Saved with BinaryFormatter (settings and axis presets).
    /// </summary>
    [Serializable]
    public class AxisDofData
    {
        public string gameName { get; set; }
        public byte AxisIndex { get; set; }
        public bool Dir { get; set; }
        public string Force { get; set; }
        public int Proc { get; set; }
        public int Smoothing { get; set; }
        public int SmoothingSim { get; set; }
        public int Nonlinear { get; set; }
        public int Deathzone { get; set; }
        public int Antiroll { get; set; }
        public int DeathToZero { get; set; }
        public int DeathToZeroTime { get; set; }
        public int DeathToZeroInterval { get; set; }

        public AxisDofData(string gameName, byte AxisIndex)
        {
            this.gameName = gameName;
            this.AxisIndex = AxisIndex;
            Force = "";
        }
    }
}
