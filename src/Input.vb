' Handles the editor's per-frame mouse and keyboard input: picking, hover highlighting, selection,
' zoom, and placing or sliding parts. AllInput reads the absolute mouse position and buttons into
' module fields, and through ClickUp it turns a left-button release into globalclickup, which the
' selection and sliding routines then read. Picks go through Scene.MousePick into the shared
' CollisionResult. Actor names are read as keys into Objects, and much of the work on Objects runs
' under SyncLock Objects. Placing a part snaps the hit point, turns the part along the surface
' normal and, when it lands on another part, converts its pose with RealativeLoc before ConnectTo.
Imports MTV3D65
Imports System.Windows.Forms
Imports System.Math

Module Input
    Public rotate As Single = 45
    Public rotate2 As Single = 45
    ''' <summary>
    ''' Zoomer changes this by 10% per wheel step and clamps it to zzoommin..zzoommax; being a
    ''' Short, each result is rounded to a whole number.
    ''' </summary>
    Public zzoom As Short = 200
    Public zzoommin As Single = 100
    Public zzoommax As Single = 2000
    ''' <summary>
    ''' Holds the last seen pressed state per key code, indexed 0 to 300, which iskeyup uses to
    ''' report a key once on its release.
    ''' </summary>
    Public keydown(300) As Boolean
    ''' <summary>
    ''' Left button state from the previous ClickUp call, used to spot the release.
    ''' </summary>
    Public MB1 As Boolean

    Public inputmode As Integer
    Public button2 As Boolean
    Public button1 As Boolean
    Public button3 As Boolean
    Public button4 As Boolean

    Public mspeed As Single
    Public actorselect As TVActor
    Public ok As Boolean
    Public campos As TV_3DVECTOR

    ''' <summary>
    ''' Wheel value from the previous Zoomer call. Only the direction of the change is used, so one
    ''' call zooms by at most one step.
    ''' </summary>
    Public wheelold As Integer
    ''' <summary>
    ''' Absolute mouse position from GetAbsMouseState; every mouse pick in this module uses these.
    ''' </summary>
    Public tmpMouseY As Integer
    Public tmpMouseX As Integer
    Public mousex As Integer
    Public mousey As Integer
    Public wheel As Integer

    ''' <summary>
    ''' Set once per AllInput call from ClickUp, so it is True only for the call in which the left
    ''' button is let go.
    ''' </summary>
    Public globalclickup As Boolean
    ''' <summary>
    ''' Key of the actor last hovered, read from its name with Val.
    ''' </summary>
    Public HoverObject As Integer
    Public sculpting As Boolean
    Public profiler As Boolean
    Public follow As Boolean

    ''' <summary>
    ''' Reports the release edge. While the key is down it returns False and marks the key, and the
    ''' first call after the key comes up returns True and clears the mark. For held, held,
    ''' released, released it returns False, False, True, False. Off screen it returns False without
    ''' touching the mark.
    ''' </summary>
    Function iskeyup(ByVal keynum As Integer) As Boolean
        If onscreen = True Then
            If InputEngine.IsKeyPressed(keynum) = True Then
                keydown(keynum) = True
                iskeyup = False
            ElseIf keydown(keynum) = True Then
                iskeyup = True
                keydown(keynum) = False
            End If
        Else : iskeyup = False
        End If
    End Function

    ''' <summary>
    ''' Detects a release of the left button through MB1, the same way iskeyup does for keys. The
    ''' release also calls MakeChange, which records a step only if dohistory is set. Off screen the
    ''' result stays False and MB1 keeps its value.
    ''' </summary>
    Function ClickUp() As Boolean
        If onscreen = True Then
            ClickUp = False
            If button1 = True Then
                MB1 = True
            ElseIf MB1 = True Then
                ClickUp = True
                MB1 = False
                MakeChange()
            End If
        End If
    End Function

    Sub AllInput()
        Try
            InputEngine.SetMouseSensitivity(10)
            ' Fills the absolute position, the four buttons and the wheel value that the rest of
            ' this module reads.
            InputEngine.GetAbsMouseState(tmpMouseX, tmpMouseY, button1, button2, button3, button4, wheel)
            InputEngine.GetMouseState(mousex, mousey)
            ' Each call consumes the release, so ClickUp runs once here and other routines read
            ' globalclickup instead.
            globalclickup = ClickUp()
            If onscreen = True Then
                Zoomer()



                If globalclickup = True Then
                    MakerDisplay.Display.Cursor = Cursors.Default
                End If

                If iskeyup(CONST_TV_KEY.TV_KEY_F1) = True Then
                    If profiler = True Then
                        Engine.EnableProfiler(False)
                        profiler = False
                    Else
                        profiler = True
                        Engine.EnableProfiler(True)
                    End If
                End If

                ' With both connection ids set, the gizmo is hidden. Otherwise its six parts go
                ' back to their plain materials, so a highlight set below lasts only while the
                ' mouse stays over that part.
                If (msphere.connectid <> vbNullString And msphere.connectedparticle <> vbNullString) = True Then
                    msphere.Visable = False
                Else
                    msphere.x.SetMaterial(matx)
                    msphere.y.SetMaterial(maty)
                    msphere.z.SetMaterial(matz)
                    msphere.csx.SetMaterial(matx)
                    msphere.csy.SetMaterial(maty)
                    msphere.csz.SetMaterial(matz)
                End If
                ' Bone cubes of the gizmo's object are likewise reset to bmat before the hover
                ' test.
                SyncLock Objects
                    If Objects.ContainsKey(msphere.connectid) Then
                        Dim pair As KeyValuePair(Of Integer, TVMesh)
                        For Each pair In Objects(msphere.connectid).bonecube
                            pair.Value.SetMaterial(bmat)
                        Next
                    End If
                End SyncLock
                ' The ground is disabled so the hover pick cannot land on it; the sliding routines
                ' enable it only around their own pick.
                groundobject.Enable(False)
                If Collide() Then


                    ' Val turns the actor's name back into a numeric key for HoverObject. The
                    ' render surface then gets the background and this actor alone, while the
                    ' other branches draw only the background before the glow update.
                    If CollisionResult.GetCollisionObjectType = CONST_TV_OBJECT_TYPE.TV_OBJECT_ACTOR Then
                        Dim actor As TVActor
                        actor = CollisionResult.GetCollisionActor
                        MakerDisplay.StatusLabel.Text = actor.GetName
                        HoverObject = Val(actor.GetName)
                        RenderSurface.StartRender()
                        Screen.Draw_Background()
                        actor.Render()
                        RenderSurface.EndRender()
                        Effect.UpdateGlow()

                    ElseIf CollisionResult.GetCollisionObjectType = CONST_TV_OBJECT_TYPE.TV_OBJECT_MESH Then
                        Dim meshName As String = CollisionResult.GetCollisionMesh.GetMeshName
                        Dim nameFields() As String
                        MakerDisplay.StatusLabel.Text = meshName

                        ' Names starting with "br" are split on ":" and the third field is read as
                        ' a bonecube key, so a third field of 5 highlights bonecube(5) of the
                        ' connected object with bmath.
                        If meshName.StartsWith("br") Then
                            nameFields = meshName.Split(":")
                            SyncLock Objects
                                If Objects.ContainsKey(msphere.connectid) Then
                                    Dim boneKey As Integer = Val(nameFields(2))
                                    If Objects(msphere.connectid).bonecube.ContainsKey(boneKey) Then
                                        Objects(msphere.connectid).bonecube(boneKey).SetMaterial(bmath)
                                    End If
                                End If
                            End SyncLock
                        Else
                            ' Hovering "csz" highlights msphere.csx and "csx" highlights msphere.csz.
                            ' The arrows and csy match directly.
                            Select Case meshName
                                Case "x"
                                    msphere.x.SetMaterial(matxh)
                                    sethcursor()
                                Case "y"
                                    msphere.y.SetMaterial(matyh)
                                    sethcursor()
                                Case "z"
                                    msphere.z.SetMaterial(matzh)
                                    sethcursor()
                                Case "csz"
                                    msphere.csx.SetMaterial(matxh)
                                    sethcursor()
                                Case "csy"
                                    msphere.csy.SetMaterial(matyh)
                                    sethcursor()
                                Case "csx"
                                    msphere.csz.SetMaterial(matzh)
                                    sethcursor()

                            End Select
                        End If
                        RenderSurface.StartRender()
                        Screen.Draw_Background()
                        RenderSurface.EndRender()
                        Effect.UpdateGlow()

                    Else
                        RenderSurface.StartRender()
                        Screen.Draw_Background()
                        RenderSurface.EndRender()
                        Effect.UpdateGlow()

                    End If
                Else
                    RenderSurface.StartRender()
                    Screen.Draw_Background()
                    RenderSurface.EndRender()
                    Effect.UpdateGlow()

                End If

            End If
        Catch ex As Exception
        End Try
    End Sub

    Sub updatetriangles()
        ' Sums GetTriangleCount over every object's actor and shows it, with the object count, in
        ' two labels.
        Dim tricount As Integer = 0
        For Each pair As KeyValuePair(Of Integer, things) In Objects
            tricount += pair.Value.A.GetTriangleCount
        Next
        MakerDisplay.Label12.Text = "Triangle Count: " & tricount
        MakerDisplay.Label21.Text = "Object Count: " & Objects.Count

    End Sub

    ''' <summary>
    ''' Wheel up shrinks zzoom by 10% and wheel down grows it by 10%. autocamzoomplus moves by 20%
    ''' of the new zzoom only when no clamp applied. From 200, one step up gives 180 and lowers
    ''' autocamzoomplus by 36.
    ''' </summary>
    Sub Zoomer()
        If wheel > wheelold Then
            ' The Double result is rounded back to a Short with ties to even, so 185 becomes 166.5
            ' and is stored as 166.
            zzoom -= zzoom * 0.1
            If zzoom < zzoommin Then
                zzoom = zzoommin
            Else
                autocamzoomplus -= zzoom * 0.2
            End If
        End If
        If wheel < wheelold Then
            zzoom += zzoom * 0.1
            If zzoom > zzoommax Then
                zzoom = zzoommax
            Else
                autocamzoomplus += zzoom * 0.2
            End If
        End If
        wheelold = wheel
    End Sub


    Sub monsterinput()
        If islocked = False Then
            If iskeyup(CONST_TV_KEY.TV_KEY_DELETE) = True Then
                If Objects.ContainsKey(selectedobject) = True Then
                    SyncLock Objects
                        Dim currentselect As Integer
                        ' The key is kept and the selection cleared first, so the object's bone
                        ' cubes are hidden and the gizmo detached. Only then is the object
                        ' destroyed, removed and a history step offered.
                        currentselect = selectedobject
                        selectobject(0)
                        Objects(currentselect).destroy()
                        Objects.Remove(currentselect)
                        MakeChange()
                    End SyncLock
                End If
            End If
        End If
    End Sub

    Sub monsterselection() 'select a part (or bone) by clicking on it
        ' Acts only on the call where the left button is released. Collide tries meshes before
        ' actors, so any mesh hit, such as a bone cube, takes priority over a part.
        If globalclickup = True Then
            If Collide() Then
                If CollisionResult.GetCollisionObjectType = CONST_TV_OBJECT_TYPE.TV_OBJECT_ACTOR Then 'if an object was selected, select it
                    Dim selectnum As Integer

                    selectnum = Val(CollisionResult.GetCollisionActor.GetName)
                    If Objects.ContainsKey(selectnum) Then
                        selectobject(selectnum)
                    End If
                Else
                    Dim meshName As String = CollisionResult.GetCollisionMesh.GetMeshName
                    Dim nameFields() As String

                    ' Names starting with "b" are split on ":" and the third field is the bone
                    ' number, a wider test than the "br" check in AllInput.
                    If meshName.StartsWith("b") Then
                        nameFields = meshName.Split(":")
                        selectbone(Val(nameFields(2)))
                    End If
                End If
            End If
        End If
    End Sub

    Public Sub startslidingpart()
        If islocked = False Then
            MakerDisplay.stopothertimers()
            MakerDisplay.OtherPartPlaceTimer.Enabled = True
            msphere.Visable = False
        End If
    End Sub

    ''' <summary>
    ''' Snaps each coordinate to a grid whose step is snap.x; only snap.x is read, and 0 turns
    ''' snapping off. For a step of 0.5, s is 50 and x = 12.3 gives 0.246, which rounds to 0.25 and
    ''' scales back to 12.5.
    ''' </summary>
    Public Function ptrim(ByVal p As TV_3DVECTOR, ByVal snap As TV_3DVECTOR) As TV_3DVECTOR
        Dim snapping As Boolean
        If snap.x = 0 Then
            snapping = False

        Else
            snapping = True

        End If
        If snapping = True Then
            Dim s As Single
            s = snap.x * 100
            p.x = Math.Round((p.x / s), 2, MidpointRounding.ToEven) * s
            p.y = Math.Round((p.y / s), 2, MidpointRounding.ToEven) * s
            p.z = Math.Round((p.z / s), 2, MidpointRounding.ToEven) * s

        End If
        Return p
    End Function

    ''' <summary>
    ''' Moves the selected part over the surface under the mouse and fixes it on the release. The
    ''' part is switched off during the pick so the ray cannot hit the part itself. The ground is
    ''' included only while the camera is at or above height 0 and ShowGround is set.
    ''' </summary>
    Sub monsterpartslide()
        Try
            If onscreen = True Then

                SyncLock Objects

                    ' Read from globalclickup, so AllInput must already have run for this input
                    ' pass.
                    Dim released As Boolean = globalclickup
                    Objects(selectedobject).Toggle(False)
                    If Camera.GetPosition.y < 0 Then
                        groundobject.Enable(False)
                    ElseIf ShowGround = True Then
                        groundobject.Enable(True)
                    End If
                    msphere.Visable = False
                    CollisionResult = Scene.MousePick(tmpMouseX, tmpMouseY, 9, CONST_TV_TESTTYPE.TV_TESTTYPE_ACCURATETESTING)
                    Objects(selectedobject).Toggle(True)
                    groundobject.Enable(False)

                    If CollisionResult.IsCollision = True Then
                        Dim lookPoint As TV_3DVECTOR
                        Dim impact As TV_3DVECTOR
                        ' The hit point is snapped, and adding the surface normal gives a point
                        ' one normal away from it. Looking at that point and then turning 90
                        ' degrees about X sets the part's orientation from the surface.
                        impact = ptrim(CollisionResult.GetCollisionImpact, globals.Vector3(positionsnap, positionsnap, positionsnap))
                        lookPoint = CollisionResult.GetCollisionNormal
                        Objects(selectedobject).Position = impact
                        tvMath.TVVec3Add(lookPoint, impact, lookPoint)
                        Objects(selectedobject).A.LookAtPoint(lookPoint)
                        Objects(selectedobject).A.RotateX(90)
                        Objects(selectedobject).Quaternion = Objects(selectedobject).A.GetQuaternion
                        Objects(selectedobject).setbase()

                        If released = True Then
                            ' Dropped on another part: the world pose is converted to one relative
                            ' to that part before ConnectTo, and the converted values are then
                            ' assigned.
                            If CollisionResult.GetCollisionObjectType = CONST_TV_OBJECT_TYPE.TV_OBJECT_ACTOR Then 'if an object was selected,
                                Dim selectnum As Integer
                                Dim PnQ As PnQ
                                selectnum = Val(CollisionResult.GetCollisionActor.GetName) 'connect to it
                                PnQ = New PnQ
                                PnQ.Position = Objects(selectedobject).Position
                                PnQ.Quaternion = Objects(selectedobject).Quaternion
                                PnQ = RealativeLoc(Objects(selectnum), PnQ)
                                Objects(selectedobject).ConnectTo(Objects(selectnum))
                                Objects(selectedobject).Quaternion = PnQ.Quaternion
                                Objects(selectedobject).Position = PnQ.Position
                                Objects(selectedobject).setbase()

                            Else
                                ' Dropped on anything other than a part, such as the ground, the
                                ' part is disconnected and keeps its new spot.
                                Objects(selectedobject).Disconnect()

                            End If
                        End If

                    ElseIf released = True Then

                        ' Released over nothing: the part returns to the matrix saved in
                        ' lastspotbeforeslide, and its stored position and quaternion are read
                        ' back from that matrix.
                        Objects(selectedobject).A.SetMatrix(lastspotbeforeslide)
                        Dim stood As TV_3DVECTOR = Objects(selectedobject).A.GetPosition
                        Objects(selectedobject).Quaternion = Objects(selectedobject).A.GetQuaternion
                        Objects(selectedobject).Position = stood

                        Objects(selectedobject).A.Update()
                    End If
                    ' The release ends sliding. The part list is re-enabled, OtherPartPlaceTimer
                    ' stops, bone cubes are hidden on every object except the gizmo's, the gizmo
                    ' is shown and Timer1 resumes.
                    If released = True Then

                        MakerDisplay.PartsList.Enabled = True
                        MakerDisplay.OtherPartPlaceTimer.Stop()

                        For Each pair As KeyValuePair(Of Integer, things) In Objects
                            If pair.Key <> msphere.connectid Then
                                pair.Value.togglebones(False)
                            End If
                        Next
                        msphere.Visable = True

                        MakerDisplay.Timer1.Start()
                    End If
                End SyncLock
            End If
        Catch ex As Exception
            MsgBox("Epic FAIL")
        End Try
    End Sub

    ''' <summary>
    ''' Places the new part stored at key wobjectcount, committing while the left button is down
    ''' rather than on its release. A press over a part connects it with a relative pose and records
    ''' a step, and a press over nothing destroys it. A press over any other surface leaves it
    ''' there, unconnected and without a step.
    ''' </summary>
    Sub newmonsterpartinput()
        If onscreen = True Then
            SyncLock Objects
                Objects(wobjectcount).Toggle(False)
                If Camera.GetPosition.y < 0 Then
                    groundobject.Enable(False)
                ElseIf ShowGround = True Then
                    groundobject.Enable(True)
                End If
                msphere.Visable = False
                CollisionResult = Scene.MousePick(tmpMouseX, tmpMouseY, 9, CONST_TV_TESTTYPE.TV_TESTTYPE_ACCURATETESTING)
                groundobject.Enable(False)
                ' The gizmo is shown again right after the pick, whereas sliding keeps it hidden
                ' until the release.
                msphere.Visable = True

                Objects(wobjectcount).Toggle(True)


                If CollisionResult.IsCollision = True Then
                    Dim lookPoint As TV_3DVECTOR
                    Dim impact As TV_3DVECTOR
                    impact = ptrim(CollisionResult.GetCollisionImpact, globals.Vector3(positionsnap, positionsnap, positionsnap))
                    lookPoint = CollisionResult.GetCollisionNormal
                    Objects(wobjectcount).Position = impact
                    tvMath.TVVec3Add(lookPoint, impact, lookPoint)
                    Objects(wobjectcount).A.LookAtPoint(lookPoint)
                    Objects(wobjectcount).A.RotateX(90)
                    Objects(wobjectcount).A.Update()
                    Objects(wobjectcount).Quaternion = Objects(wobjectcount).A.GetQuaternion
                    If button1 = True Then

                        If CollisionResult.GetCollisionObjectType = CONST_TV_OBJECT_TYPE.TV_OBJECT_ACTOR Then 'if an object was selected,
                            Dim selectnum As Integer

                            selectnum = Val(CollisionResult.GetCollisionActor.GetName) 'connect to it
                            Dim PnQ As PnQ
                            PnQ = New PnQ
                            PnQ.Position = Objects(wobjectcount).Position
                            PnQ.Quaternion = Objects(wobjectcount).Quaternion
                            PnQ = RealativeLoc(Objects(selectnum), PnQ)
                            Objects(wobjectcount).ConnectTo(Objects(selectnum))
                            Objects(wobjectcount).Position = PnQ.Position
                            Objects(wobjectcount).Quaternion = PnQ.Quaternion
                            ' Setting dohistory just before MakeChange makes this placement record
                            ' exactly one step.
                            dohistory = True
                            MakeChange()

                        End If
                    End If
                Else
                    If button1 = True Then
                        Objects(wobjectcount).destroy()
                    End If


                End If
                If button1 = True Then
                    MakerDisplay.PartPlaceTimer.Stop()
                    MakerDisplay.PartsList.Enabled = True
                    MakerDisplay.Timer1.Start()
                End If
            End SyncLock
        End If
    End Sub

    ''' <summary>
    ''' Uses the CHelper actor to express a world pose relative to base. The helper is detached,
    ''' reset to mreset, given the world pose, attached to base's actor and updated, and its
    ''' position and normalized quaternion are read back. It ends detached and disabled, so each
    ''' call starts from the same state.
    ''' </summary>
    Function RealativeLoc(ByVal base As things, ByVal Loc As PnQ) As PnQ
        CHelper.Enable(True)
        Dim relative As New PnQ
        CHelper.AttachTo(CONST_TV_NODETYPE.TV_NODE_NONE, 0, 0)
        CHelper.SetMatrix(mreset)
        CHelper.SetPosition(Loc.Position.x, Loc.Position.y, Loc.Position.z)
        CHelper.SetQuaternion(Loc.Quaternion)
        CHelper.AttachTo(CONST_TV_NODETYPE.TV_NODE_ACTOR, base.A.GetIndex, 0, True)
        CHelper.Update()
        relative.Position = CHelper.GetPosition
        tvMath.TVQuaternionNormalize(relative.Quaternion, CHelper.GetQuaternion)
        CHelper.AttachTo(CONST_TV_NODETYPE.TV_NODE_NONE, 0, 0)
        CHelper.Enable(False)
        Return relative
    End Function

    Public Sub selectobject(ByVal number As Integer)
        ' Runs when the number changes, or when a bone is connected, so picking the same object
        ' again clears the bone selection. The gizmo is detached and the old object's bones hidden
        ' before switching, and a number with no entry in Objects leaves nothing selected.
        If (selectedobject = number) = False Or msphere.conboneid <> vbNullString Then

            SyncLock Objects

                msphere.ConnectSphere(vbNullString, vbNullString)
                If Objects.ContainsKey(selectedobject) = True Then
                    Objects(selectedobject).togglebones(False)
                End If
                selectedobject = number
                If Objects.ContainsKey(selectedobject) = True Then
                    Objects(number).togglebones(True)
                    msphere.ConnectSphere(number, vbNullString)
                End If
            End SyncLock
        End If
    End Sub

    Public Sub selectbone(ByVal number As Integer)
        ' Sets that bone as the selected object's base and moves the gizmo onto it.
        If selectedobject <> vbNullString Then
            Objects(selectedobject).SetBoneBase(number)
            msphere.ConnectSphere(selectedobject, number)
        End If
    End Sub

    ''' <summary>
    ''' Picks meshes first and picks actors only if no mesh was hit. The hit stays in
    ''' CollisionResult for the caller to read.
    ''' </summary>
    Public Function Collide() As Boolean
        CollisionResult = Scene.MousePick(tmpMouseX, tmpMouseY, CONST_TV_OBJECT_TYPE.TV_OBJECT_MESH, CONST_TV_TESTTYPE.TV_TESTTYPE_ACCURATETESTING) 'test for the bones first
        If CollisionResult.IsCollision = False Then
            CollisionResult = Scene.MousePick(tmpMouseX, tmpMouseY, CONST_TV_OBJECT_TYPE.TV_OBJECT_ACTOR, CONST_TV_TESTTYPE.TV_TESTTYPE_ACCURATETESTING)
        End If
        Collide = CollisionResult.IsCollision
    End Function

    ''' <summary>
    ''' Returns only the x, y and z parts of the bone's rotation quaternion from its decomposed
    ''' matrix; w, scale and position are dropped.
    ''' </summary>
    Function getbonerotation(ByVal actor As TVActor, ByVal bone As Integer) As TV_3DVECTOR 'get the quaternion of a bone
        Dim tmat As TV_3DMATRIX
        Dim PosV As TV_3DVECTOR
        Dim scaleV As TV_3DVECTOR
        Dim qrotate As TV_3DQUATERNION


        tmat = actor.GetBoneMatrix(bone, False)
        tvMath.TVMatrixDecompose(scaleV, qrotate, PosV, tmat)
        getbonerotation = globals.Vector3(qrotate.x, qrotate.y, qrotate.z)

    End Function
End Module
