/*
 * Holds nine public serial-interface slots numbered 0 to 8. All start as null, and the empty
 * constructor assigns none of them.
 */
namespace GameEngine
{
    public class Device
    {
        /// <summary>
        /// Each slot stays null until something assigns it, so code reading a slot has to allow for
        /// null.
        /// </summary>
        public SerialInterface serialInterface0 = null;
        public SerialInterface serialInterface1 = null;
        public SerialInterface serialInterface2 = null;
        public SerialInterface serialInterface3 = null;
        public SerialInterface serialInterface4 = null;
        public SerialInterface serialInterface5 = null;
        public SerialInterface serialInterface6 = null;
        public SerialInterface serialInterface7 = null;
        public SerialInterface serialInterface8 = null;

        /// <summary>
        /// 设备类
        /// </summary>
        public Device()
        {
        }
    }
}
