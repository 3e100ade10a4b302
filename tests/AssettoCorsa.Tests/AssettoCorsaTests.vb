Imports System.IO.MemoryMappedFiles
Imports System.Runtime.InteropServices
Imports AssettoCorsa_GamePlugin

Public Class AssettoCorsaTests

    ''' <summary>
    ''' Builds a physics page in this process, publishes it under the name the plugin opens, and
    ''' then checks each motion getter and the dash text.
    ''' </summary>
    <Fact>
    Public Sub PhysicsPageBecomesMotionValues()
        ' The game's page, created in this process as Mono keeps named maps inside one process.
        Dim physics As New AC_MemStruct.SPageFilePhysics With {.pitch = 0.25F, .roll = -0.125F, .heading = 1.5F, .speedKmh = 123.5F}
        ' Each axis gets a distinct value, so a swapped axis fails the assertion.
        physics.accG.X = 0.5F
        physics.accG.Y = 1.0F
        physics.accG.Z = -0.75F
        ' The structure is marshaled through an unmanaged buffer to get the same byte layout that
        ' PtrToStructure reads back inside the plugin.
        Dim size = Marshal.SizeOf(physics)
        Dim bytes(size - 1) As Byte
        Dim buffer = Marshal.AllocHGlobal(size)
        Marshal.StructureToPtr(physics, buffer, False)
        Marshal.Copy(buffer, bytes, 0, size)
        Marshal.FreeHGlobal(buffer)

        ' The map must stay open while the plugin reads. If it were disposed first, OpenExisting
        ' would find no mapping.
        Using map = MemoryMappedFile.CreateNew("Local\acpmf_physics", size)
            Using view = map.CreateViewStream()
                view.Write(bytes, 0, size)
            End Using
            Dim plugin As IPlugin_Game = New GamePlugin()

            plugin.Process_MemoryMap()

            ' The order is pitch, roll, heading, accG Z, X, Y, then three extras that are always
            ' 0. These values are exact in Single, so the Double comparison is exact.
            Assert.Equal({0.25, -0.125, 1.5, -0.75, 0.5, 1.0, 0, 0, 0}, {plugin.Get_PitchMemMap(), plugin.Get_RollMemMap(), plugin.Get_YawMemMap(),
                plugin.Get_SurgeMemMap(), plugin.Get_SwayMemMap(), plugin.Get_HeaveMemMap(), plugin.Get_Extra1MemMap(), plugin.Get_Extra2MemMap(), plugin.Get_Extra3MemMap()})
            ' This expectation holds only under a culture whose decimal separator is a dot.
            Assert.Equal("Speed, 123.5", plugin.Get_Dash1_Output())
        End Using
    End Sub

    ''' <summary>
    ''' Round-trips the static and graphics pages to check that their strings survive marshaling
    ''' alongside the neighbouring numbers.
    ''' </summary>
    <Fact>
    Public Sub StaticAndGraphicsPagesCarryTheirTextInline()
        Dim page As New AC_MemStruct.SPageFileStatic With {.carModel = "ks_audi", .numCars = 3}
        Dim graphic As New AC_MemStruct.SPageFileGraphic With {.tyreCompound = "Soft", .position = 2}

        Dim staticBack = ThroughMemory(page)
        Dim graphicBack = ThroughMemory(graphic)

        Assert.Equal({"ks_audi", "3", "Soft", "2"}, {staticBack.carModel, staticBack.numCars.ToString(), graphicBack.tyreCompound, graphicBack.position.ToString()})
    End Sub

    ''' <summary>A page written to unmanaged memory and read back, as from the game's shared memory.</summary>
    Private Shared Function ThroughMemory(Of T)(page As T) As T
        Dim buffer = Marshal.AllocHGlobal(Marshal.SizeOf(page))
        ' False is passed because the buffer is freshly allocated and holds no earlier structure
        ' to release.
        Marshal.StructureToPtr(page, buffer, False)
        ' Assigning to the function name sets the result, so FreeHGlobal still runs before the
        ' function returns.
        ThroughMemory = CType(Marshal.PtrToStructure(buffer, GetType(T)), T)
        Marshal.FreeHGlobal(buffer)
    End Function
End Class
