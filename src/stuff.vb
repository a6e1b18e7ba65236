' Runs the on-screen manipulation sphere. On each call, ClickonMonsterSphereCheck turns a drag on
' one of the sphere's handle meshes into a move, rotation or scale of the attached object or bone.
' After a long press on a part it starts sliding that part, and on release it saves the base pose
' again. PositionSelected, ScaleSelected and RotateSelected snap an offset through Input.ptrim and
' apply it to the selection; Rotateify builds the rotation from per-axis angles. Because the base
' is saved when a drag begins and a whole object is restored to it before each offset, the offset
' counts from the drag start.
Imports MTV3D65

Public Module stuff

    Public holdcount As Integer
    Public lastspotbeforeslide As TV_3DMATRIX

    Public monstermirror As Boolean = True

    ''' <summary>
    ''' Holds the name of the pressed handle mesh: x, y and z move or scale along an axis, csx, csy
    ''' and csz rotate, and empty means no drag.
    ''' </summary>
    Public action As String = "" '' for buttons pushed
    Public sty As Single
    Public stx As Single

    Public positionsnap As Single = 5
    Public ScaleSnap As Single = 0.05
    Public RotationSnap As Single = 15

    Public downed As Boolean 'used for pulling the csphere out
    Public msphere As csphere 'the orb with the movement tools

    Public Sub intMonsterSphere()
        msphere = New csphere()
        msphere.Visable = False
    End Sub
    Public Function qlimit(ByVal q As TV_3DQUATERNION) As TV_3DQUATERNION
        Return q
    End Function

    Public Sub ClickonMonsterSphereCheck()
        Dim objid As Integer = msphere.connectid
        Dim boneid As Integer = msphere.conboneid


        ''sliding
        If downed AndAlso Not objid = 0 And Not action = "" Then
            Dim slidescrx, slidescry, move2screenx As Single
            Dim slidein As TV_3DVECTOR
            ' Drag distance scales with zoom: a 100-pixel drag at zzoom 100 gives 100 * 1 / 50 = 2
            ' units.
            slidescrx = ((Input.tmpMouseX - stx) * (Input.zzoom / 100)) / 50
            slidescry = ((Input.tmpMouseY - sty) * (Input.zzoom / 100)) / 50
            move2screenx = Input.tmpMouseX - stx
            If boneid = 0 Then
                monsterstuff.Objects(objid).restoreBase()
            End If

            ' With left shift held the handles scale instead, with the distance divided by another
            ' 50, so the 100-pixel example gives 0.04; the rotation handles scale all three axes
            ' evenly.
            If TVcore.InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_LEFTSHIFT) Then
                slidescrx /= 50
                Select Case action
                    Case "z"
                        slidein = TVcore.globals.Vector3(0, 0, slidescrx)
                        ScaleSelected(slidein)
                    Case "y"
                        slidein = TVcore.globals.Vector3(0, slidescrx, 0)
                        ScaleSelected(slidein)
                    Case "x"
                        slidein = TVcore.globals.Vector3(slidescrx, 0, 0)
                        ScaleSelected(slidein)
                    Case "csx"
                        slidein = TVcore.globals.Vector3(slidescrx, slidescrx, slidescrx)
                        ScaleSelected(slidein)
                    Case "csy"
                        slidein = TVcore.globals.Vector3(slidescrx, slidescrx, slidescrx)
                        ScaleSelected(slidein)
                    Case "csz"
                        slidein = TVcore.globals.Vector3(slidescrx, slidescrx, slidescrx)
                        ScaleSelected(slidein)
                End Select
                ScaleSelected(slidein)
            Else

                ' The rotation handles use the raw pixel distance, so a 30-pixel drag gives an
                ' angle of 30 before RotationSnap is applied in Rotateify.
                Select Case action
                    Case "x"
                        PositionSelected(TVcore.globals.Vector3(slidescrx, 0, 0))
                    Case "y"
                        PositionSelected(TVcore.globals.Vector3(0, slidescrx, 0))
                    Case "z"
                        PositionSelected(TVcore.globals.Vector3(0, 0, slidescrx))
                    Case "csx"
                        RotateSelected(Rotateify(TVcore.globals.Vector3(move2screenx, 0, 0)))
                    Case "csy"
                        RotateSelected(Rotateify(TVcore.globals.Vector3(0, move2screenx, 0)))
                    Case "csz"
                        RotateSelected(Rotateify(TVcore.globals.Vector3(0, 0, move2screenx)))
                End Select
            End If
        End If

        ' A press on a mesh whose name does not start with b begins a handle drag and saves the
        ' object's base; a press on anything other than a mesh counts up holdcount.
        If Input.button1 And TVcore.onscreen Then
            If downed = False Then
                If Input.Collide() Then
                    If TVcore.CollisionResult.GetCollisionObjectType() = CONST_TV_OBJECT_TYPE.TV_OBJECT_MESH Then


                        stx = Input.tmpMouseX
                        sty = Input.tmpMouseY

                        Dim tname As String = TVcore.CollisionResult.GetCollisionMesh().GetMeshName()
                        If Not tname.StartsWith("b") Then
                            downed = True
                            action = tname
                            '' restores the position for object if we were to be dragging stuff around
                            If monsterstuff.Objects.ContainsKey(objid) Then
                                monsterstuff.Objects(objid).setbase()
                            End If
                        End If
                    Else
                        holdcount += 1
                        ' After more than 50 calls held on an actor, its name is parsed with Val
                        ' as the part id, its matrix is kept in lastspotbeforeslide, and the part
                        ' is selected, detached and slid; with left control held, a copy from
                        ' copything is used instead.
                        If holdcount > 50 Then
                            Dim partId As Integer = CInt(Val(TVcore.CollisionResult.GetCollisionActor().GetName()))
                            lastspotbeforeslide = monsterstuff.Objects(partId).A.GetMatrix()
                            '' make a copy
                            If TVcore.InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_LEFTCONTROL) Then
                                partId = TVcore.copything(partId)
                                Input.selectobject(partId)
                                monsterstuff.Objects(partId).Disconnect()
                                holdcount = 0
                                Input.startslidingpart()
                            Else
                                Input.selectobject(partId)
                                monsterstuff.Objects(partId).Disconnect()
                                holdcount = 0
                                Input.startslidingpart()
                            End If
                        End If
                    End If
                End If
            End If

        End If
        ' On release, a press that never became a handle drag goes to monsterselection, and the
        ' base pose is saved again so the next drag starts from the result.
        If Input.globalclickup Then
            holdcount = 0
            If downed = False Then
                Input.monsterselection()
            End If
            downed = False
            action = ""
            If boneid <> 0 Then
                monsterstuff.Objects(objid).SetBoneBase(boneid)
            Else
                If msphere.connectid <> 0 Then
                    monsterstuff.Objects(msphere.connectid).setbase()
                End If
            End If
        End If
    End Sub

    Public Sub PositionSelected(ByVal p As TV_3DVECTOR)
        ' Snapping happens before the lock check; a whole object moves relative to where it is,
        ' while a bone is first put back at basebonepos so the offset counts from its saved
        ' position.
        p = Input.ptrim(p, TVcore.globals.Vector3(positionsnap, positionsnap, positionsnap))

        If islocked Then Return
        If msphere.conboneid = 0 Then
            monsterstuff.Objects(msphere.connectid).MoveRelative(p)
        Else
            monsterstuff.Objects(msphere.connectid)(msphere.conboneid) = monsterstuff.Objects(msphere.connectid).basebonepos(msphere.conboneid)
            monsterstuff.Objects(msphere.connectid).MoveBone(msphere.conboneid, p)
        End If
    End Sub

    Public Sub ScaleSelected(ByVal p As TV_3DVECTOR)
        p = Input.ptrim(p, TVcore.globals.Vector3(ScaleSnap, ScaleSnap, ScaleSnap))
        If islocked Then Return

        If msphere.conboneid = 0 Then

            ' Equal components mean a uniform scale, which also scales bone positions; each bone's
            ' scale then becomes its base plus p, e.g. base (1, 1, 1) and p (0.1, 0.1, 0.1) gives
            ' (1.1, 1.1, 1.1).
            If p.x = p.y And p.x = p.z Then
                monsterstuff.Objects(msphere.connectid).ScaleBonePositions(p.y)
            End If

            For Each bn As KeyValuePair(Of Integer, TVMesh) In monsterstuff.Objects(msphere.connectid).bonecube
                Dim sp As TV_3DVECTOR = Nothing
                TVcore.tvMath.TVVec3Add(sp, p, monsterstuff.Objects(msphere.connectid).basebonesca(bn.Key))
                monsterstuff.Objects(msphere.connectid).bonescale(bn.Key) = sp
            Next
        Else
            TVcore.tvMath.TVVec3Add(p, p, monsterstuff.Objects(msphere.connectid).basebonesca(msphere.conboneid))
            monsterstuff.Objects(msphere.connectid).bonescale(msphere.conboneid) = p
        End If
    End Sub


    Public Sub RotateSelected(ByVal q As TV_3DQUATERNION)
        If islocked Then Return


        If msphere.conboneid = 0 Then
            If msphere.connectid Then

                ' The turn is combined with the object's current rotation; during a drag,
                ' restoreBase has already reset the object to its saved base, so the whole drag
                ' angle is applied once.
                TVcore.tvMath.TVQuaternionMultiply(q, q, monsterstuff.Objects(msphere.connectid).Quaternion)
                monsterstuff.Objects(msphere.connectid).Quaternion = q
            End If
        Else


            ' The bone is reset to baseboneq first, so q turns the saved rotation rather than
            ' adding to earlier calls.
            monsterstuff.Objects(msphere.connectid).bonequat(msphere.conboneid) = monsterstuff.Objects(msphere.connectid).baseboneq(msphere.conboneid)
            TVcore.tvMath.TVQuaternionMultiply(q, q, monsterstuff.Objects(msphere.connectid).bonequat(msphere.conboneid))
            monsterstuff.Objects(msphere.connectid).bonequat(msphere.conboneid) = q
        End If
    End Sub

    Public Function Rotateify(ByVal Rot As TV_3DVECTOR) As TV_3DQUATERNION
        ' Angles are snapped, then one axis rotation is built per component and multiplied in x,
        ' y, z order; quaternion products do not commute, so changing this order changes the
        ' result when more than one angle is nonzero.
        Rot = Input.ptrim(Rot, TVcore.globals.Vector3(RotationSnap, RotationSnap, RotationSnap))
        Dim qx As TV_3DQUATERNION
        Dim qy As TV_3DQUATERNION
        Dim qz As TV_3DQUATERNION
        Dim final As TV_3DQUATERNION
        Dim axis As TV_3DVECTOR

        axis = TVcore.globals.Vector3(1, 0, 0)
        TVcore.tvMath.TVQuaternionRotationAxis(qx, axis, Rot.x)
        axis = TVcore.globals.Vector3(0, 1, 0)
        TVcore.tvMath.TVQuaternionRotationAxis(qy, axis, Rot.y)
        axis = TVcore.globals.Vector3(0, 0, 1)
        TVcore.tvMath.TVQuaternionRotationAxis(qz, axis, Rot.z)
        TVcore.tvMath.TVQuaternionMultiply(final, qx, qy)
        TVcore.tvMath.TVQuaternionMultiply(final, final, qz)
        Return final
    End Function


End Module
