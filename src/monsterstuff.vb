' Holds the part table Objects, keyed by integer, together with the counter wobjectcount and the
' setup and teardown routines for a creation. ClearMonster empties parts, particles and animation
' data but keeps the ground and engine. destroyallstuff also destroys the ground mesh and releases
' the engine. The Monster class adds parts from TVA files.
Imports MTV3D65

Public Module monsterstuff
    Public monsterstarted As Boolean = False
    Public Objects As New SortedList(Of Integer, things)
    Public wobjectcount As Integer
    Public selectedobject As Integer
    Public groundobject As TVMesh
    Public BigM As Monster
    Public partmoving As Boolean
    Public Sub ClearMonster()
        ' The selection is reset to 0 before the parts it could point to are destroyed.
        selectobject(0)
        SyncLock Objects
            ' Keys are scanned from 1 to wobjectcount, so a part is destroyed only if its key is
            ' within that range. The list is then cleared and the counter reset. Particles follow
            ' the same pattern.
            For i = 1 To wobjectcount
                If Objects.ContainsKey(i) Then Objects(i).destroy()
            Next
            wobjectcount = 0
            Objects.Clear()
        End SyncLock
        SyncLock Effectparticles.Particles
            For i = 1 To Effectparticles.ParticleCount
                If Effectparticles.Particles.ContainsKey(i) Then
                    Effectparticles.Particles(i).Destroy()

                End If

            Next
            Effectparticles.ParticleCount = 0
            Effectparticles.Particles.Clear()
        End SyncLock
        ClearAnimationData()
    End Sub
    Public Sub destroyallstuff()
        MakerDisplay.stopothertimers()
        SyncLock Objects
            ' groundobject must exist here, since it is destroyed unconditionally; nostartmonster
            ' is the code that creates it.
            groundobject.Destroy()
            For i = 1 To wobjectcount
                If Objects.ContainsKey(i) Then Objects(i).destroy()

            Next
            wobjectcount = 0
            Objects.Clear()
            BigM = Nothing
        End SyncLock

        Engine.ReleaseAll()
    End Sub
    Public Sub startnewmonster()
        ' The monsterstarted flag makes setup run only once, while later calls just reshow and
        ' focus the form.
        If monsterstarted = False Then
            monsterstarted = True

            intMonsterSphere()
            IntMonsterbase()
            IntMonsterParts()
            BigM = New Monster
        End If


        FocusHeight = 0
        MakerDisplay.Show()
        MakerDisplay.Display.Focus()
    End Sub

    Public Sub nostartmonster()

        intMonsterSphere()
        IntMonsterbase()
        IntMonsterParts()
        BigM = New Monster
        ' The ground mesh is loaded disabled, and CheckBox9 turns it on.
        groundobject = Scene.CreateMeshBuilder("monsterground")
        groundobject.LoadTVM(AppPath + "\data\monsterground.tvm", True, False)
        groundobject.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
        groundobject.SetMaterial(MFact.CreateLightMaterial(0.2, 0.1, 0.1, 0.9, 0.7, 0, "meh"))
        groundobject.SetScale(0.5, 0.5, 0.5)
        groundobject.Enable(False)
        groundobject.SetAlphaTest(True)
    End Sub
    Public Sub IntMonsterbase()


    End Sub
    Public Sub IntMonsterParts()
        MakerDisplay.PartsList.Enabled = True
        MakerDisplay.PartsList.Items.Clear()
        Dim folderlocation As New IO.DirectoryInfo(My.Application.Info.DirectoryPath & "\TVA\")
        Dim partFile As IO.FileInfo
        ' Lists every .tva file in the TVA folder except the three excluded names.
        For Each partFile In folderlocation.GetFiles("*.tva")
            If partFile.Name <> "pixel.tva" And _
            "8bitNormish.tva" <> partFile.Name And _
            "8bitNormishete.tva" <> partFile.Name Then
                MakerDisplay.PartsList.Items.Add(partFile.Name)
            End If
        Next
    End Sub
End Module

Public Class Monster
    Public TheBase As things
    Public index As Integer

    ''' <summary>
    ''' Builds a part from the named TVA file, gives it the mat2 material, and selects it by its
    ''' index.
    ''' </summary>
    Public Sub addpart(ByVal filename As String)
        Dim newpart As New things
        newpart.ActorCreate(AppPath & "\TVA\" & filename)
        newpart.myMaterial = mat2
        newpart.filename = filename
        selectobject(newpart.index)
    End Sub
    Public Sub AddAnimate()
        wobjectcount += 1
    End Sub
End Class
