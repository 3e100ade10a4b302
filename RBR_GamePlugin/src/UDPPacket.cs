/*
 * Defines a fixed-layout record of 800 bytes when marshaled: one hundred single-precision floats
 * followed by a 400-byte inline block. The struct holds only fields, so any code that fills or
 * reads it has to keep to this order and these sizes.
 */
using System.Runtime.InteropServices;

namespace RBR_GamePlugin {
    /// <summary>
    /// As a C# struct with no layout attribute, it marshals with sequential layout, so the fields
    /// appear in unmanaged memory in the order they are declared here.
    /// </summary>
    public struct UDPPacket {

        /// <summary>
        /// Each float takes 4 bytes, so mN sits at byte offset 4 × (N − 1). For example, m1 is at
        /// offset 0, m26 at 100 and m100 at 396, which puts the end of the float block at 400.
        /// </summary>
        public float m1;
        public float m2; 
        public float m3;
        public float m4;
        public float m5;
        public float m6;
        public float m7;
        public float m8;
        public float m9;
        public float m10;
        public float m11;
        public float m12;
        public float m13;
        public float m14;
        public float m15;
        public float m16;
        public float m17;
        public float m18;
        public float m19;
        public float m20;
        public float m21;
        public float m22;
        public float m23;
        public float m24;
        public float m25;
        public float m26;
        public float m27;
        public float m28;
        public float m29;
        public float m30;
        public float m31;
        public float m32;
        public float m33;
        public float m34;
        public float m35;
        public float m36;
        public float m37;
        public float m38;
        public float m39;
        public float m40;
        public float m41;
        public float m42;
        public float m43;
        public float m44;
        public float m45;
        public float m46;
        public float m47;
        public float m48;
        public float m49;
        public float m50;
        public float m51;
        public float m52;
        public float m53;
        public float m54;
        public float m55;
        public float m56;
        public float m57;
        public float m58;
        public float m59;
        public float m60;
        public float m61;
        public float m62;
        public float m63;
        public float m64;
        public float m65;
        public float m66;
        public float m67;
        public float m68;
        public float m69;
        public float m70;
        public float m71;
        public float m72;
        public float m73;
        public float m74;
        public float m75;
        public float m76;
        public float m77;
        public float m78;
        public float m79;
        public float m80;
        public float m81;
        public float m82;
        public float m83;
        public float m84;
        public float m85;
        public float m86;
        public float m87;
        public float m88;
        public float m89;
        public float m90;
        public float m91;
        public float m92;
        public float m93;
        public float m94;
        public float m95;
        public float m96;
        public float m97;
        public float m98;
        public float m99;
        public float m100;
        /// <summary>
        /// ByValArray places the 400 bytes inline at offset 400, after the floats, which gives 400
        /// + 400 = 800 bytes in total. In managed code the field is only an array reference and
        /// stays null until an array is assigned.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValArray, SizeConst = 400)]
        public byte[] data;
    }
}
