/*
 * AxisAssignments.SetAxisDofs takes these nine min/max pairs, and Normalise divides a positive
 * value by |max| and a negative one by |min|, clamped to -1..1. For example, maxPitch 20 turns
 * pitch 10 into 0.5, and minPitch -20 turns pitch -30 into -1.
 */
using System;

namespace GameEngine
{
    /// <summary>
    /// A game's telemetry limits: each value is scaled to -1..1 by them (min for negative values,
    /// max for positive ones).
    /// </summary>
    [Serializable]
    public class GameSettingsData
    {
        public string gameName { get; set; }
        public double minPitch { get; set; }
        public double maxPitch { get; set; }
        public double minRoll { get; set; }
        public double maxRoll { get; set; }
        public double minYaw { get; set; }
        public double maxYaw { get; set; }
        public double minSurge { get; set; }
        public double maxSurge { get; set; }
        public double minSway { get; set; }
        public double maxSway { get; set; }
        public double minHeave { get; set; }
        public double maxHeave { get; set; }
        public double minExtra1 { get; set; }
        public double maxExtra1 { get; set; }
        public double minExtra2 { get; set; }
        public double maxExtra2 { get; set; }
        public double minExtra3 { get; set; }
        public double maxExtra3 { get; set; }

        /// <summary>
        /// Every limit starts at 0, and Normalise gives 0 for a zero limit, so a channel outputs
        /// nothing until its limits are set.
        /// </summary>
        public GameSettingsData(string gameName)
        {
            this.gameName = gameName;
        }
    }
}
