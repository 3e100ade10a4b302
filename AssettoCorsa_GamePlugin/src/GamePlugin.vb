Imports System.IO.MemoryMappedFiles
Imports System.Runtime.InteropServices

''' <summary>
''' Assetto Corsa by memory map: Process_MemoryMap reads the game's physics page.
''' </summary>
Public Class GamePlugin
    Implements IPlugin_Game

    ''' <summary>
    ''' Last page copied by Process_MemoryMap. Every getter below reads this snapshot, so their
    ''' values change only when Process_MemoryMap is called again.
    ''' </summary>
    Private physics As AC_MemStruct.SPageFilePhysics

    Public Sub Process_MemoryMap() Implements IPlugin_Game.Process_MemoryMap
        ' The buffer is sized to the marshaled size of the page structure, so one read from offset
        ' 0 covers exactly one page.
        Dim bytes(Marshal.SizeOf(GetType(AC_MemStruct.SPageFilePhysics)) - 1) As Byte
        ' OpenExisting throws if no mapping with this name exists, as happens when the game is not
        ' running. The map and view are closed before parsing, so the parsing below works on a
        ' private copy of the bytes.
        Using map = MemoryMappedFile.OpenExisting("Local\acpmf_physics"), view = map.CreateViewStream()
            view.Read(bytes, 0, bytes.Length)
        End Using
        ' Pinning keeps the garbage collector from moving the array while PtrToStructure reads it
        ' through a raw address. The pin is released right after.
        Dim handle = GCHandle.Alloc(bytes, GCHandleType.Pinned)
        physics = CType(Marshal.PtrToStructure(handle.AddrOfPinnedObject(), GetType(AC_MemStruct.SPageFilePhysics)), AC_MemStruct.SPageFilePhysics)
        handle.Free()
    End Sub

    Public Function Get_PitchMemMap() As Double Implements IPlugin_Game.Get_PitchMemMap
        ' The Single field widens to Double exactly, so 0.25 stays 0.25.
        Return physics.pitch
    End Function

    Public Function Get_RollMemMap() As Double Implements IPlugin_Game.Get_RollMemMap
        Return physics.roll
    End Function

    Public Function Get_YawMemMap() As Double Implements IPlugin_Game.Get_YawMemMap
        Return physics.heading
    End Function

    ''' <summary>accG: X sideways, Y up, Z forward.</summary>
    Public Function Get_SurgeMemMap() As Double Implements IPlugin_Game.Get_SurgeMemMap
        ' Surge is the forward axis Z, sway is X and heave is Y. With accG (0.5, 1.0, -0.75),
        ' surge gives -0.75, sway 0.5 and heave 1.0.
        Return physics.accG.Z
    End Function

    Public Function Get_SwayMemMap() As Double Implements IPlugin_Game.Get_SwayMemMap
        Return physics.accG.X
    End Function

    Public Function Get_HeaveMemMap() As Double Implements IPlugin_Game.Get_HeaveMemMap
        Return physics.accG.Y
    End Function

    ''' <summary>In the thread's culture, which GameTelemetry parses it back with.</summary>
    Public Function Get_Dash1_Output() As String Implements IPlugin_Game.Get_Dash1_Output
        ' With a comma decimal separator, 123.5 gives "Speed, 123,5" instead of "Speed, 123.5".
        Return "Speed, " & physics.speedKmh.ToString()
    End Function

    ''' <summary>
    ''' One method serves every listed interface member, so the extras, the outputs and the hook
    ''' values all read 0.
    ''' </summary>
    Public Function Zero() As Double Implements IPlugin_Game.Get_Extra1MemMap, IPlugin_Game.Get_Extra2MemMap, IPlugin_Game.Get_Extra3MemMap,
        IPlugin_Game.Get_PitchOutput, IPlugin_Game.Get_RollOutput, IPlugin_Game.Get_YawOutput, IPlugin_Game.Get_SurgeOutput, IPlugin_Game.Get_SwayOutput,
        IPlugin_Game.Get_HeaveOutput, IPlugin_Game.Get_Extra1Output, IPlugin_Game.Get_Extra2Output, IPlugin_Game.Get_Extra3Output,
        IPlugin_Game.Get_PitchMemHook, IPlugin_Game.Get_RollMemHook, IPlugin_Game.Get_YawMemHook, IPlugin_Game.Get_SurgeMemHook, IPlugin_Game.Get_SwayMemHook,
        IPlugin_Game.Get_HeaveMemHook, IPlugin_Game.Get_Extra1MemHook, IPlugin_Game.Get_Extra2MemHook, IPlugin_Game.Get_Extra3MemHook
        Return 0
    End Function

    ''' <summary>
    ''' Starting, ending and hook processing need no work here.
    ''' </summary>
    Public Sub NoAction() Implements IPlugin_Game.GameStart, IPlugin_Game.GameEnd, IPlugin_Game.Process_MemoryHook
    End Sub

    ''' <summary>
    ''' Packets are ignored, because motion data comes only from shared memory.
    ''' </summary>
    Public Sub Process_PacketRecieved(sData As String) Implements IPlugin_Game.Process_PacketRecieved
    End Sub

    ''' <summary>No game files are changed.</summary>
    Public ReadOnly Property RequiresPatchingPath As Boolean Implements IPlugin_Game.RequiresPatchingPath
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Reports success without touching any files, which matches RequiresPatchingPath returning
    ''' False.
    ''' </summary>
    Public Function PatchGame(path As String, ip As String) As Boolean Implements IPlugin_Game.PatchGame
        Return True
    End Function

    Public Sub UnPatchGame(path As String) Implements IPlugin_Game.UnPatchGame
    End Sub

    Public ReadOnly Property ProcessName As String Implements IPlugin_Game.ProcessName
        Get
            Return "acs"
        End Get
    End Property

    Public ReadOnly Property Enable_MemoryMap As Boolean Implements IPlugin_Game.Enable_MemoryMap
        Get
            ' Turns on the memory-map path served by Process_MemoryMap.
            Return True
        End Get
    End Property

    Public ReadOnly Property Enable_MemoryHook As Boolean Implements IPlugin_Game.Enable_MemoryHook
        Get
            ' The hook path stays off, and Process_MemoryHook does nothing.
            Return False
        End Get
    End Property
End Class
