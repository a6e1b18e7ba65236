' Lets the user select, drag, rotate, re-place and delete particle emitters in the editor scene,
' with each emitter stored in Particles under an integer key that is also its mesh name.
' ParticleInput runs per frame: it turns mouse picks into a selection, or into a gizmo drag that
' reapplies an offset to the base pose saved at press time. Holding the button on an emitter for
' more than 50 frames detaches it and starts slide mode. In slide mode the emission timer is
' stopped and SlideParticle runs from the slide timer. It moves the emitter to the surface under
' the cursor until a click drops it, either onto an actor or loose.
Imports System.IO
Imports MTV3D65
Module Effectparticles
    ''' <summary>
    ''' Sorted by key; mesh names are turned into these keys with Val, so a mesh whose name is not
    ''' numeric maps to key 0.
    ''' </summary>
    Public Particles As New SortedList(Of Integer, Emit)
    Public selectedparticle As Integer
    Public ParticleCount As Integer
    Public partie As TVParticleSystem
    Public Sub InitilizeParticles()
        ' Created once here; the folder scan below only fills the texture list box with the .dds
        ' file names and loads nothing.
        partie = Maker.TVcore.Scene.CreateParticleSystem("all")

        Dim dir As New DirectoryInfo(My.Application.Info.DirectoryPath & "\DDS\particles")
        Dim files() As FileInfo
        Dim file As FileInfo

        files = dir.GetFiles("*.dds") 'array of files
        For Each file In files
            MakerDisplay.ListBox6.Items.Add(file.Name)
        Next

    End Sub
    Public Sub ParticleInput()
        ' On release, a picked mesh becomes the selection only when its numeric name is a key in
        ' Particles; selectparticle ignores any other pick.
        If Input.globalclickup Then
            Maker.TVcore.CollisionResult = Maker.TVcore.Scene.MousePick(Input.tmpMouseX, Input.tmpMouseY, CONST_TV_OBJECT_TYPE.TV_OBJECT_MESH, CONST_TV_TESTTYPE.TV_TESTTYPE_ACCURATETESTING)
            If Maker.TVcore.CollisionResult.IsCollision Then
                selectparticle(Val(Maker.TVcore.CollisionResult.GetCollisionMesh.GetMeshName))
            End If
        End If
        ' A drag runs only after a press on a gizmo handle has set stuff.action and stuff.downed,
        ' and only while an emitter is selected.
        If stuff.downed And Not selectedparticle = Nothing And Particles.ContainsKey(selectedparticle) And Not stuff.action = "" Then
            ' The offset scales with zoom, e.g. the mouse moved 100 pixels right at zoom 100 gives
            ' 100 * 1 / 50 = 2 units; only the horizontal movement is used, even for the y and z
            ' axes.
            Dim dragx As Single = CType((Input.tmpMouseX - stuff.stx) * (Input.zzoom / 100) / 50, Single)
            Dim dragy As Single = CType((Input.tmpMouseY - stuff.sty) * (Input.zzoom / 100) / 50, Single)
            ' Rotation uses the raw pixel offset, unscaled by zoom.
            Dim vstep As Single = (Input.tmpMouseX - stuff.stx)
            ' Resetting to the base pose each frame makes the offset absolute from the press point
            ' rather than adding up over frames.
            Particles(selectedparticle).RestoreBase()
            If Not Animation.islocked Then
                Select Case stuff.action
                    Case "x"
                        Dim p As TV_3DVECTOR = Maker.TVcore.globals.Vector3(dragx, 0, 0)
                        PositionSelectedParticle(p)
                    Case "y"
                        Dim p As TV_3DVECTOR = Maker.TVcore.globals.Vector3(0, dragx, 0)
                        PositionSelectedParticle(p)
                    Case "z"
                        Dim p As TV_3DVECTOR = Maker.TVcore.globals.Vector3(0, 0, dragx)
                        PositionSelectedParticle(p)
                    Case "csx"
                        Dim q As TV_3DQUATERNION = stuff.Rotateify(Maker.TVcore.globals.Vector3(vstep, 0, 0))
                        RotateSelectedParticle(q)
                    Case "csy"
                        Dim q As TV_3DQUATERNION = stuff.Rotateify(Maker.TVcore.globals.Vector3(0, vstep, 0))
                        RotateSelectedParticle(q)
                    Case "csz"
                        Dim q As TV_3DQUATERNION = stuff.Rotateify(Maker.TVcore.globals.Vector3(0, 0, vstep))
                        If vstep > 0 Then
                            Dim a As Integer = 0
                        End If
                        RotateSelectedParticle(q)
                End Select
            End If
        End If


        If Input.button1 And TVcore.onscreen Then
            ' A press on a mesh whose name is not an emitter key counts as a gizmo handle, and its
            ' name ("x", "csy" and so on) becomes the drag action.
            TVcore.CollisionResult = TVcore.Scene.MousePick(Input.tmpMouseX, Input.tmpMouseY, CONST_TV_OBJECT_TYPE.TV_OBJECT_MESH, 3)
            If Not stuff.downed Then
                If TVcore.CollisionResult.IsCollision() Then
                    stuff.stx = Input.tmpMouseX
                    stuff.sty = Input.tmpMouseY
                    Dim s As String = TVcore.CollisionResult.GetCollisionMesh.GetMeshName
                    If Not Particles.ContainsKey(Val(s)) Then
                        stuff.action = s
                        stuff.downed = True
                        If Particles.ContainsKey(selectedparticle) Then
                            ' Saves the current pose as the base that RestoreBase goes back to
                            ' during the drag.
                            Particles(selectedparticle).SetBase()
                        End If
                    End If
                End If
            End If

            ' Counts frames the button stays down over a mesh with no drag active; past 50 frames
            ' on an emitter it is detached and slide mode begins.
            If TVcore.CollisionResult.IsCollision And Not stuff.downed Then
                stuff.holdcount = stuff.holdcount + 1
                If stuff.holdcount > 50 And stuff.action = "" Then
                    Dim picked As Integer = Val(TVcore.CollisionResult.GetCollisionMesh.GetMeshName)
                    If Particles.ContainsKey(picked) Then
                        If TVcore.InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_LEFTCONTROL) Then
                            selectparticle(picked)
                            Particles(picked).Dissconnect()
                            stuff.holdcount = 0
                            startParticleSlide()
                        Else
                            selectparticle(picked)
                            Particles(picked).Dissconnect()
                            stuff.holdcount = 0
                            startParticleSlide()
                        End If
                    End If
                End If
            End If
        End If
        ' Any release ends the drag and resets the hold counter, so the next press starts fresh.
        If Input.globalclickup Then
            stuff.holdcount = 0
            stuff.downed = False
            stuff.action = ""

        End If

        ' Delete acts on the last selected key even if nothing was picked this frame.
        If Input.iskeyup(CONST_TV_KEY.TV_KEY_DELETE) Then
            If Particles.ContainsKey(selectedparticle) Then
                Particles(selectedparticle).Destroy()
            End If


        End If

    End Sub
    Public Sub PositionSelectedParticle(ByVal p As TV_3DVECTOR)
        Particles(selectedparticle).MoveRelative(p)
    End Sub
    Public Sub RotateSelectedParticle(ByVal q As TV_3DQUATERNION)
        ' Combines the new rotation with the emitter's current orientation and stores the result,
        ' so repeated calls build on each other.
        TVcore.tvMath.TVQuaternionMultiply(q, q, Particles(selectedparticle).Quaternion)
        Particles(selectedparticle).Quaternion = q
    End Sub
    ''' <summary>
    ''' Selecting an emitter clears the object selection, attaches the marker sphere to the emitter
    ''' and saves its base pose for later drags.
    ''' </summary>
    Public Sub selectparticle(ByVal n As Integer)
        If Particles.ContainsKey(n) Then
            selectedparticle = n
            monsterstuff.selectedobject = Nothing
            stuff.msphere.ConnectToParticle(n)
            Particles(n).SetBase()
        End If
    End Sub

    Public Sub startParticles()
        For Each p As KeyValuePair(Of Integer, Emit) In Particles
            p.Value.Toggle(True)
        Next
    End Sub
    Public Sub endParticles()
        For Each p As KeyValuePair(Of Integer, Emit) In Particles
            p.Value.Toggle(False)
        Next
        ' Also detaches the marker sphere from any emitter.
        stuff.msphere.ConnectSphere(0, 0)
    End Sub
    ''' <summary>
    ''' When the animation is locked nothing happens, so the emitter stays where it is.
    ''' </summary>
    Public Sub startParticleSlide()
        If Not Animation.islocked Then
            MakerDisplay.ParticleTimer.Stop()
            For Each p As KeyValuePair(Of Integer, Emit) In Particles
                p.Value.Toggle(False)
            Next
            MakerDisplay.ParticleSlideTimer.Start()
        End If

    End Sub
    Public Sub endParticleSlide()
        MakerDisplay.ParticleSlideTimer.Stop()

        ' Restarts emission on every emitter, not only the one that was slid.
        For Each p As KeyValuePair(Of Integer, Emit) In Particles
            p.Value.Toggle(True)
        Next
        MakerDisplay.ParticleTimer.Start()
    End Sub
    Public Sub SlideParticle()
        Try
            If TVcore.onscreen Then

                SyncLock monsterstuff.Objects
                    ' Read once so the release is handled the same way all through this pass.
                    Dim clicked As Boolean = Input.globalclickup
                    ' The ground object is enabled only for this pick and the marker sphere
                    ' hidden, so the cursor can hit the ground but not the sphere; both are
                    ' restored right after.
                    monsterstuff.groundobject.Enable(True)
                    Dim wasvisible As Boolean = stuff.msphere.Visable
                    stuff.msphere.Visable = False
                    TVcore.CollisionResult = TVcore.Scene.MousePick(Input.tmpMouseX, Input.tmpMouseY, 9, 3)
                    stuff.msphere.Visable = wasvisible


                    monsterstuff.groundobject.Enable(False)
                    If TVcore.CollisionResult.IsCollision Then
                        ' The impact point is snapped by positionsnap on each axis before it is
                        ' used.
                        Dim p As TV_3DVECTOR = Input.ptrim(TVcore.CollisionResult.GetCollisionImpact, Maker.TVcore.globals.Vector3(stuff.positionsnap, stuff.positionsnap, stuff.positionsnap))
                        Dim Normal As TV_3DVECTOR = TVcore.CollisionResult.GetCollisionNormal
                        If Particles.ContainsKey(selectedparticle) Then
                            Particles(selectedparticle).Position = p
                            ' Pointing the mesh at impact + normal and then turning it 90 degrees
                            ' about X orients the emitter from the surface normal; that
                            ' orientation is copied into Quaternion and saved as the base.
                            TVcore.tvMath.TVVec3Add(Normal, p, Normal)
                            Particles(selectedparticle).emesh.LookAtPoint(Normal, False)
                            Particles(selectedparticle).emesh.RotateX(90, True)
                            Particles(selectedparticle).Quaternion = Particles(selectedparticle).emesh.GetQuaternion
                            Particles(selectedparticle).SetBase()
                            If clicked Then
                                If TVcore.CollisionResult.GetCollisionObjectType = CONST_TV_OBJECT_TYPE.TV_OBJECT_ACTOR Then
                                    ' Actor names are read as integer keys into
                                    ' monsterstuff.Objects.
                                    Dim n As Integer = Val(TVcore.CollisionResult.GetCollisionActor.GetName)
                                    Dim loc As New Animation.PnQ
                                    loc.Position = Particles(selectedparticle).Position
                                    loc.Quaternion = Particles(selectedparticle).Quaternion
                                    ' Converts the world pose into one relative to the actor
                                    ' before connecting, so the emitter stays where it was dropped
                                    ' once it follows the actor.
                                    loc = Input.RealativeLoc(monsterstuff.Objects(n), loc)
                                    Particles(selectedparticle).ConnectTo(monsterstuff.Objects(n))
                                    Particles(selectedparticle).Quaternion = loc.Quaternion
                                    Particles(selectedparticle).Position = loc.Position
                                    Particles(selectedparticle).SetBase()
                                Else

                                    ' Releasing over a non-actor surface leaves the emitter
                                    ' unattached at the snapped point.
                                    Particles(selectedparticle).Dissconnect()

                                End If

                            End If
                        End If
                    Else
                        If clicked Then
                            If Particles.ContainsKey(selectedparticle) Then
                                Particles(selectedparticle).emesh.Update()
                            End If
                        End If
                    End If

                    ' A click ends slide mode and restarts emission and the emission timer.
                    If clicked Then
                        MakerDisplay.ParticleSlideTimer.Stop()
                        endParticleSlide()
                        MakerDisplay.ParticleTimer.Start()
                    End If

                End SyncLock
            End If
        Catch ex As Exception
            ' Any error during the slide also ends slide mode, so emission is resumed before the
            ' message is shown.
            endParticleSlide()
            MsgBox("Epic FAIL: " & ex.Message)
        End Try
    End Sub
    Public Sub NewParticle()
    End Sub
End Module
