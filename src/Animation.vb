' Six-frame keyframe animation for a creature built from parts in monsterstuff.Objects and
' particle emitters in Effectparticles.Particles. Each frame holds a pose snapshot (position,
' scale, quaternion) per part key and per emitter key. SetFrame captures these snapshots from the
' scene and getFrame writes them back. BaseFrame, captured by IntFrames, is the reference pose:
' SaveAnimation writes only poses that differ from it, and LoadAnimation rebuilds frames from it
' before applying saved lines. Playback must run in order: StartPlayback turns parts into
' parent-attached meshes, then PlaybackUpdate with GetFrameLerp and PlaybackRender loop frames
' 0..5, and Endplayback undoes the attachment and restores CurrentFrame.
Imports MTV3D65
Imports System.IO
Module Animation
    ''' <summary>
    ''' Separate viewport and orbit camera for the animation view; AniCamUpdate copies AniCam's
    ''' matrix into the main Camera each update.
    ''' </summary>
    Public AniView As TVViewport
    Public AniCam As TVCamera
    ''' <summary>
    ''' Indices 0 to 5 give six frames, the only range every loop and wrap in this module uses.
    ''' </summary>
    Public Frames(5) As MonsterFrame
    ''' <summary>
    ''' True while a handle drag is in progress; it is set on the pick that starts the drag and
    ''' cleared on every mouse release.
    ''' </summary>
    Public anidowned As Boolean

    ''' <summary>
    ''' Which Loader.Anis slot is being edited; the enum values double as the indices into that slot
    ''' array.
    ''' </summary>
    Public CurrentAnimation As WorkingAni
    ''' <summary>
    ''' IntFrames assigns BaseFrame itself here, so both names refer to one object rather than a
    ''' copy.
    ''' </summary>
    Public Copyframe As MonsterFrame
    ''' <summary>
    ''' Frame under edit; release, load, smoothing and end of playback all write it back to or read
    ''' it from the scene.
    ''' </summary>
    Public CurrentFrame As Integer
    Public OverallSpeed As Single
    ''' <summary>
    ''' World-space copies of Frames filled by GlobalizeAnimation and consumed by
    ''' GlobalGetFrameLerp.
    ''' </summary>
    Public GlobalFrames(5) As MonsterFrame
    ''' <summary>
    ''' Reference pose captured when frames are initialised; saved data is stored as differences
    ''' from it.
    ''' </summary>
    Public BaseFrame As MonsterFrame
    ''' <summary>
    ''' Frame the playback is leaving; PlaybackLerp (0 to below 1) is the blend toward nextframe.
    ''' </summary>
    Public PlaybackFrame As Integer
    Public PlaybackLerp As Single
    ''' <summary>
    ''' Neighbour of PlaybackFrame, wrapping 5 to 0 so the six frames play as a loop.
    ''' </summary>
    Public nextframe As Integer
    ''' <summary>
    ''' Mirrors the last setlock call.
    ''' </summary>
    Public islocked As Boolean
    ''' <summary>
    ''' Slot names are used as they stand; each value picks one entry of Loader.Anis and one
    ''' indicator box in checkanimationdata.
    ''' </summary>
    Enum WorkingAni
        idle = 0
        walk = 1
        b = 2
        a = 3
        trick = 4
        die = 5
    End Enum
    ''' <summary>
    ''' One keyframe: part poses keyed by part id, emitter poses keyed by emitter id, a playback
    ''' speed and an optional sound name.
    ''' </summary>
    Class MonsterFrame
        Public Index As Integer
        ''' <summary>
        ''' Keys match monsterstuff.Objects keys; SaveAnimation and the lerp routines index these
        ''' lists by those keys, and the SortedList indexer throws on any key not present.
        ''' </summary>
        Public OinFrame As New SortedList(Of Integer, PnQ)
        ''' <summary>
        ''' Keys match Effectparticles.Particles keys, with the same lookup rule as OinFrame.
        ''' </summary>
        Public PinFrame As New SortedList(Of Integer, PnQ)
        ''' <summary>
        ''' Scales how fast playback moves from this frame to the next; see PlaybackUpdate.
        ''' </summary>
        Public Speed As Single = 1
        Public soundtomake As String
        ''' <summary>
        ''' Deep copy: each pose is duplicated through PnQ.Dupe, so editing the copy's PnQ objects
        ''' leaves the source frame untouched.
        ''' </summary>
        Public Function Dupe(ByVal newindex As Integer) As MonsterFrame
            Dupe = New MonsterFrame
            Dupe.Speed = Speed
            Dupe.Index = newindex
            Dupe.soundtomake = soundtomake
            Dim de As KeyValuePair(Of Integer, PnQ)

            For Each de In OinFrame
                Dupe.OinFrame.Add(de.Key, de.Value.Dupe)
            Next
            Dim dep As KeyValuePair(Of Integer, PnQ)

            For Each dep In PinFrame
                Dupe.PinFrame.Add(dep.Key, dep.Value.Dupe)
            Next
        End Function
    End Class


    ''' <summary>
    ''' Pose of one part or emitter in one frame; it is a class, so frame lists hand out shared
    ''' references that can be edited in place.
    ''' </summary>
    Class PnQ
        Public Quaternion As TV_3DQUATERNION
        Public Position As TV_3DVECTOR
        Public Scale As TV_3DVECTOR
        ''' <summary>
        ''' Exact comparison with no tolerance; returns False at the first of position, scale or
        ''' rotation that differs.
        ''' </summary>
        Public Function AreSame(ByVal qps As PnQ) As Boolean
            AreSame = True

            If AreVectorsTheSame(qps.Position, Me.Position) = False Then
                Return False
            End If
            If AreVectorsTheSame(qps.Scale, Me.Scale) = False Then
                Return False
            End If
            If AreQsTheSame(qps.Quaternion, Me.Quaternion) = False Then
                Return False
            End If
        End Function
        ''' <summary>
        ''' Writes "px,py,pz:sx,sy,sz:qx,qy,qz,qw". Str gives non-negative numbers a leading space,
        ''' e.g. 1.5 becomes " 1.5", which Val ignores on load.
        ''' </summary>
        Public Function Saveout() As String
            Dim readystring As String
            readystring = Str(Me.Position.x) & "," & Str(Me.Position.y) & "," & Str(Me.Position.z) & ":"
            readystring = readystring & Str(Me.Scale.x) & "," & Str(Me.Scale.y) & "," & Str(Me.Scale.z) & ":"
            readystring = readystring & Str(Me.Quaternion.x) & "," & Str(Me.Quaternion.y) & "," & Str(Me.Quaternion.z) & "," & Str(Me.Quaternion.w)
            Return readystring
        End Function
        ''' <summary>
        ''' Copies the three pose fields into a fresh PnQ, so the copy can be stored in another
        ''' frame's list.
        ''' </summary>
        Public Function Dupe() As PnQ
            Dupe = New PnQ
            Dupe.Scale = Me.Scale
            Dupe.Position = Me.Position
            Dupe.Quaternion = Me.Quaternion
        End Function
    End Class
    ''' <summary>
    ''' Resets every frame and the base pose to the current scene, rewinds TrackBar3 and leaves
    ''' editing unlocked.
    ''' </summary>
    Sub StartAnimation()
        IntFrames()
        MakerDisplay.TrackBar3.Value = 0
        setlock(False)
    End Sub
    ''' <summary>
    ''' Orbits AniCam around the point (0, FocusHeight, 0) at distance zzoom, with rotate as yaw and
    ''' rotate2 as pitch; does nothing unless onscreen.
    ''' </summary>
    Sub AniCamUpdate()
        Try
            If onscreen = True Then
                Dim ot, np, a As TV_3DVECTOR
                ot = globals.Vector3(0, FocusHeight, 0)
                np = tvMath.MoveAroundPoint(ot, zzoom, rotate, -rotate2)
                a = AniCam.GetPosition
                ' Zoom is clamped into [zzoommin, zzoommax] before the final position is computed.
                If zzoom > zzoommax Then
                    zzoom = zzoommax
                End If
                If zzoom < zzoommin Then
                    zzoom = zzoommin
                End If
                ' While button2 is held, mouse deltas divided by 30 turn the camera: a 30-pixel
                ' move changes the angle by 1.
                If button2 = True Then

                    If rotate2 > 80 And mousey > 0 Then
                    Else
                        If rotate2 < -80 And mousey < 0 Then
                        Else : rotate2 = rotate2 + (mousey / 30)
                        End If
                    End If

                    rotate = rotate + (mousex / 30)
                Else
                    If rotate2 > 80 Then rotate2 = 80
                    If rotate2 < -80 Then rotate2 = -80
                End If
                np = tvMath.MoveAroundPoint(ot, zzoom, rotate, -rotate2)

                AniCam.SetPosition(np.x, np.y, np.z)
                AniCam.SetLookAt(ot.x, ot.y, ot.z)
                ' The orbit camera's matrix drives the main Camera used for rendering and picking.
                Camera.SetMatrix(AniCam.GetMatrix)

            End If
        Catch ex As Exception
            ' Any failure in the camera update is reported in a message box and the update is
            ' dropped for that call.
            MsgBox("AniCam move broke: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Per-tick mouse handling for the animation editor: drag a transform handle, pick a handle on
    ''' press, then on release store the frame and select a part or emitter.
    ''' </summary>
    Sub AnimationInput()

        Dim difx, dify, moveDistance As Single
        Dim tmd, moveX, moveY, moveZ As TV_3DVECTOR
        Dim rotation As TV_3DQUATERNION
        ' The drag runs only while a handle is held and a part (connectid) or emitter
        ' (connectedparticle) is attached to the handle sphere.
        If anidowned = True Then

            If msphere.connectid <> 0 Or msphere.connectedparticle <> 0 Then
                If action <> "" Then
                    ' Offset is measured from the press point stx set when the handle was picked,
                    ' so it is the total drag since the press, scaled by zoom: 100 pixels at zzoom
                    ' 50 gives 100 * 0.5 / 50 = 1.0 unit.
                    moveDistance = (tmpMouseX - stuff.stx) * (zzoom / 100) / 50
                    dify = (tmpMouseY - stuff.sty) * (zzoom / 100) / 50
                    difx = tmpMouseX - stuff.stx
                    ' The selected item is restored to the state saved by setbase at press time,
                    ' then the whole accumulated offset is applied again; the emitter branch is
                    ' taken whenever connectedparticle is non-zero.
                    If msphere.connectedparticle = 0 Then
                        monsterstuff.Objects(msphere.connectid).restoreBase()
                    Else : Effectparticles.Particles(msphere.connectedparticle).RestoreBase()
                    End If


                    ' Holding left shift skips the transform entirely; press and release handling
                    ' below still runs.
                    If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_LEFTSHIFT) Then GoTo afterDragMove
                    ' action holds the name of the picked handle mesh; x, y and z move along one
                    ' axis, csx, csy and csz rotate by the raw horizontal pixel drag.
                    Select Case action

                        Case "x"
                            moveX = globals.Vector3(moveDistance, 0, 0)

                            If msphere.connectedparticle = 0 Then
                                stuff.PositionSelected(moveX)
                            Else : Effectparticles.PositionSelectedParticle(moveX)
                            End If

                        Case "y"

                            moveY = globals.Vector3(0, moveDistance, 0)

                            If msphere.connectedparticle = 0 Then
                                stuff.PositionSelected(moveY)
                            Else : Effectparticles.PositionSelectedParticle(moveY)
                            End If

                        Case "z"

                            moveZ = globals.Vector3(0, 0, moveDistance)
                            If msphere.connectedparticle = 0 Then
                                stuff.PositionSelected(moveZ)
                            Else : Effectparticles.PositionSelectedParticle(moveZ)
                            End If

                        Case "csx"

                            rotation = stuff.Rotateify(globals.Vector3(difx, 0, 0))
                            If msphere.connectedparticle = 0 Then
                                stuff.RotateSelected(rotation)
                            Else : Effectparticles.RotateSelectedParticle(rotation)
                            End If

                        Case "csy"
                            rotation = stuff.Rotateify(globals.Vector3(0, difx, 0))
                            If msphere.connectedparticle = 0 Then
                                stuff.RotateSelected(rotation)
                            Else : Effectparticles.RotateSelectedParticle(rotation)
                            End If
                        Case "csz"
                            rotation = stuff.Rotateify(globals.Vector3(0, 0, difx))
                            If msphere.connectedparticle = 0 Then
                                stuff.RotateSelected(rotation)
                            Else : Effectparticles.RotateSelectedParticle(rotation)
                            End If
                    End Select
                End If

            End If
        End If
afterDragMove:

        ' A new pick happens only on a press over the view when no drag is active.
        If button1 And onscreen = True And anidowned = False Then

            ' Emitter meshes are disabled during the first pick so they cannot hide a handle
            ' behind them, then enabled again straight after.
            For Each emm As KeyValuePair(Of Integer, Emit) In Effectparticles.Particles
                emm.Value.emesh.Enable(False)
            Next
            CollisionResult = Scene.MousePick(tmpMouseX, tmpMouseY, CONST_TV_OBJECT_TYPE.TV_OBJECT_MESH, CONST_TV_TESTTYPE.TV_TESTTYPE_ACCURATETESTING)
            For Each emm As KeyValuePair(Of Integer, Emit) In Effectparticles.Particles
                emm.Value.emesh.Enable(True)
            Next
            ' When the mesh pick misses, a second pick with another object-type mask is tried.
            If CollisionResult.IsCollision = False Then CollisionResult = Scene.MousePick(tmpMouseX, tmpMouseY, 9, CONST_TV_TESTTYPE.TV_TESTTYPE_ACCURATETESTING)

            If CollisionResult.IsCollision Then
                If CollisionResult.GetCollisionObjectType = CONST_TV_OBJECT_TYPE.TV_OBJECT_MESH Then
                    stuff.stx = tmpMouseX
                    stuff.sty = tmpMouseY
                    Dim hitName As String
                    hitName = CollisionResult.GetCollisionMesh.GetMeshName
                    ' A hit mesh whose name reads as an emitter key is not a handle; any other
                    ' mesh name starts a drag and becomes the action.
                    If Effectparticles.Particles.ContainsKey(Val(hitName)) = False Then
                        anidowned = True
                        stuff.action = hitName
                        ' The attached part, or else the attached emitter, saves its current state
                        ' with setbase as the origin for the drag offset.
                        If monsterstuff.Objects.ContainsKey(stuff.msphere.connectid) Then
                            monsterstuff.Objects(stuff.msphere.connectid).setbase()
                        ElseIf Effectparticles.Particles.ContainsKey(stuff.msphere.connectedparticle) Then
                            Effectparticles.Particles(stuff.msphere.connectedparticle).SetBase()
                        End If
                    End If
                End If
            End If
        End If
        ' On release the current scene pose is always stored into Frames(CurrentFrame), so a
        ' finished drag becomes part of the frame.
        If globalclickup Then
            SetFrame(CurrentFrame)
            ' Only a click that did not drag a handle selects something.
            If Not anidowned Then

                ' The handle sphere is hidden during this pick so its meshes cannot block the part
                ' or emitter behind it; its earlier visibility is restored afterwards.
                Dim wasVisible As Boolean = stuff.msphere.Visable
                stuff.msphere.Visable = False
                CollisionResult = Scene.MousePick(tmpMouseX, tmpMouseY, 9, CONST_TV_TESTTYPE.TV_TESTTYPE_ACCURATETESTING)
                stuff.msphere.Visable = wasVisible
                If CollisionResult.IsCollision Then
                    ' An actor hit is read as a part, with its name parsed as the part key; any
                    ' other hit is read as an emitter mesh whose name is the emitter key. Val of a
                    ' non-numeric name gives 0.
                    If CollisionResult.GetCollisionObjectType = CONST_TV_OBJECT_TYPE.TV_OBJECT_ACTOR Then
                        Dim actorId As Integer
                        actorId = Val(CollisionResult.GetCollisionActor.GetName)

                        If monsterstuff.Objects.ContainsKey(actorId) Then

                            selectobject(actorId)
                        End If
                    Else : Dim particleId As Integer = Val(CollisionResult.GetCollisionMesh.GetMeshName)
                        If Effectparticles.Particles.ContainsKey(particleId) Then
                            selectparticle(particleId)
                        End If
                    End If
                End If
            End If
                ' Drag state is cleared and the attached items save their new state as base on
                ' every release.
                anidowned = False

                action = ""
                If msphere.connectedparticle <> 0 Then
                    Effectparticles.Particles(msphere.connectedparticle).SetBase()
                End If
                If msphere.connectid <> 0 Then
                    monsterstuff.Objects(msphere.connectid).setbase()
                End If

        End If
    End Sub
    ''' <summary>
    ''' Builds six fresh frames and the base frame, all captured from the scene as it stands. Each
    ''' frame object must exist before SetFrame runs, since SetFrame clears its lists.
    ''' </summary>
    Sub IntFrames()
        Dim frameIndex As Integer
        ' Every frame starts as the current pose, with speed and sound taken from the UI controls
        ' at this moment.
        For frameIndex = 0 To 5
            Frames(frameIndex) = New MonsterFrame
            Frames(frameIndex).Index = frameIndex
            SetFrame(frameIndex)
        Next
        ' BaseFrame gets the same capture but keeps its default speed of 1 and no sound.
        BaseFrame = New MonsterFrame
        BaseFrame.OinFrame.Clear()
        BaseFrame.PinFrame.Clear()
        Dim part As KeyValuePair(Of Integer, things)
        Dim partPose As PnQ
        For Each part In monsterstuff.Objects
            partPose = New PnQ
            partPose.Quaternion = part.Value.Quaternion
            partPose.Position = part.Value.Position
            partPose.Scale = part.Value.A.GetScale
            BaseFrame.OinFrame.Add(part.Key, partPose)
        Next
        Dim emitter As KeyValuePair(Of Integer, Emit)
        Dim emitterPose As PnQ
        For Each emitter In Effectparticles.Particles
            emitterPose = New PnQ
            emitterPose.Quaternion = emitter.Value.Quaternion
            emitterPose.Position = emitter.Value.Position
            emitterPose.Scale = emitter.Value.emesh.GetScale
            BaseFrame.PinFrame.Add(emitter.Key, emitterPose)
        Next
        ' This is an alias of BaseFrame, not a snapshot of it.
        Copyframe = BaseFrame
    End Sub
    ''' <summary>
    ''' Replaces frame Num with the current scene. Num is untyped, so any value that converts to an
    ''' index from 0 to 5 works. Parts or emitters added since are captured too, and removed ones
    ''' drop out.
    ''' </summary>
    Sub SetFrame(ByVal Num)
        Frames(Num).OinFrame.Clear()
        Frames(Num).PinFrame.Clear()
        Dim part As KeyValuePair(Of Integer, things)
        Dim partPose As PnQ
        For Each part In monsterstuff.Objects
            partPose = New PnQ
            partPose.Quaternion = part.Value.Quaternion
            partPose.Position = part.Value.Position
            partPose.Scale = part.Value.A.GetScale
            Frames(Num).OinFrame.Add(part.Key, partPose)
        Next
        Dim emitter As KeyValuePair(Of Integer, Emit)
        Dim emitterPose As PnQ
        For Each emitter In Effectparticles.Particles
            emitterPose = New PnQ
            emitterPose.Quaternion = emitter.Value.Quaternion
            emitterPose.Position = emitter.Value.Position
            emitterPose.Scale = emitter.Value.emesh.GetScale
            Frames(Num).PinFrame.Add(emitter.Key, emitterPose)
        Next
        ' Speed and sound come from the editor controls, so storing a frame also stores whatever
        ' those controls show.
        Frames(Num).Speed = MakerDisplay.TrackBar4.Value
        Frames(Num).soundtomake = MakerDisplay.ComboBox3.SelectedItem
    End Sub
    ''' <summary>
    ''' Pushes frame num into the scene and the editor controls, then calls setbase on each item so
    ''' later drags start from this pose.
    ''' </summary>
    Sub getFrame(ByVal num)
        Dim partPose As KeyValuePair(Of Integer, PnQ)
        ' Part keys missing from the scene are skipped.
        For Each partPose In Frames(num).OinFrame
            If monsterstuff.Objects.ContainsKey(partPose.Key) Then
                monsterstuff.Objects(partPose.Key).Quaternion = partPose.Value.Quaternion
                monsterstuff.Objects(partPose.Key).Position = partPose.Value.Position
                monsterstuff.Objects(partPose.Key).A.SetScale(partPose.Value.Scale.x, partPose.Value.Scale.y, partPose.Value.Scale.z)
                monsterstuff.Objects(partPose.Key).setbase()
            End If
        Next
        Dim emitterPose As KeyValuePair(Of Integer, PnQ)
        ' Emitter keys are looked up directly, so each key in PinFrame is expected to exist in
        ' Effectparticles.Particles.
        For Each emitterPose In Frames(num).PinFrame
            Effectparticles.Particles(emitterPose.Key).Quaternion = emitterPose.Value.Quaternion
            Effectparticles.Particles(emitterPose.Key).Position = emitterPose.Value.Position
            Effectparticles.Particles(emitterPose.Key).emesh.SetScale(emitterPose.Value.Scale.x, emitterPose.Value.Scale.y, emitterPose.Value.Scale.z)
            Effectparticles.Particles(emitterPose.Key).SetBase()
        Next

        MakerDisplay.TrackBar4.Value = Frames(num).Speed
        ' A stored "False" sound name is rewritten as "no sound" in the frame itself before it is
        ' selected in the combo box.
        If Frames(num).soundtomake = "False" Then Frames(num).soundtomake = "no sound"
        MakerDisplay.ComboBox3.SelectedItem = Frames(num).soundtomake
    End Sub
    ''' <summary>
    ''' Serialises all six frames: a header line "index:speed:sound" per frame, then one line
    ''' "index:O|P:key:pose" for each pose that differs from BaseFrame. Example: frame 2 with part 7
    ''' moved gives "2:O:7: 1.5, 0, 0: 1, 1, 1: 0, 0, 0, 1".
    ''' </summary>
    Function SaveAnimation() As String
        ' Positions and quaternions are rounded to 3 decimals first, and the current frame is
        ' reapplied to the scene.
        QuaternionTrim()
        Dim s As String = ""
        Dim fd As MonsterFrame
        Dim tmp As Integer
        ' Every key in monsterstuff.Objects and Effectparticles.Particles must exist in each frame
        ' and in BaseFrame, or the indexer throws.
        For Each fd In Frames
            s = s & fd.Index & ":" & fd.Speed & ":" & fd.soundtomake & vbCrLf
            Dim e As KeyValuePair(Of Integer, things)
            For Each e In monsterstuff.Objects

                ' Poses equal to the base are omitted; LoadAnimation rebuilds them from the
                ' scene's pose at load time.
                If fd.OinFrame(e.Key).AreSame(BaseFrame.OinFrame(e.Key)) = False Then
                    s = s & fd.Index & ":O" & ":" & e.Key.ToString & ":" & fd.OinFrame(e.Key).Saveout & vbCrLf
                Else : tmp = 0
                End If
            Next
            Dim ef As KeyValuePair(Of Integer, Emit)
            For Each ef In Effectparticles.Particles
                If fd.PinFrame(ef.Key).AreSame(BaseFrame.PinFrame(ef.Key)) = False Then
                    s = s & fd.Index & ":P" & ":" & ef.Key.ToString & ":" & fd.PinFrame(ef.Key).Saveout & vbCrLf
                End If
            Next
        Next
        Return s
    End Function
    ''' <summary>
    ''' Inverse of SaveAnimation. The string "none" means no data, and the scene is still reset to
    ''' the current frame.
    ''' </summary>
    Sub LoadAnimation(ByVal filestring As String)
        ' Frames start as the current scene pose, so any pose not listed in the text keeps that
        ' pose, matching the omit-if-equal rule used when saving.
        IntFrames()
        Dim nexttext As String             ' Used to iterate through file one line at a time.
        Dim linestring() As String           ' Holds each line.
        If filestring <> "none" Then
            Dim txt As New StringReader(filestring)
            While txt.Peek() >= 0 ' Begin file read loop.
                nexttext = txt.ReadLine()
                ' Blank lines and lines reading "none" are ignored.
                If nexttext = "" Then GoTo skip
                If nexttext = "none" Then GoTo skip
                linestring = nexttext.Split(":"c)
                ' Three or fewer fields is a header: with exactly 2 fields the sound keeps the
                ' value captured by IntFrames. A sound name containing ':' would split into more
                ' fields and be taken as a pose line.
                If linestring.Length <= 3 Then
                    Dim framenum As Integer = Val(linestring(0))
                    ' Implicit conversion from text to Single; a non-numeric speed throws here.
                    Dim framespd As Single = linestring(1)
                    Frames(framenum).Speed = framespd
                    If linestring.Length = 3 Then
                        Frames(framenum).soundtomake = linestring(2)
                    End If

                    GoTo skip
                End If
                ' Pose lines have fields frame, kind (O or P), key, position, scale and
                ' quaternion, each vector comma-separated.
                Dim framenumber, ObjectNumber As Integer
                Dim positiond, scaled, rotated As TV_3DVECTOR
                framenumber = Val(linestring(0))
                Dim po() As String = linestring(3).Split(","c)
                Dim so() As String = linestring(4).Split(","c)
                Dim rots() As String = linestring(5).Split(","c)
                positiond.x = Val(po(0))
                positiond.y = Val(po(1))
                positiond.z = Val(po(2))

                scaled.x = Val(so(0))
                scaled.y = Val(so(1))
                scaled.z = Val(so(2))
                Dim quat As TV_3DQUATERNION
                quat.x = Val(rots(0))
                quat.y = Val(rots(1))
                quat.z = Val(rots(2))
                quat.w = Val(rots(3))

                ObjectNumber = Val(linestring(2))

                ' Poses for keys no longer in the scene are dropped. Any other kind letter is
                ' ignored.
                If linestring(1) = "O" Then
                    If monsterstuff.Objects.ContainsKey(ObjectNumber) Then
                        ' PnQ is a class, so these assignments change the stored pose object in
                        ' place.
                        Frames(framenumber).OinFrame(ObjectNumber).Position = positiond
                        Frames(framenumber).OinFrame(ObjectNumber).Scale = scaled
                        Frames(framenumber).OinFrame(ObjectNumber).Quaternion = quat

                    End If
                ElseIf linestring(1) = "P" Then
                    If Effectparticles.Particles.ContainsKey(ObjectNumber) Then
                        Frames(framenumber).PinFrame(ObjectNumber).Position = positiond
                        Frames(framenumber).PinFrame(ObjectNumber).Scale = scaled
                        Frames(framenumber).PinFrame(ObjectNumber).Quaternion = quat

                    End If
                End If
skip:
            End While
            txt.Close()
        End If
        ' Shows the loaded data for the frame being edited.
        getFrame(CurrentFrame)
    End Sub
    ''' <summary>
    ''' Exact component equality; a difference of one rounding step counts as different.
    ''' </summary>
    Function AreVectorsTheSame(ByVal v1 As TV_3DVECTOR, ByVal v2 As TV_3DVECTOR) As Boolean
        AreVectorsTheSame = True
        If v1.x <> v2.x Then AreVectorsTheSame = False
        If v1.y <> v2.y Then AreVectorsTheSame = False
        If v1.z <> v2.z Then AreVectorsTheSame = False
    End Function
    ''' <summary>
    ''' Exact component equality, so q and -q, which give the same rotation, count as different.
    ''' </summary>
    Function AreQsTheSame(ByVal q1 As TV_3DQUATERNION, ByVal q2 As TV_3DQUATERNION) As Boolean

        AreQsTheSame = True

        If q1.x <> q2.x Then AreQsTheSame = False
        If q1.y <> q2.y Then AreQsTheSame = False
        If q1.z <> q2.z Then AreQsTheSame = False
        If q1.w <> q2.w Then AreQsTheSame = False
    End Function
    ''' <summary>
    ''' Advances playback by one tick. The segment from PlaybackFrame to nextframe blends until
    ''' PlaybackLerp reaches 1, then the frame steps forward and wraps 5 to 0.
    ''' </summary>
    Sub PlaybackUpdate()

        If PlaybackFrame = 5 Then

            nextframe = 0

        Else : nextframe = PlaybackFrame + 1
        End If
        ' The tick that completes a segment only steps the frame and plays its sound; no blending
        ' is drawn on that tick.
        If PlaybackLerp >= 1 Then
            PlaybackLerp = 0
            If PlaybackFrame = 5 Then

                PlaybackFrame = 0

            Else : PlaybackFrame = PlaybackFrame + 1
            End If
            ' A frame's sound plays once, when playback enters it, unless it is empty or "no
            ' sound".
            If Frames(PlaybackFrame).soundtomake <> "no sound" And Frames(PlaybackFrame).soundtomake <> "" Then
                setsoundfile(Frames(PlaybackFrame).soundtomake)
                PlaySound()
            End If
        Else
            ' The leaving frame's speed sets the pace. With Speed 5 and tlapse 16, each tick adds
            ' 5 * 0.0002 * 16 = 0.016, so a segment takes about 63 ticks.
            PlaybackLerp = PlaybackLerp + (Frames(PlaybackFrame).Speed * 0.0002 * tlapse)
            GetFrameLerp(PlaybackFrame, nextframe, PlaybackLerp)
        End If
    End Sub
    ''' <summary>
    ''' Blends part meshes between frames f1 and f2 at fraction l. It writes to mesh, so
    ''' StartPlayback must already have called TurnToMesh. Emitters are not touched here.
    ''' </summary>
    Sub GetFrameLerp(ByVal f1 As Integer, ByVal f2 As Integer, ByVal l As Single)
        Dim partPose As KeyValuePair(Of Integer, PnQ)
        Dim dotProduct As Single
        Dim qMatrix As TV_3DMATRIX
        Dim tp, resultpos As TV_3DVECTOR
        Dim q1, q2 As TV_3DQUATERNION
        Dim ts As TV_3DVECTOR
        Dim tiquat As TV_3DQUATERNION
        Dim resultscale As TV_3DVECTOR
        ' l of 1 or more is left to PlaybackUpdate's frame step.
        If l >= 1 Then
            Exit Sub
        End If
        ' Every part key in f1 must also be in f2.
        For Each partPose In Frames(f1).OinFrame
            If monsterstuff.Objects.ContainsKey(partPose.Key) Then
                tvMath.TVVec3Lerp(resultpos, partPose.Value.Position, Frames(f2).OinFrame(partPose.Key).Position, l)
                monsterstuff.Objects(partPose.Key).mesh.SetPosition(resultpos.x, resultpos.y, resultpos.z)
                tvMath.TVVec3Lerp(resultscale, partPose.Value.Scale, Frames(f2).OinFrame(partPose.Key).Scale, l)
                q1 = partPose.Value.Quaternion
                q2 = Frames(f2).OinFrame(partPose.Key).Quaternion
                dotProduct = tvMath.TVQuaternionDot(q1, q2)
                ' q and -q describe the same rotation; flipping q1 when the dot product is
                ' negative keeps the blend on the short arc. With q1 = (0,0,0,1) and q2 =
                ' (0,0,0,-1), the flip makes both equal instead of blending through a zero
                ' quaternion at l = 0.5.
                If tvMath.TVQuaternionDot(q1, q2) < 0.0 Then
                    q1.x = -q1.x
                    q1.y = -q1.y
                    q1.z = -q1.z
                    q1.w = -q1.w
                End If
                ' Linear blend of quaternions, normalised afterwards because the blend is shorter
                ' than unit length between the ends.
                tvMath.TVQuaternionLerp(q1, q1, q2, l)
                tvMath.TVMatrixRotationQuaternion(qMatrix, q1)
                tvMath.TVQuaternionNormalize(q1, q1)
                monsterstuff.Objects(partPose.Key).mesh.SetQuaternion(q1)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same blend over GlobalFrames, writing position, scale and rotation to each part's A object
    ''' and rotation and position to emitters. GlobalizeAnimation must fill GlobalFrames first.
    ''' </summary>
    Sub GlobalGetFrameLerp(ByVal f1 As Integer, ByVal f2 As Integer, ByVal l As Single)
        Dim partPose As KeyValuePair(Of Integer, PnQ)
        Dim dotProduct As Single
        Dim qMatrix As TV_3DMATRIX
        Dim tp, resultpos As TV_3DVECTOR
        Dim q1, q2 As TV_3DQUATERNION
        Dim ts As TV_3DVECTOR
        Dim tiquat As TV_3DQUATERNION
        Dim resultscale As TV_3DVECTOR
        If l >= 1 Then
            Exit Sub
        End If
        ' GlobalFrames(f1) and GlobalFrames(f2) must both hold every part key iterated here.
        For Each partPose In GlobalFrames(f1).OinFrame
            If monsterstuff.Objects.ContainsKey(partPose.Key) Then
                tvMath.TVVec3Lerp(resultpos, partPose.Value.Position, GlobalFrames(f2).OinFrame(partPose.Key).Position, l)
                monsterstuff.Objects(partPose.Key).A.SetPosition(resultpos.x, resultpos.y, resultpos.z)
                tvMath.TVVec3Lerp(resultscale, partPose.Value.Scale, GlobalFrames(f2).OinFrame(partPose.Key).Scale, l)
                monsterstuff.Objects(partPose.Key).A.SetScale(resultscale.x, resultscale.y, resultscale.z)
                q1 = partPose.Value.Quaternion
                q2 = GlobalFrames(f2).OinFrame(partPose.Key).Quaternion
                dotProduct = tvMath.TVQuaternionDot(q1, q2)
                If tvMath.TVQuaternionDot(q1, q2) < 0.0 Then
                    q1.x = -q1.x
                    q1.y = -q1.y
                    q1.z = -q1.z
                    q1.w = -q1.w
                End If
                tvMath.TVQuaternionLerp(q1, q1, q2, l)
                tvMath.TVMatrixRotationQuaternion(qMatrix, q1)
                tvMath.TVQuaternionNormalize(q1, q1)
                monsterstuff.Objects(partPose.Key).A.SetQuaternion(q1)
            End If
        Next
        Dim emitterPose As KeyValuePair(Of Integer, PnQ)
        ' GlobalizeAnimation leaves PinFrame empty, so this loop has work only if PinFrame was
        ' filled some other way.
        For Each emitterPose In GlobalFrames(f1).PinFrame

            tiquat = emitterPose.Value.Quaternion
            ' A negative dot product replaces tiquat with its inverse before the blend; the result
            ' is not normalised.
            If tvMath.TVQuaternionDot(tiquat, GlobalFrames(f2).PinFrame(emitterPose.Key).Quaternion) < 0.0 Then
                tvMath.TVQuaternionInverse(tiquat, tiquat)
            End If
            tvMath.TVQuaternionLerp(tiquat, tiquat, GlobalFrames(f2).PinFrame(emitterPose.Key).Quaternion, l)

            Effectparticles.Particles(emitterPose.Key).Quaternion = tiquat

            tvMath.TVVec3Lerp(tp, emitterPose.Value.Position, GlobalFrames(f2).PinFrame(emitterPose.Key).Position, l)
            Effectparticles.Particles(emitterPose.Key).Position = tp

        Next
    End Sub
    ''' <summary>
    ''' Prepares playback from frame 0: each part becomes a disabled mesh named "AniMesh", child
    ''' meshes attach to their parent meshes, and emitter nodes attach to their parent part's mesh.
    ''' </summary>
    Sub StartPlayback()


        PlaybackFrame = 0
        PlaybackLerp = 0

        ' Locked on the same collection as PlaybackRender, so rendering never sees a
        ' half-converted set of parts.
        SyncLock monsterstuff.Objects
            Dim ee As KeyValuePair(Of Integer, things)
            For Each ee In monsterstuff.Objects
                ' A part that fails to convert is skipped silently; the rest still convert.
                Try
                    ee.Value.TurnToMesh()
                    ee.Value.mesh.SetMeshName("AniMesh")
                    ee.Value.mesh.SetShader(meshshader)
                    ee.Value.mesh.Enable(False)
                Catch ex As Exception
                End Try

            Next
            Dim part As KeyValuePair(Of Integer, things)
            Dim whatsmyparent As Integer
            ' Parenting runs in a second loop so every mesh exists before any attach. A part whose
            ' parent key is not in the collection stays unattached.
            For Each part In monsterstuff.Objects
                whatsmyparent = part.Value.Parent
                ' A parent key not in the collection leaves the part unattached.
                If monsterstuff.Objects.ContainsKey(whatsmyparent) Then
                    part.Value.mesh.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, monsterstuff.Objects(whatsmyparent).mesh.GetIndex, 1, True, True)

                End If

            Next
        End SyncLock

        ' Emitters use their own lock, taken after the parts lock is released.
        SyncLock Effectparticles.Particles
            Dim m As KeyValuePair(Of Integer, Emit)
            Dim whatsmyparent As Integer
            Dim v As TV_3DVECTOR
            Dim rmat As TV_3DMATRIX
            For Each m In Effectparticles.Particles

                whatsmyparent = m.Value.Parent
                If monsterstuff.Objects.ContainsKey(whatsmyparent) Then
                    ' Emitter nodes follow their parent part's mesh and are placed at the myCog
                    ' offset and rotation.
                    m.Value.pnode.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_MESH, monsterstuff.Objects(whatsmyparent).mesh.GetIndex, 1, False)
                    v = m.Value.myCog.Position
                    m.Value.pnode.SetPosition(v.x, v.y, v.z)
                    tvMath.TVMatrixRotationQuaternion(rmat, m.Value.myCog.GlobalQuaternion)
                    m.Value.pnode.SetRotationMatrix(rmat)
                End If

            Next

        End SyncLock
    End Sub
    ''' <summary>
    ''' Undoes StartPlayback in reverse: emitters detach and reconnect first, then every part mesh
    ''' detaches, and only after all are detached is MushMesh called on each. Finally the edited
    ''' frame is shown again.
    ''' </summary>
    Sub Endplayback()


        SyncLock Effectparticles.Particles
            Dim m As KeyValuePair(Of Integer, Emit)
            Dim whatsmyparent As Integer
            For Each m In Effectparticles.Particles
                whatsmyparent = m.Value.Parent
                If monsterstuff.Objects.ContainsKey(whatsmyparent) Then
                    m.Value.pnode.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_NONE, 0, 0, False)
                    m.Value.ConnectTo(monsterstuff.Objects(whatsmyparent))
                End If

            Next
        End SyncLock

        ' Detaching in a full pass before any MushMesh keeps the second loop from running while
        ' parts are still attached to each other.
        SyncLock monsterstuff.Objects
            Dim ee As KeyValuePair(Of Integer, things)
            Dim bb As KeyValuePair(Of Integer, things)
            For Each ee In monsterstuff.Objects
                ee.Value.mesh.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_NONE, 0, 0)
            Next
            For Each bb In monsterstuff.Objects
                bb.Value.MushMesh()
            Next
        End SyncLock
        ' Puts the edited frame back after playback has moved the meshes.
        getFrame(CurrentFrame)
    End Sub
    ''' <summary>
    ''' Draws one playback frame: sky, every part mesh, ground, then particles. It also measures
    ''' tlapse for the next PlaybackUpdate.
    ''' </summary>
    Sub PlaybackRender()
        Dim aa As KeyValuePair(Of Integer, things)
        ' Held across the whole draw so StartPlayback and Endplayback cannot rebuild meshes
        ' mid-frame.
        SyncLock monsterstuff.Objects
            Engine.Clear(True)


            atmosphere.SkySphere_Render()
            For Each aa In monsterstuff.Objects
                aa.Value.mesh.Render()
            Next
            monsterstuff.groundobject.Render()
            Scene.RenderAllParticleSystems()
            Engine.RenderToScreen()

            ' Elapsed time feeds PlaybackUpdate's speed formula, so playback pace follows real
            ' time rather than frame count.
            tlapse = Engine.AccurateTimeElapsed()
        End SyncLock
    End Sub
    ''' <summary>
    ''' Rounds every frame's part quaternions and positions to 3 decimals, e.g. 0.70710678 becomes
    ''' 0.707. Emitter poses and scales are left as they are.
    ''' </summary>
    Sub QuaternionTrim()
        Dim part As KeyValuePair(Of Integer, things)
        Dim d As MonsterFrame
        Dim k As TV_3DQUATERNION
        Dim f As TV_3DVECTOR
        ' Each part key in the scene must exist in every frame.
        For Each d In Animation.Frames
            For Each part In monsterstuff.Objects
                k = d.OinFrame(part.Key).Quaternion
                k.x = Math.Round(k.x, 3)
                k.y = Math.Round(k.y, 3)
                k.z = Math.Round(k.z, 3)
                k.w = Math.Round(k.w, 3)
                d.OinFrame(part.Key).Quaternion = k
                f = d.OinFrame(part.Key).Position
                f.x = Math.Round(f.x, 3)
                f.y = Math.Round(f.y, 3)
                f.z = Math.Round(f.z, 3)
                d.OinFrame(part.Key).Position = f
            Next
        Next
        ' Reapplies the current frame so the scene matches the rounded data.
        getFrame(Animation.CurrentFrame)
    End Sub
    ''' <summary>
    ''' Single-value version of the rounding used by QuaternionTrim.
    ''' </summary>
    Function qtrim(ByVal q As TV_3DQUATERNION) As TV_3DQUATERNION
        q.x = Math.Round(q.x, 3)
        q.y = Math.Round(q.y, 3)
        q.z = Math.Round(q.z, 3)
        q.w = Math.Round(q.w, 3)
        Return q
    End Function
    ''' <summary>
    ''' Single-vector version of the position rounding used by QuaternionTrim.
    ''' </summary>
    Function ptrim(ByVal p As TV_3DVECTOR) As TV_3DVECTOR
        p.x = Math.Round(p.x, 3)
        p.y = Math.Round(p.y, 3)
        p.z = Math.Round(p.z, 3)
        Return p
    End Function
    ''' <summary>
    ''' Colours one indicator per slot: red when the slot text is empty or contains "none" anywhere,
    ''' green otherwise. Any filled slot locks editing, but this routine never unlocks.
    ''' </summary>
    Sub checkanimationdata()
        If Loader.Anis(WorkingAni.idle).Contains("none") Or Loader.Anis(WorkingAni.idle) = "" Then
            MakerDisplay.PictureBox1.BackColor = Color.DarkRed
        Else : MakerDisplay.PictureBox1.BackColor = Color.DarkGreen
            setlock(True)
        End If
        If Loader.Anis(WorkingAni.walk).Contains("none") Or Loader.Anis(WorkingAni.walk) = "" Then
            MakerDisplay.PictureBox6.BackColor = Color.DarkRed
        Else : MakerDisplay.PictureBox6.BackColor = Color.DarkGreen
            setlock(True)
        End If
        If Loader.Anis(WorkingAni.b).Contains("none") Or Loader.Anis(WorkingAni.b) = "" Then
            MakerDisplay.PictureBox11.BackColor = Color.DarkRed
        Else : MakerDisplay.PictureBox11.BackColor = Color.DarkGreen
            setlock(True)
        End If
        If Loader.Anis(WorkingAni.a).Contains("none") Or Loader.Anis(WorkingAni.a) = "" Then
            MakerDisplay.PictureBox12.BackColor = Color.DarkRed
        Else : MakerDisplay.PictureBox12.BackColor = Color.DarkGreen
            setlock(True)
        End If
        If Loader.Anis(WorkingAni.trick).Contains("none") Or Loader.Anis(WorkingAni.trick) = "" Then
            MakerDisplay.PictureBox13.BackColor = Color.DarkRed
        Else : MakerDisplay.PictureBox13.BackColor = Color.DarkGreen
            setlock(True)
        End If
        If Loader.Anis(WorkingAni.die).Contains("none") Or Loader.Anis(WorkingAni.die) = "" Then
            MakerDisplay.PictureBox14.BackColor = Color.DarkRed
        Else : MakerDisplay.PictureBox14.BackColor = Color.DarkGreen
            setlock(True)
        End If
    End Sub
    ''' <summary>
    ''' Locking disables the parts list and Button27 and shows the lock image; unlocking reverses
    ''' all of these.
    ''' </summary>
    Sub setlock(ByVal locked As Boolean)
        islocked = locked
        If locked Then
            MakerDisplay.lockbutton.Image = My.Resources.lock
            MakerDisplay.lockbutton.BackColor = Color.Red
            MakerDisplay.lockbutton.Text = "Locked"
            MakerDisplay.PartsList.Enabled = False
            MakerDisplay.Button27.Enabled = False

        Else
            MakerDisplay.lockbutton.Image = My.Resources.unlock
            MakerDisplay.lockbutton.BackColor = Color.LightGreen
            MakerDisplay.lockbutton.Text = "Editable"
            MakerDisplay.PartsList.Enabled = True
            MakerDisplay.Button27.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Marks every slot as empty with "none", so checkanimationdata turns all indicators red
    ''' without changing the lock.
    ''' </summary>
    Sub ClearAnimationData()
        Dim slot As Integer
        For slot = 0 To Loader.Anis.Length - 1
            Loader.Anis(slot) = "none"
        Next
        Animation.checkanimationdata()
    End Sub
    ''' <summary>
    ''' For each frame, applies it to the scene with getFrame and reads back each part's A position,
    ''' rotation and scale as the world pose. The scene is left showing frame 5 afterwards.
    ''' </summary>
    Sub GlobalizeAnimation()
        Dim d As MonsterFrame
        Dim g As KeyValuePair(Of Integer, things)
        Dim b As PnQ
        ' d.Index picks the GlobalFrames slot, so indices must stay within 0 to 5.
        For Each d In Frames
            GlobalFrames(d.Index) = New MonsterFrame
            GlobalFrames(d.Index).Index = d.Index
            ' The frame has to be applied first so the A values read back below belong to this
            ' frame.
            getFrame(d.Index)
            For Each g In monsterstuff.Objects
                b = New PnQ
                GlobalFrames(d.Index).OinFrame.Add(g.Key, b)
                GlobalFrames(d.Index).OinFrame(g.Key).Position = g.Value.A.GetPosition
                GlobalFrames(d.Index).OinFrame(g.Key).Quaternion = g.Value.A.GetQuaternion
                GlobalFrames(d.Index).OinFrame(g.Key).Scale = g.Value.A.GetScale

            Next
        Next
    End Sub
    ''' <summary>
    ''' Smooths the whole loop: each pose becomes 0.5 * itself + 0.25 * next + 0.25 * previous, with
    ''' neighbours wrapping (frame 0's previous is 5). For x values prev 0, this 10, next 0, the
    ''' result is 5.
    ''' </summary>
    Sub SmoothAni()
        Dim NewFrames(5) As MonsterFrame
        Dim thisQuat, wy2, wy3, qw, qw2, qw3 As TV_3DQUATERNION
        Dim pp, pp2, pp3, pp1 As TV_3DVECTOR
        Dim frr As Integer
        Dim smoothedFrame As MonsterFrame
        Dim neighbourQuat As TV_3DQUATERNION
        Dim smoothedQuat As TV_3DQUATERNION
        Dim frameIndex, previous, nexxt As Integer
        ' Results go into NewFrames and are swapped in only after the loop, so each frame is
        ' smoothed from unsmoothed neighbours.
        For frameIndex = 0 To 5
            smoothedFrame = New MonsterFrame

            ' Wrap-around neighbours make the six frames a closed cycle.
            If frameIndex = 0 Then
                previous = 5
                nexxt = frameIndex + 1
            ElseIf frameIndex = 5 Then
                previous = frameIndex - 1

                nexxt = 0
            Else : previous = frameIndex - 1
                nexxt = frameIndex + 1
            End If


            Dim partPose As KeyValuePair(Of Integer, PnQ)
            Dim smoothedPose As PnQ
            Dim q1, q2, q3, q4 As TV_3DQUATERNION
            Dim p1, p2, p3, p4 As TV_3DVECTOR
            ' Each part key must exist in the next and previous frames as well.
            For Each partPose In Frames(frameIndex).OinFrame
                smoothedPose = New PnQ

                thisQuat = Frames(frameIndex).OinFrame(partPose.Key).Quaternion
                neighbourQuat = Frames(nexxt).OinFrame(partPose.Key).Quaternion
                tvMath.TVQuaternionLerp(qw, thisQuat, neighbourQuat, 0.5)
                neighbourQuat = Frames(previous).OinFrame(partPose.Key).Quaternion
                tvMath.TVQuaternionLerp(qw2, thisQuat, neighbourQuat, 0.5)
                ' Blending the two half-way points equally gives the 0.5 / 0.25 / 0.25 weighting;
                ' quaternions are blended without normalisation.
                tvMath.TVQuaternionLerp(smoothedQuat, qw, qw2, 0.5)
                smoothedPose.Quaternion = smoothedQuat
                pp1 = Frames(frameIndex).OinFrame(partPose.Key).Position
                pp2 = Frames(nexxt).OinFrame(partPose.Key).Position
                tvMath.TVVec3Lerp(pp, pp1, pp2, 0.5)
                pp2 = Frames(previous).OinFrame(partPose.Key).Position
                tvMath.TVVec3Lerp(pp3, pp1, pp2, 0.5)
                tvMath.TVVec3Lerp(p1, pp, pp3, 0.5)
                smoothedPose.Position = p1
                ' Scale is kept unchanged; only rotation and position are smoothed.
                smoothedPose.Scale = Frames(frameIndex).OinFrame(partPose.Key).Scale
                smoothedFrame.OinFrame.Add(partPose.Key, smoothedPose)
            Next
            Dim emitterPose As KeyValuePair(Of Integer, PnQ)

            For Each emitterPose In Frames(frameIndex).PinFrame
                smoothedPose = New PnQ

                thisQuat = Frames(frameIndex).PinFrame(emitterPose.Key).Quaternion
                neighbourQuat = Frames(nexxt).PinFrame(emitterPose.Key).Quaternion
                tvMath.TVQuaternionLerp(qw, thisQuat, neighbourQuat, 0.5)
                neighbourQuat = Frames(previous).PinFrame(emitterPose.Key).Quaternion
                tvMath.TVQuaternionLerp(qw2, thisQuat, neighbourQuat, 0.5)
                tvMath.TVQuaternionLerp(smoothedQuat, qw, qw2, 0.5)
                smoothedPose.Quaternion = smoothedQuat
                pp1 = Frames(frameIndex).PinFrame(emitterPose.Key).Position
                pp2 = Frames(nexxt).PinFrame(emitterPose.Key).Position
                tvMath.TVVec3Lerp(pp, pp1, pp2, 0.5)
                pp2 = Frames(previous).PinFrame(emitterPose.Key).Position
                tvMath.TVVec3Lerp(pp3, pp1, pp2, 0.5)
                tvMath.TVVec3Lerp(p1, pp, pp3, 0.5)
                smoothedPose.Position = p1
                smoothedPose.Scale = Frames(frameIndex).PinFrame(emitterPose.Key).Scale
                smoothedFrame.PinFrame.Add(emitterPose.Key, smoothedPose)
            Next


            ' Index, speed and sound are carried over so the frame's timing and sound stay as they
            ' were.
            smoothedFrame.Index = Frames(frameIndex).Index
            smoothedFrame.Speed = Frames(frameIndex).Speed
            smoothedFrame.soundtomake = Frames(frameIndex).soundtomake
            NewFrames(frameIndex) = smoothedFrame
        Next
        ' The whole array is replaced, so references held to the old frame objects no longer point
        ' into Frames.
        Frames = NewFrames
        getFrame(CurrentFrame)
        MsgBox("smoothed")
    End Sub
    ''' <summary>
    ''' Adds 30 to every frame's speed each time it is called, so repeated calls keep adding.
    ''' </summary>
    Sub repairspeed()
        Dim frameIndex As Integer
        For frameIndex = 0 To 5
            Frames(frameIndex).Speed += 30
        Next
    End Sub
    ''' <summary>
    ''' Applies the same 0.5 / 0.25 / 0.25 neighbour weighting as SmoothAni to CurrentFrame only.
    ''' The neighbours are left unchanged and the result is shown at once.
    ''' </summary>
    Sub smoothcurrentframe()
        Dim thisQuat, wy2, wy3, qw, qw2, qw3 As TV_3DQUATERNION
        Dim pp, pp2, pp3, pp1 As TV_3DVECTOR
        Dim frr As Integer
        Dim smoothedFrame As New MonsterFrame
        Dim frameIndex As Integer = CurrentFrame
        Dim neighbourQuat As TV_3DQUATERNION
        Dim smoothedQuat As TV_3DQUATERNION
        Dim previous, nexxt As Integer
        ' Same wrap-around rule as SmoothAni: frame 0's previous is 5 and frame 5's next is 0.
        If frameIndex = 0 Then
            previous = 5
            nexxt = frameIndex + 1
        ElseIf frameIndex = 5 Then
            previous = frameIndex - 1
            nexxt = 0
        Else : previous = frameIndex - 1
            nexxt = frameIndex + 1
        End If


        Dim partPose As KeyValuePair(Of Integer, PnQ)
        Dim smoothedPose As PnQ
        Dim q1, q2, q3, q4 As TV_3DQUATERNION
        Dim p1, p2, p3, p4 As TV_3DVECTOR
        ' Each key of the current frame must exist in both neighbours.
        For Each partPose In Frames(frameIndex).OinFrame
            smoothedPose = New PnQ

            thisQuat = Frames(frameIndex).OinFrame(partPose.Key).Quaternion
            neighbourQuat = Frames(nexxt).OinFrame(partPose.Key).Quaternion
            tvMath.TVQuaternionLerp(qw, thisQuat, neighbourQuat, 0.5)
            neighbourQuat = Frames(previous).OinFrame(partPose.Key).Quaternion
            tvMath.TVQuaternionLerp(qw2, thisQuat, neighbourQuat, 0.5)
            tvMath.TVQuaternionLerp(smoothedQuat, qw, qw2, 0.5)
            smoothedPose.Quaternion = smoothedQuat
            pp1 = Frames(frameIndex).OinFrame(partPose.Key).Position
            pp2 = Frames(nexxt).OinFrame(partPose.Key).Position
            tvMath.TVVec3Lerp(pp, pp1, pp2, 0.5)
            pp2 = Frames(previous).OinFrame(partPose.Key).Position
            tvMath.TVVec3Lerp(pp3, pp1, pp2, 0.5)
            tvMath.TVVec3Lerp(p1, pp, pp3, 0.5)
            smoothedPose.Position = p1
            smoothedPose.Scale = Frames(frameIndex).OinFrame(partPose.Key).Scale
            smoothedFrame.OinFrame.Add(partPose.Key, smoothedPose)
        Next
        Dim emitterPose As KeyValuePair(Of Integer, PnQ)

        For Each emitterPose In Frames(frameIndex).PinFrame
            smoothedPose = New PnQ

            thisQuat = Frames(frameIndex).PinFrame(emitterPose.Key).Quaternion
            neighbourQuat = Frames(nexxt).PinFrame(emitterPose.Key).Quaternion
            tvMath.TVQuaternionLerp(qw, thisQuat, neighbourQuat, 0.5)
            neighbourQuat = Frames(previous).PinFrame(emitterPose.Key).Quaternion
            tvMath.TVQuaternionLerp(qw2, thisQuat, neighbourQuat, 0.5)
            tvMath.TVQuaternionLerp(smoothedQuat, qw, qw2, 0.5)
            smoothedPose.Quaternion = smoothedQuat
            pp1 = Frames(frameIndex).PinFrame(emitterPose.Key).Position
            pp2 = Frames(nexxt).PinFrame(emitterPose.Key).Position
            tvMath.TVVec3Lerp(pp, pp1, pp2, 0.5)
            pp2 = Frames(previous).PinFrame(emitterPose.Key).Position
            tvMath.TVVec3Lerp(pp3, pp1, pp2, 0.5)
            tvMath.TVVec3Lerp(p1, pp, pp3, 0.5)
            smoothedPose.Position = p1
            smoothedPose.Scale = Frames(frameIndex).PinFrame(emitterPose.Key).Scale
            smoothedFrame.PinFrame.Add(emitterPose.Key, smoothedPose)
        Next

        smoothedFrame.Index = Frames(frameIndex).Index
        smoothedFrame.Speed = Frames(frameIndex).Speed
        smoothedFrame.soundtomake = Frames(frameIndex).soundtomake
        ' The new frame object replaces the old one, so the neighbours still hold their original
        ' poses.
        Frames(frameIndex) = smoothedFrame
        getFrame(frameIndex)
    End Sub
    ''' <summary>
    ''' Returns the part attached to the handle sphere to its base rotation and position, keeping
    ''' its scale, and stores that pose in the current frame.
    ''' </summary>
    Sub ResetSelectedPart()
        If monsterstuff.Objects.ContainsKey(msphere.connectid) Then
            ' BaseFrame must contain the selected part's key, so parts added after IntFrames
            ' cannot be reset.
            monsterstuff.Objects(msphere.connectid).Quaternion = BaseFrame.OinFrame(msphere.connectid).Quaternion
            monsterstuff.Objects(msphere.connectid).Position = BaseFrame.OinFrame(msphere.connectid).Position
        End If
        ' SetFrame runs even when no part is selected, saving the scene and UI values into the
        ' current frame.
        SetFrame(CurrentFrame)
    End Sub

End Module
