' Applies a fixed step of movement, rotation, scale or mirroring along one axis to whatever the
' movement sphere is attached to: a whole object, one of its bones, or a particle. Before the
' routines in stuff apply an offset from the saved base, the target's base pose is set again, so
' each step starts from the current pose. Movement, rotation and scale finish by setting
' Egads.dohistory and calling Egads.MakeChange.
Imports MTV3D65

Module control

    ''' <summary>
    ''' Moves by xdist along one axis. setbase (or SetBoneBase for a bone) saves the current pose and
    ''' t starts at zero, so xdist itself is the offset.
    ''' </summary>
    Public Sub controlmovement(ByVal action As String, ByVal xdist As Single)
        Dim t As TV_3DVECTOR
        If msphere.connectedparticle = 0 Then
            If msphere.conboneid <> 0 Then
                monsterstuff.Objects(msphere.connectid).SetBoneBase(msphere.conboneid)
            Else
                If msphere.connectid <> 0 Then
                    monsterstuff.Objects(msphere.connectid).setbase()
                End If
            End If

            ' For example, action "y" with xdist 5 sends (0, 5, 0) to PositionSelected, which
            ' snaps it through Input.ptrim with positionsnap; any other action sends a zero
            ' vector.
            Select Case action
                Case "x"
                    t = TVcore.globals.Vector3(xdist + t.x, t.y, t.z)

                Case "y"
                    t = TVcore.globals.Vector3(t.x, xdist + t.y, t.z)

                Case "z"
                    t = TVcore.globals.Vector3(t.x, t.y, xdist + t.z)

            End Select
            stuff.PositionSelected(t)
        Else
            If monsterstuff.selectedobject = 0 Then
                ' A particle is moved from its emitter mesh's current position, so the step adds
                ' to where it already is; this happens only when no monster object is selected.
                t = Effectparticles.Particles(msphere.connectedparticle).emesh.GetPosition()

                Select Case action
                    Case "x"
                        t = TVcore.globals.Vector3(xdist + t.x, t.y, t.z)

                    Case "y"
                        t = TVcore.globals.Vector3(t.x, xdist + t.y, t.z)

                    Case "z"
                        t = TVcore.globals.Vector3(t.x, t.y, xdist + t.z)

                End Select
                Effectparticles.PositionSelectedParticle(t)
            End If
        End If
        Egads.dohistory = True
        Egads.MakeChange()
    End Sub

    Public Sub ControlRotation(ByVal action As String, ByVal xdist As Single)
        Dim q As TV_3DQUATERNION
        ' Rotateify snaps the single angle to RotationSnap and builds the quaternion, e.g. csy
        ' with xdist 15 gives a turn about the y axis only.
        Select Case action
            Case "csx"
                q = Rotateify(TVcore.globals.Vector3(xdist, 0, 0))
            Case "csy"
                q = Rotateify(TVcore.globals.Vector3(0, xdist, 0))
            Case "csz"
                q = Rotateify(TVcore.globals.Vector3(0, 0, xdist))
        End Select

        If msphere.connectedparticle = 0 Then
            ' RotateSelected turns a bone from its base, so the base is first made the current pose.
            If msphere.conboneid <> 0 Then monsterstuff.Objects(msphere.connectid).SetBoneBase(msphere.conboneid)
            stuff.RotateSelected(q)
        Else
            If msphere.conboneid = 0 Then
                Effectparticles.RotateSelectedParticle(q)
            End If
        End If
        Egads.dohistory = True
        Egads.MakeChange()
    End Sub

    Public Sub ControlScale(ByVal action As String, ByVal xdist As Single)
        ' While islocked is True nothing is scaled, but history is still flagged below.
        If Not islocked = True Then
            If msphere.connectedparticle = 0 Then
                ' For a bone, the new scale is its current scale plus xdist, so steps add up:
                ' current (1, 1, 1) with "all" and 0.1 gives (1.1, 1.1, 1.1).
                If msphere.connectid <> 0 And msphere.conboneid <> 0 Then
                    Dim cur As TV_3DVECTOR = monsterstuff.Objects(msphere.connectid).bonescale(msphere.conboneid)
                    Dim t As TV_3DVECTOR

                    Select Case action
                        Case "x"
                            t = TVcore.globals.Vector3(xdist + cur.x, cur.y, cur.z)
                        Case "y"
                            t = TVcore.globals.Vector3(cur.x, xdist + cur.y, cur.z)
                        Case "z"
                            t = TVcore.globals.Vector3(cur.x, cur.y, xdist + cur.z)
                        Case "all"
                            t = TVcore.globals.Vector3(xdist + cur.x, xdist + cur.y, xdist + cur.z)
                    End Select

                    monsterstuff.Objects(msphere.connectid).bonescale(msphere.conboneid) = t
                Else
                    If msphere.connectid <> 0 Then
                        ' For a whole object the base is saved first, and ScaleSelected adds this
                        ' offset to each bone's basebonesca value.
                        monsterstuff.Objects(msphere.connectid).setbase()
                        Dim t As TV_3DVECTOR
                        Select Case action
                            Case "x"
                                t = TVcore.globals.Vector3(xdist, 0, 0)
                            Case "y"
                                t = TVcore.globals.Vector3(0, xdist, 0)
                            Case "z"
                                t = TVcore.globals.Vector3(0, 0, xdist)
                            Case "all"
                                t = TVcore.globals.Vector3(xdist, xdist, xdist)
                        End Select
                        stuff.ScaleSelected(t)
                    End If
                End If
            End If
        End If
        Egads.dohistory = True
        Egads.MakeChange()
    End Sub
    Public Sub ControlMirror(ByVal action As String)

        ' Mirroring applies only to a whole object with no particle attached: it negates one
        ' position component, e.g. "x" turns (3, 2, 0) into (-3, 2, 0), then saves that as the new
        ' base and calls A.Update.
        If msphere.conboneid = 0 And msphere.connectedparticle = 0 Then

            Dim t As TV_3DVECTOR = monsterstuff.Objects(msphere.connectid).Position

            Select Case action
                Case "x"
                    t.x = -t.x
                Case "y"
                    t.y = -t.y
                Case "z"
                    t.z = -t.z
            End Select
            monsterstuff.Objects(msphere.connectid).Position = t
            monsterstuff.Objects(msphere.connectid).setbase()
            monsterstuff.Objects(msphere.connectid).A.Update()

        End If
    End Sub

End Module
