''' <summary>
''' Builds a movable gizmo out of two hidden parent meshes and six visible child meshes: x, y and z
''' are loaded from dir.tvm and hang off cube, and csx, csy and csz are loaded from csphere.tvm and
''' hang off sphere. ConnectSphere attaches both parents to an object's actor, at its root or a
''' bone, and ConnectToParticle attaches them to a particle's mesh; either one records the target in
''' connectid, conboneid and connectedparticle and sets Visable. A target that cannot be found
''' detaches the gizmo and hides it. Each frame, render calls update, which rescales the parents by
''' camera distance, then draws the children while visible. Destroy detaches and destroys all eight
''' meshes, after which the instance cannot be used.
''' </summary>
Public Class csphere
    Private sphere As MTV3D65.TVMesh
    Private cube As MTV3D65.TVMesh
    Public x As MTV3D65.TVMesh
    Public y As MTV3D65.TVMesh
    Public z As MTV3D65.TVMesh

    Public csx As MTV3D65.TVMesh
    Public csy As MTV3D65.TVMesh
    Public csz As MTV3D65.TVMesh

    Private sel As Boolean
    ''' <summary>
    ''' Key into monsterstuff.Objects of the current target, or 0 when attached to a particle or to
    ''' nothing.
    ''' </summary>
    Public connectid As Integer
    ''' <summary>
    ''' Bone attached to, where 0 means the actor's root rather than a bone.
    ''' </summary>
    Public conboneid As Integer
    ''' <summary>
    ''' Key into Effectparticles.Particles while attached to a particle, and 0 otherwise.
    ''' </summary>
    Public connectedparticle As Integer

    Public bs As MTV3D65.TV_3DVECTOR

    Public Sub New()
        sphere = TVcore.Scene.CreateMeshBuilder("compainion-sphere")
        sphere.CreateBox(1, 1, 1)
        cube = TVcore.Scene.CreateMeshBuilder("compainion-box")
        cube.CreateBox(1, 1, 1)

        csy = TVcore.Scene.CreateMeshBuilder("csy")
        csy.LoadTVM(TVcore.AppPath & "\data\csphere.tvm")
        csy.SetLightingMode(MTV3D65.CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
        ' Each copy shares the loaded shape but gets its own material and rotation, so the three
        ' meshes face different axes.
        csx = csy.Duplicate("csz")
        csz = csy.Duplicate("csx")
        csx.SetMaterial(TVcore.matx)
        csz.SetMaterial(TVcore.matz)
        csy.SetMaterial(TVcore.maty)
        csx.RotateX(-90)
        csz.RotateZ(90)

        z = TVcore.Scene.CreateMeshBuilder("z")
        z.LoadTVM(TVcore.AppPath & "\data\dir.tvm")
        z.SetLightingMode(MTV3D65.CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
        y = z.Duplicate("y")
        x = z.Duplicate("x")
        y.RotateX(-90)
        x.RotateY(90)
        y.SetMaterial(TVcore.maty)
        x.SetMaterial(TVcore.matx)
        z.SetMaterial(TVcore.matz)
        x.SetAttachMode(False)
        y.SetAttachMode(False)
        z.SetAttachMode(False)
        csx.SetAttachMode(False)
        csy.SetAttachMode(False)
        csz.SetAttachMode(False)

        ' Because the children are attached to the parents, every move or scale applied to cube or
        ' sphere later also carries the gizmo's visible parts.
        x.AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_MESH, cube.GetIndex(), 1)
        y.AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_MESH, cube.GetIndex(), 1)
        z.AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_MESH, cube.GetIndex(), 1)

        csx.AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_MESH, sphere.GetIndex(), 1)
        csy.AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_MESH, sphere.GetIndex(), 1)
        csz.AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_MESH, sphere.GetIndex(), 1)

        ' The parents are never shown; only their children are drawn.
        sphere.Enable(False)
        cube.Enable(False)

        ' The setter enables or disables all six children, so it can only run once every one of
        ' them has been created.
        Visable = False
        sel = False
    End Sub

    Public Sub ConnectSphere(ByVal objectID As Integer, ByVal BoneID As Integer)
        Try
            ' Drops the cube's previous attachment before the new target is looked up.
            cube.AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_NONE, 0, 0)

            ' The lock on the dictionary is held for the lookup and for every read of the entry,
            ' so code that locks the same dictionary cannot remove the entry partway through.
            SyncLock monsterstuff.Objects
                If monsterstuff.Objects.ContainsKey(objectID) Then
                    sphere.SetAttachMode(True, False)
                    cube.SetAttachMode(True, False)

                    ' A bone id of 0 takes the actor's own position and reads scale slot 1, while
                    ' any other id takes that bone's position and its own scale slot. Both
                    ' branches show the actor's rotation.
                    If BoneID = 0 Then
                        Dim shown As MTV3D65.TV_3DVECTOR = monsterstuff.Objects(objectID).A.GetPosition
                        Dim rotation As MTV3D65.TV_3DVECTOR = monsterstuff.Objects(objectID).A.GetRotation
                        MakerDisplay.TextBox3.Text = shown.x
                        MakerDisplay.TextBox4.Text = shown.y
                        MakerDisplay.TextBox5.Text = shown.z

                        MakerDisplay.TextBox28.Text = rotation.x
                        MakerDisplay.TextBox27.Text = rotation.y
                        MakerDisplay.TextBox26.Text = rotation.z

                        shown = monsterstuff.Objects(objectID).bonescale(1)
                        MakerDisplay.TextBox9.Text = shown.x
                        MakerDisplay.TextBox8.Text = shown.y
                        MakerDisplay.TextBox6.Text = shown.z

                        sphere.AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_ACTOR, monsterstuff.Objects(objectID).A.GetIndex, 0, False)
                        cube.AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_ACTOR, monsterstuff.Objects(objectID).A.GetIndex, 0, False, True)
                        connectid = objectID
                        conboneid = 0
                        connectedparticle = 0
                    Else
                        ' The matrix is reset before attaching so the cube sits on the bone's pose.
                        cube.SetMatrix(TVcore.mreset)
                        cube.AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_ACTOR, monsterstuff.Objects(objectID).A.GetIndex, BoneID, False)

                        Dim shown As MTV3D65.TV_3DVECTOR = monsterstuff.Objects(objectID).A.GetBonePosition(BoneID)
                        Dim rotation As MTV3D65.TV_3DVECTOR = monsterstuff.Objects(objectID).A.GetRotation
                        MakerDisplay.TextBox3.Text = shown.x
                        MakerDisplay.TextBox4.Text = shown.y
                        MakerDisplay.TextBox5.Text = shown.z

                        MakerDisplay.TextBox28.Text = rotation.x
                        MakerDisplay.TextBox27.Text = rotation.y
                        MakerDisplay.TextBox26.Text = rotation.z

                        shown = monsterstuff.Objects(objectID).bonescale(BoneID)
                        MakerDisplay.TextBox9.Text = shown.x
                        MakerDisplay.TextBox8.Text = shown.y
                        MakerDisplay.TextBox6.Text = shown.z

                        sphere.SetMatrix(TVcore.mreset)
                        sphere.AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_ACTOR, monsterstuff.Objects(objectID).A.GetIndex, BoneID, False)
                        connectid = objectID
                        conboneid = BoneID
                        connectedparticle = 0

                    End If
                    ' Runs after either kind of attach, but only when the object exists.
                    monsterstuff.Objects(objectID).setbase()
                    Visable = True
                Else
                    ' An unknown id leaves the gizmo fully detached, hidden, and with all three
                    ' target fields cleared.
                    cube.AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_NONE, 0, 0)
                    cube.SetAttachMode(True, False)
                    sphere.AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_NONE, 0, 0)
                    sphere.SetAttachMode(True, False)
                    connectid = 0
                    conboneid = 0
                    connectedparticle = 0
                    Visable = False
                End If
            End SyncLock
        Catch ex As Exception
            ' Any exception only beeps, so attachments already changed before the failure stay
            ' changed.
            Beep()
        End Try
    End Sub

    Public Sub ConnectToParticle(ByVal num As Integer)
        ' A particle target clears connectid and conboneid, so at most one kind of target is
        ' recorded at a time.
        If Effectparticles.Particles.ContainsKey(num) Then
            cube.AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_NONE, 0, 0)
            sphere.AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_NONE, 0, 0)
            sphere.AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_MESH, Effectparticles.Particles(num).emesh.GetIndex, 1, False)
            cube.AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_MESH, Effectparticles.Particles(num).emesh.GetIndex, 1, False)
            Visable = True
            connectedparticle = num
            connectid = 0
            conboneid = 0
        Else
            cube.AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_NONE, 0, 0)
            cube.SetAttachMode(True, False)
            sphere.AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_NONE, 0, 0)
            sphere.SetAttachMode(True, False)
            connectid = 0
            conboneid = 0
            connectedparticle = 0
            Visable = False
        End If

    End Sub

    Private v As Boolean
    ''' <summary>
    ''' The property always stores the flag in v, which render and update read, and toggles only the
    ''' six children; the parents stay disabled.
    ''' </summary>
    Public Property Visable() As Boolean
        Get
            Return v
        End Get
        Set(ByVal Value As Boolean)
            v = Value
            x.Enable(v)
            y.Enable(v)
            z.Enable(v)

            csx.Enable(v)
            csy.Enable(v)
            csz.Enable(v)


        End Set
    End Property
    ''' <summary>
    ''' Calls update first so the scale matches the current camera before anything is drawn. Nothing
    ''' is drawn while hidden.
    ''' </summary>
    Public Sub render()
        update()
        If v Then
            x.Render()
            y.Render()
            z.Render()
            csx.Render()
            csy.Render()
            csz.Render()
        End If
    End Sub

    Public Sub update()
        ' Distance from the camera to the sphere's world origin, divided by 1600. For example, at
        ' 800 units the scale is 0.5 and at 3200 units it is 2, so the gizmo grows in step with
        ' distance. A camera sitting at the origin gives a scale of 0.
        Dim tdist As Single = TVcore.tvMath.GetDistanceVec3D(sphere.GetWorldPosition(TVcore.globals.Vector3(0, 0, 0)), TVcore.Camera.GetPosition) / 1600

        ' Both branches enable the six meshes only while Visable holds; render checks v too.
        If conboneid <> 0 Then
            x.Enable(v)
            y.Enable(v)
            z.Enable(v)
            csx.Enable(v)
            csy.Enable(v)
            csz.Enable(v)
        Else
            x.Enable(v)
            y.Enable(v)
            z.Enable(v)
            csx.Enable(v)
            csy.Enable(v)
            csz.Enable(v)

        End If

        ' Scaling the parents also scales their attached children.
        cube.SetScale(tdist, tdist, tdist)
        sphere.SetScale(tdist, tdist, tdist)
    End Sub

    Public Sub Destroy()
        ' The children are detached from their parents before any mesh is destroyed.
        sphere.AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_NONE, 0, 0)
        x.AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_NONE, 0, 0)
        y.AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_NONE, 0, 0)
        z.AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_NONE, 0, 0)

        csx.AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_NONE, 0, 0)
        csy.AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_NONE, 0, 0)
        csz.AttachTo(MTV3D65.CONST_TV_NODETYPE.TV_NODETYPE_NONE, 0, 0)

        sphere.Destroy()
        cube.Destroy()
        x.Destroy()
        y.Destroy()
        z.Destroy()
        csx.Destroy()
        csy.Destroy()
        csz.Destroy()
    End Sub
End Class
