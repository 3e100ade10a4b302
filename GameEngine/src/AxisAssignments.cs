using System;
using System.Collections.Generic;

namespace GameEngine
{
    /// <summary>
    /// The motion math of one side (A = platform, B = belts). Each motor 1–8 sums its assigned
    /// grid cells: the cell's DOF value (1 pitch, 2 roll, 3 yaw, 4 surge, 5 sway, 6 heave, 7–9
    /// extra1–3; 10–12 have no source) is scaled to -1..1 by the game's min (negative values) and
    /// max (positive values), passed through the cell's filters, multiplied by Proc % and negated
    /// when Dir is set; the sum is clamped to -1..1. A motor with a "Wind" cell is a raw byte
    /// 0–255 instead: the wind level times that cell's Proc %. The output test and a game share
    /// this path. Every method takes the object's lock: SetGame runs on the UI thread, the send
    /// loop on its own.
    /// </summary>
    public class AxisAssignments
    {
        /// <summary>
        /// One assigned cell and its filter state.
        /// </summary>
        class Cell
        {
            public AxisDofData data;
            public int dof;
            public Queue<double> past = new Queue<double>();
            public double sim, last, held;
            public DateTime heldSince = DateTime.Now;
        }

        List<Cell>[] motors = new List<Cell>[8];
        double[] min = new double[9], max = new double[9];
        int windProc, windCoef, windConst, windPorog;
        double[] axes = new double[8];
        bool[] raws = new bool[8];
        double axis9;

        /// <summary>
        /// Both sides use the same math; isA only names the side the caller means.
        /// </summary>
        public AxisAssignments(bool isA)
        {
            for (int m = 0; m < 8; m++) motors[m] = new List<Cell>();
        }

        /// <summary>
        /// axes holds the cells of DOF 1–6 and axes2 those of DOF 7–12, each at (motor - 1) * 6 +
        /// (dof - 1) of its page, as saveGameAxis stores them. A cell with Proc 0 is unassigned.
        /// windConst 1 blows windCoef % all the time; 0 takes the game's speed (km/h) times
        /// windCoef % per 100 km/h, and nothing below windPorog km/h.
        /// </summary>
        public void SetAxisDofs(AxisDofData[] axes, AxisDofData[] axes2,
            double minPitch, double maxPitch, double minRoll, double maxRoll, double minYaw, double maxYaw, double minSurge, double maxSurge,
            double minSway, double maxSway, double minHeave, double maxHeave, double minExtra1, double maxExtra1, double minExtra2, double maxExtra2,
            double minExtra3, double maxExtra3, int windProc, int windCoef, int windConst, int windPorog)
        {
            List<Cell>[] cells = new List<Cell>[8];
            for (int m = 0; m < 8; m++) cells[m] = new List<Cell>();
            for (int i = 0; i < axes.Length && i < 48; i++)
                if (axes[i].Proc != 0) cells[i / 6].Add(new Cell { data = axes[i], dof = i % 6 });
            for (int i = 0; i < axes2.Length && i < 48; i++)
                if (axes2[i].Proc != 0) cells[i / 6].Add(new Cell { data = axes2[i], dof = 6 + i % 6 });
            lock (this)
            {
                motors = cells;
                min = new double[] { minPitch, minRoll, minYaw, minSurge, minSway, minHeave, minExtra1, minExtra2, minExtra3 };
                max = new double[] { maxPitch, maxRoll, maxYaw, maxSurge, maxSway, maxHeave, maxExtra1, maxExtra2, maxExtra3 };
                this.windProc = windProc; this.windCoef = windCoef; this.windConst = windConst; this.windPorog = windPorog;
            }
        }

        public void ProcessingData(double pitch, double roll, double yaw, double surge, double sway, double heave, double extra1, double extra2, double extra3, double wind)
        {
            double[] values = { pitch, roll, yaw, surge, sway, heave, extra1, extra2, extra3 };
            lock (this)
            {
                // Wind level 0..1.
                double level = windConst == 1 ? windCoef / 100.0 : (wind < windPorog ? 0 : wind * windCoef / 10000.0);
                level = Math.Max(0, Math.Min(1, level));
                for (int m = 0; m < 8; m++)
                {
                    double sum = 0, windSum = 0;
                    bool raw = false;
                    foreach (Cell c in motors[m])
                    {
                        if (c.data.Force == "Wind")
                        {
                            raw = true;
                            windSum += level * 255 * c.data.Proc / 100.0;
                            continue;
                        }
                        double x = c.dof < 9 ? Filter(c, Normalise(values[c.dof], min[c.dof], max[c.dof])) : 0;
                        sum += (c.data.Dir ? -x : x) * c.data.Proc / 100.0;
                    }
                    raws[m] = raw;
                    axes[m] = raw ? Math.Min(255, windSum) : Math.Max(-1, Math.Min(1, sum));
                }
                axis9 = Math.Min(999, level * windProc / 100.0 * 999);
            }
        }

        static double Normalise(double v, double min, double max)
        {
            double x = v >= 0 ? (max != 0 ? v / Math.Abs(max) : 0) : (min != 0 ? v / Math.Abs(min) : 0);
            return Math.Max(-1, Math.Min(1, x));
        }

        /// <summary>
        /// Smoothing: mean of the last Smoothing + 1 samples. SmoothingSim: each sample moves the
        /// value 1 / (SmoothingSim + 1) of the way. DeathToZero: a value that stays within
        /// DeathToZero % for DeathToZeroTime ms fades to 0 over DeathToZeroInterval ms. Deathzone:
        /// |x| below Deathzone % gives 0. Nonlinear: blends x toward x·|x| by Nonlinear %.
        /// Antiroll: the value moves at most 1 / Antiroll per sample.
        /// </summary>
        static double Filter(Cell c, double x)
        {
            AxisDofData d = c.data;
            if (d.Smoothing > 0)
            {
                c.past.Enqueue(x);
                while (c.past.Count > d.Smoothing + 1) c.past.Dequeue();
                double s = 0;
                foreach (double p in c.past) s += p;
                x = s / c.past.Count;
            }
            if (d.SmoothingSim > 0)
                x = c.sim += (x - c.sim) / (d.SmoothingSim + 1);
            if (d.DeathToZero > 0)
            {
                if (Math.Abs(x - c.held) > d.DeathToZero / 100.0)
                {
                    c.held = x;
                    c.heldSince = DateTime.Now;
                }
                else
                {
                    double ms = (DateTime.Now - c.heldSince).TotalMilliseconds - d.DeathToZeroTime;
                    if (ms >= 0)
                        x *= d.DeathToZeroInterval > 0 ? Math.Max(0, 1 - ms / d.DeathToZeroInterval) : 0;
                }
            }
            if (Math.Abs(x) < d.Deathzone / 100.0) x = 0;
            if (d.Nonlinear > 0)
            {
                double k = Math.Min(1, d.Nonlinear / 100.0);
                x = x * (1 - k) + x * Math.Abs(x) * k;
            }
            if (d.Antiroll > 0)
                x = Math.Max(c.last - 1.0 / d.Antiroll, Math.Min(c.last + 1.0 / d.Antiroll, x));
            c.last = x;
            return x;
        }

        double GetAxis(int m, ref bool raw)
        {
            lock (this)
            {
                raw = raws[m];
                return axes[m];
            }
        }

        public double GetAxis1(ref bool raw) { return GetAxis(0, ref raw); }
        public double GetAxis2(ref bool raw) { return GetAxis(1, ref raw); }
        public double GetAxis3(ref bool raw) { return GetAxis(2, ref raw); }
        public double GetAxis4(ref bool raw) { return GetAxis(3, ref raw); }
        public double GetAxis5(ref bool raw) { return GetAxis(4, ref raw); }
        public double GetAxis6(ref bool raw) { return GetAxis(5, ref raw); }
        public double GetAxis7(ref bool raw) { return GetAxis(6, ref raw); }
        public double GetAxis8(ref bool raw) { return GetAxis(7, ref raw); }

        /// <summary>
        /// The wind output 0–999: the wind level times the game's windProc %.
        /// </summary>
        public double GetAxis9()
        {
            lock (this) return axis9;
        }

        /// <summary>
        /// Forgets the filters' past samples, so the next session starts from rest.
        /// </summary>
        public void Stop()
        {
            lock (this)
                foreach (List<Cell> cells in motors)
                    foreach (Cell c in cells)
                    {
                        c.past.Clear();
                        c.sim = c.last = c.held = 0;
                        c.heldSince = DateTime.Now;
                    }
        }
    }
}
