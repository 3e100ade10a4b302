namespace GameEngine
{
    /// <summary>
    /// The nine serial interfaces, as indices into Settings.interfaces.
    /// </summary>
    public enum Inters { main, second, third, fourth, fifth, sixth, seventh, eighth, ninth }

    /// <summary>
    /// Platform models (Settings.modelPlatform): 2DOF, 2DOF tl, 3DOF, 4DOF, 6DOF, and no platform.
    /// </summary>
    public enum ModPl { plM2, plM2M4, plM3, plM4, plM6, plNone }

    /// <summary>
    /// Device tiles: main (2DOF) platform, 3DOF, 4DOF, 6DOF, belts and wind.
    /// </summary>
    public enum Devs { D2main, D3DOF, D4DOF, D6DOF, Dbelts, Dwind }
}
