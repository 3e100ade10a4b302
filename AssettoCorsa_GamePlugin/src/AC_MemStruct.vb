' Declares value types whose fields mirror, in order and size, the blocks of a shared memory
' region, so that interop marshalling can copy raw bytes straight into them. Three page structures
' hold physics, static session data and graphics data. A fourth structure gathers fields from all
' three into one record. Every page uses sequential layout with 4-byte packing, so any change to a
' field's type, position, or fixed array or string length shifts every later offset and misreads
' the rest of the block.
Imports System.Runtime.InteropServices

Public Class AC_MemStruct

#Region "common structures"

    ''' <summary>
    ''' Three singles with no padding, so it takes 12 bytes wherever it is embedded; Dim members of
    ''' a structure are public.
    ''' </summary>
    Public Structure mVec
        Dim X, Y, Z As Single
    End Structure

    ''' <summary>
    ''' Four singles, 16 bytes inline, read purely by position, so the front left, front right, rear
    ''' left, rear right order must not change.
    ''' </summary>
    Public Structure Tyres
        Public Front_Left As Single
        Public Front_Right As Single
        Public Rear_Left As Single
        Public Rear_Right As Single
    End Structure
#End Region

#Region "Physics"
    ''' <summary>
    ''' Sequential layout makes declaration order the memory order, and Pack:=4 caps alignment at
    ''' four bytes; every field here is a 4-byte scalar or built from them, so no padding falls
    ''' between fields.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=4)> Public Structure SPageFilePhysics
        Public packetId As Int32
        Public gas As Single
        Public brake As Single
        Public fuel As Single
        Public gear As Int32
        Public rpms As Int32
        Public steerAngle As Single
        Public speedKmh As Single

        Public velocity As mVec
        Public accG As mVec

        Public wheelSlip As Tyres
        Public wheelLoad As Tyres

        Public wheelsPressure As Tyres

        Public wheelAngularSpeed As Tyres

        Public tyreWear As Tyres
        Public tyreDirtyLevel As Tyres

        Public tyreCoreTemperature As Tyres

        Public camberRAD As Tyres
        Public suspensionTravel As Tyres
        Public drs As Single
        Public tc As Single
        Public heading As Single
        Public pitch As Single
        Public roll As Single
        Public cgHeight As Single

        ''' <summary>
        ''' ByValArray stores the elements inline rather than as a pointer, and SizeConst fixes the
        ''' count: five singles take 20 bytes, and when reading from unmanaged memory the marshaller
        ''' creates an array of exactly that length.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5)> _
        Public carDamage() As Single

        Public numberOfTyresOut As Int32
        Public pitLimiterOn As Int32
        Public abs As Single
        Public kersCharge As Single
        Public kersInput As Single
        Public autoShifterOn As Int32

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
        Public rideHeight() As Single

        Public turboBoost As Single
        Public ballast As Single
        Public airDensity As Single
        Public airTemp As Single
        Public roadTemp As Single

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> _
        Public localAngularVel() As Single
        Public finalFF As Single
        Public performanceMeter As Single

        Public engineBrake As Int32
        Public ersRecoveryLevel As Int32
        Public ersPowerLevel As Int32
        Public ersHeatCharging As Int32
        Public ersIsCharging As Int32
        Public kersCurrentKJ As Single

        Public drsAvailable As Int32
        Public drsEnabled As Int32

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
        Public brakeTemp() As Single

        Public clutch As Single

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
        Public tyreTempI() As Single

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
        Public tyreTempM() As Single

        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
        Public tyreTempO() As Single

        Public isAIControlled As Int32

        ''' <summary>
        ''' Twelve singles per array, 48 bytes each, the size of four mVec values end to end; the
        ''' three arrays are consecutive, so changing any count moves brakeBias and LocalVelocity.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)> _
        Public tyreContactPoint() As Single
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)> _
        Public tyreContactNormal() As Single
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)> _
        Public tyreContactHeading() As Single

        Public brakeBias As Single
        Public LocalVelocity As mVec
    End Structure
#End Region

#Region "static data"
    <StructLayout(LayoutKind.Sequential, Pack:=4)> Public Structure SPageFileStatic
        ''' <summary>
        ''' ByValTStr embeds the string as a fixed buffer of SizeConst characters inside the
        ''' structure; reading stops at the first null, and on writing a longer string is cut to
        ''' leave room for the terminator.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=10)> _
        Public smVersion As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=10)> _
        Public acVersion As String
        Public numberOfSessions As Int32
        Public numCars As Int32
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=10)> _
        Public carModel As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=10)> _
        Public track As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=10)> _
        Public playerName As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=10)> _
        Public playerSurname As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=10)> _
        Public playerNick As String
        Public sectorCount As Int32

        Public maxTorque As Single
        Public maxPower As Single
        Public maxRpm As Int32
        Public maxFuel As Single

        Public suspensionMaxTravel As Tyres
        Public tyreRadius As Tyres
    End Structure
#End Region

#Region "graphics"
    <StructLayout(LayoutKind.Sequential, Pack:=4)> Public Structure SPageFileGraphic
        Public packetId As Int32
        Public status As Int32
        Public session As Int32
        ''' <summary>
        ''' These four 10-character buffers take the same space whatever text they hold, which keeps
        ''' completedLaps at a fixed offset after them.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=10)> Public currentTime As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=10)> Public lastTime As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=10)> Public bestTime As String
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=10)> Public split As String

        Public completedLaps As Int32
        Public position As Int32

        Public iCurrentTime As Int32
        Public iLastTime As Int32
        Public iBestTime As Int32

        Public sessionTimeLeft As Single
        Public distanceTraveled As Single
        Public isInPit As Int32
        Public currentSectorIndex As Int32
        Public lastSectorTime As Int32
        Public numberOfLaps As Int32
        ''' <summary>
        ''' A 32-character buffer, unlike the 10-character text fields above; if its length differs
        ''' from the source, replayTimeMultiplier and every later field are read from the wrong
        ''' bytes.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, sizeconst:=32)> Public tyreCompound As String
        Public replayTimeMultiplier As Single
        Public normalizedCarPosition As Single
        Public carCoordinates As mVec
    End Structure
#End Region

#Region "Assetto Corsa MMF Struct"
    ' main mmf to read game info into
    <StructLayout(LayoutKind.Sequential, Pack:=4)> Public Structure AC_MMF
        ''' <summary>
        ''' Reuses names from the three pages but has its own layout: carModel and track are 32
        ''' characters here against 10 in SPageFileStatic, and isInPit and drs have different
        ''' widths. So it cannot be filled by copying a page's bytes, and each field has to be
        ''' assigned on its own.
        ''' </summary>
        Public packetId As Int32
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=32)> Public carModel As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=32)> Public track As String
        Public maxTorque As Single
        Public maxPower As Single
        Public gear As Int32
        Public rpms As Int32
        Public maxRpm As Int32
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=10)> Public currentTime As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=10)> Public lastTime As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=10)> Public bestTime As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=10)> Public split As String
        Public gas As Single
        Public brake As Single
        Public fuel As Single
        Public maxFuel As Single
        Public speed As Single
        Public completedLaps As Int32
        Public position As Int32
        Public numCars As Int32
        Public numberOfLaps As Int32
        Public iCurrentTime As Int32
        Public iLastTime As Int32
        Public iBestTime As Int32
        Public accG As mVec
        Public suspensionTravel As Tyres
        Public wheelSlip As Tyres
        Public wheelLoad As Tyres
        Public suspensionMaxTravel As Tyres
        Public distanceTraveled As Single
        ''' <summary>
        ''' A single byte where the graphics page uses Int32; with Pack:=4 the following Int32 is
        ''' aligned to the next multiple of four, leaving three padding bytes.
        ''' </summary>
        Public isInPit As Byte
        Public currentSector As Int32
        Public currentSectorTime As Int32
        Public sectorCount As Int32
        Public wheelsPressure As Tyres
        ''' <summary>
        ''' Also one byte, followed by three padding bytes before the Single tc; assigning the
        ''' physics page's Single drs here needs a narrowing conversion.
        ''' </summary>
        Public drs As Byte
        Public tc As Single
        Public heading As Single
        Public pitch As Single
        Public roll As Single
    End Structure
#End Region
End Class
