' Wraps one engine actor, loaded from a file, as an editable part with per-bone translation,
' rotation and scale mirrored in 201-slot arrays and pushed to the actor by the property setters.
' setbase captures "base" copies of these values, which MoveBone and ScaleBonePositions measure
' offsets from. Part position and rotation live in MyCog. Update copies MyCog's global values onto
' the actor and then cascades through Children and Particles, so parts joined with ConnectTo
' follow their parent. Each instance registers itself in the shared Objects table under index when
' constructed, and destroy unregisters it and tears down its children, handle meshes and actor.
Imports MTV3D65
Imports System.Collections.Generic
Public Class things
    Dim actor As TVActor
    ''' <summary>
    ''' Local translation per bone id, kept in step with the actor by the boneposition setter; ids
    ''' must stay within 0–200.
    ''' </summary>
    Public bonetra(200) As TV_3DVECTOR
    Public boneq(200) As TV_3DQUATERNION
    Public bonesca(200) As TV_3DVECTOR
    ''' <summary>
    ''' Base scale, translation and rotation per bone, filled by setbase or SetBoneBase and read
    ''' back as the zero point for bone moves.
    ''' </summary>
    Public basebonesca(200) As TV_3DVECTOR
    Public basebonepos(200) As TV_3DVECTOR
    Public baseboneq(200) As TV_3DQUATERNION
    Dim dif As TV_COLOR
    Dim emi As TV_COLOR
    ''' <summary>
    ''' Material index created by the myMaterial setter and owned by this part; 0 (Nothing) means
    ''' none has been made yet.
    ''' </summary>
    Dim matnum As Integer
    Public meshfile As String
    Public node As TVNode
    ''' <summary>
    ''' Child parts keyed by their index, filled when a child calls ConnectTo on this part, and
    ''' walked by Toggle, UpdateChildren and destroy.
    ''' </summary>
    Public Children As New SortedList(Of Integer, things)
    Public ParticleChildren As New SortedList(Of Integer, Emit)
    ''' <summary>
    ''' Index of the parent part in Objects; 0 (Nothing) is treated as "no parent" by ConnectTo,
    ''' Disconnect and destroy.
    ''' </summary>
    Public Parent As Integer
    Public MyCog As Cog
    Public mesh As TVMesh
    Public BaseScale As TV_3DVECTOR
    Public name As String
    Public fullpath As String
    Dim textureid As Integer
    Public basebone As TVMesh
    Public isskin As Boolean
    Public isteam As Boolean
    Public ConnectedID As Integer
    Public ConnectedBone As Integer
    Public MyParent As things
    Public baseq As TV_3DQUATERNION
    ''' <summary>
    ''' Per-bone position read from the bone matrix by setBoneScaler; ScaleBonePositions scales bone
    ''' offsets by it.
    ''' </summary>
    Public BoneScaler(200) As TV_3DVECTOR
    Public baserot As TV_3DVECTOR
    Public basepos As TV_3DVECTOR
    Public basesca As TV_3DVECTOR
    Public baseboneabspos(200) As TV_3DVECTOR
    Public clothbone As Integer
    ''' <summary>
    ''' Bakes the actor's current pose into a standalone mesh, replacing any earlier one. The actor
    ''' is first moved to the origin with zero rotation so the vertices come out in its own frame,
    ''' and the mesh is then placed at MyCog's global position and rotation. The actor stays at the
    ''' origin until the next Update or Position set.
    ''' </summary>
    Public Sub TurnToMesh()
        If mesh Is Nothing = False Then
            mesh.Destroy()
            mesh = Nothing
        End If
        actor.SetPosition(0, 0, 0)
        actor.SetRotation(0, 0, 0)
        actor.Update()
        mesh = TVcore.Scene.CreateMeshBuilder()
        mesh = actor.GetDeformedMesh
        mesh.SetBlendingMode(CONST_TV_BLENDINGMODE.TV_BLEND_ALPHA)
        mesh.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED, 0, 2)
        ' Normals are recomputed after welding so they match the merged vertex set.
        mesh.WeldVertices()
        mesh.ComputeNormalsEx(True)
        mesh.SetTexture(actor.GetTexture)
        mesh.SetMaterial(actor.GetMaterial)
        With MyCog.GlobalPosition
            mesh.SetPosition(.x, .y, .z)
        End With
        mesh.SetQuaternion(MyCog.GlobalQuaternion)
        mesh.SetTextureClamping(True)
    End Sub
    ''' <summary>
    ''' Frees the mesh made by TurnToMesh; unlike TurnToMesh it does not check for Nothing, so a
    ''' mesh must exist.
    ''' </summary>
    Public Sub MushMesh()
        mesh.Destroy()
        mesh = Nothing
    End Sub
    ''' <summary>
    ''' Copies one bone's current values into its base slots; unlike setbase it leaves
    ''' baseboneabspos alone.
    ''' </summary>
    Public Sub SetBoneBase(ByVal bone As Integer)
        basebonepos(bone) = bonetra(bone)
        baseboneq(bone) = boneq(bone)
        basebonesca(bone) = bonesca(bone)
    End Sub

#Region "Mesh / Actor Init"
    Public Property filename() As String
        Get
            Return meshfile
        End Get
        Set(ByVal Value As String)
            meshfile = Value
        End Set
    End Property
    ''' <summary>
    ''' Builds the part from a file. The node and actor are named after index, which the constructor
    ''' has already set. Only bones whose name starts with "Bone" are reset to identity rotation and
    ''' unit scale and given a handle box. Handles are then hidden before setbase and setBoneScaler
    ''' record the reset pose as the base.
    ''' </summary>
    Sub ActorCreate(ByVal file As String)
        fullpath = file
        MyCog = New Cog
        node = TVcore.Scene.CreateNode(index)
        actor = TVcore.Scene.CreateActor(Str(index))
        name = index.ToString
        actor.SetActorMode(CONST_TV_ACTORMODE.TV_ACTORMODE_CPU)
        actor.LoadTVA(file)
        ' The Texture setter calls into the actor, so it can only run after the actor is created
        ' and loaded.
        Texture = materials.blanktexture
        ' These calls change TVcore.selmat itself rather than a copy, and the actor is then given
        ' that same material index.
        TVcore.MFact.SetSpecular(TVcore.selmat, 0, 0, 0, 0)
        TVcore.MFact.SetPower(TVcore.selmat, 1)
        actor.SetMaterial(TVcore.selmat)
        actor.SetCullMode(CONST_TV_CULLING.TV_DOUBLESIDED)
        actor.SetAlphaTest(False)
        actor.SetBlendingMode(CONST_TV_BLENDINGMODE.TV_BLEND_ALPHA)
        actor.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_NONE)
        actor.Update()
        actor.SetShader(TVcore.actorshader)
        TVcore.tvMath.TVQuaternionRotationYawPitchRoll(Quaternion, 0, 0, 0)
        Dim bcount As Integer = actor.GetBoneCount() - 1
        If bcount >= 2 Then
            ' Bone 0 is skipped here and in the other bone loops, and a model needs at least three
            ' bones (bcount >= 2) to get any handles.
            For boneid = 1 To bcount
                Dim b As String = actor.GetBoneName(boneid)
                If b.StartsWith("Bone") = True Then
                    TVcore.tvMath.TVQuaternionRotationYawPitchRoll(boneq(boneid), 0.0F, 0.0F, 0.0F)
                    ' Goes through the bonescale setter, so the actor's bone is scaled too and
                    ' dohistory is raised.
                    bonescale(boneid) = TVcore.globals.Vector3(1, 1, 1)
                    boneadd(boneid)
                End If
            Next boneid
        End If
        ' Passing False always hides the handles, whatever state the animate timer is in.
        togglebones(False)
        baseboneadd()
        setbase()
        setBoneScaler()
    End Sub
    ''' <summary>
    ''' Clones another part. The actor comes from the engine's Duplicate, so bone ids and names
    ''' match the source. boneq and bonetra are copied straight into the arrays without calling the
    ''' actor setters, while bonescale goes through its setter and is clamped again.
    ''' </summary>
    Sub Dupe(ByVal dupe As things)
        fullpath = dupe.fullpath
        MyCog = New Cog
        node = TVcore.Scene.CreateNode(index)
        name = index.ToString
        actor = dupe.A.Duplicate(name)
        Texture = dupe.Texture
        Quaternion = dupe.Quaternion
        Position = dupe.Position
        ' The setter duplicates the source's material, so later edits to one part's material do
        ' not reach the other.
        myMaterial = dupe.myMaterial
        TVcore.tvMath.TVQuaternionRotationYawPitchRoll(Quaternion, 0, 0, 0)
        Dim bcount As Integer = actor.GetBoneCount() - 1
        If bcount >= 2 Then
            For boneid = 1 To bcount
                Dim b As String = actor.GetBoneName(boneid)
                If b.StartsWith("Bone") = True Then
                    boneq(boneid) = dupe.boneq(boneid)
                    bonescale(boneid) = dupe.bonescale(boneid)
                    bonetra(boneid) = dupe.bonetra(boneid)
                    boneadd(boneid)
                End If
            Next boneid
        End If
        baseboneadd()
        setbase()
        actor.SetShader(TVcore.actorshader)
        setBoneScaler()
    End Sub
    ''' <summary>
    ''' Every assignment also re-enables alpha testing on the actor.
    ''' </summary>
    Public Property Texture() As Integer
        Get
            Return textureid
        End Get
        Set(ByVal value As Integer)
            textureid = value
            actor.SetTexture(textureid)
            actor.SetAlphaTest(True, 1, True)
        End Set
    End Property
#End Region

#Region "Bones n Stuff"
    ''' <summary>
    ''' Handle meshes keyed by bone id. The keys decide which bones setbase, setBoneScaler and
    ''' ScaleBonePositions visit, and SortedList.Add throws if a bone gets a second handle.
    ''' </summary>
    Public bonecube As New SortedList(Of Integer, TVMesh)
    ''' <summary>
    ''' Sphere handle variant with a fresh light material on every call; it shares bonecube's key
    ''' space with boneadd.
    ''' </summary>
    Public Sub BoneScaleAdd(ByVal bone As Integer)
        Dim bsmat As Integer = TVcore.MFact.CreateLightMaterial(0.7, 0.7, 1, 0.8)
        ' Mesh names combine a prefix, the part name and the bone id, e.g. part "12", bone 5 gives
        ' "bs:12:5".
        bonecube.Add(bone, TVcore.Scene.CreateMeshBuilder("bs:" + name + ":" + bone.ToString))
        bonecube(bone).CreateSphere(6, 6, 6)
        bonecube(bone).SetMaterial(bsmat)
        bonecube(bone).SetAlphaTest(True)
        bonecube(bone).SetBlendingMode(CONST_TV_BLENDINGMODE.TV_BLEND_ALPHA)
        bonecube(bone).SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED, 2, 2)
        bonecube(bone).Enable(False)
        bonecube(bone).SetOverlay(True)
    End Sub
    Public Sub boneadd(ByVal bone As Integer)
        bonecube.Add(bone, TVcore.Scene.CreateMeshBuilder("br:" + name + ":" + bone.ToString))
        bonecube(bone).CreateBox(7, 7, 7)
        bonecube(bone).SetMaterial(TVcore.bmat)
        bonecube(bone).SetAlphaTest(True)
        bonecube(bone).SetBlendingMode(CONST_TV_BLENDINGMODE.TV_BLEND_ALPHA)
        bonecube(bone).SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED, 2, 2)
        bonecube(bone).Enable(False)
        bonecube(bone).SetOverlay(True)
    End Sub
    ''' <summary>
    ''' Makes the sphere that RenderBones draws at the actor's origin; each call replaces the
    ''' basebone reference with a new mesh.
    ''' </summary>
    Public Sub baseboneadd()
        basebone = TVcore.Scene.CreateMeshBuilder
        basebone.CreateSphere(7)
        basebone.SetMaterial(TVcore.blue)
        basebone.SetAlphaTest(True)
        basebone.SetBlendingMode(CONST_TV_BLENDINGMODE.TV_BLEND_ALPHA)
        basebone.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED, 2, 2)
        basebone.Enable(False)
        basebone.SetOverlay(True)
    End Sub
    ''' <summary>
    ''' Shows or hides the handles. When v is True and the animate timer is running, the handles
    ''' are left as they are.
    ''' </summary>
    Public Sub togglebones(ByVal v As Boolean)
        If My.Forms.MakerDisplay.AnimateTimer.Enabled = False Or v = False Then
            For Each handle As KeyValuePair(Of Integer, TVMesh) In bonecube
                handle.Value.Enable(v)
            Next handle
        End If
    End Sub
    ''' <summary>
    ''' Draws handles at a size that tracks camera distance: scale is distance / 1605, so a bone
    ''' 3210 units away gets scale 2. Every bone named Bone, rBone or sBone must have a bonecube
    ''' entry, because the SortedList indexer throws for a missing key.
    ''' </summary>
    Public Sub RenderBones()
        actor.Update()
        For num = 1 To actor.GetBoneCount - 1
            Dim b As String = actor.GetBoneName(num)
            If b.StartsWith("Bone") = True Or b.StartsWith("rBone") = True Or b.StartsWith("sBone") = True Then
                Dim dist As Single = TVcore.tvMath.GetDistanceVec3D(actor.GetBonePosition(num), TVcore.Camera.GetPosition) / 1605.0F
                ' Re-attached on every call so the handle follows the bone's current pose.
                bonecube(num).AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_ACTOR, actor.GetIndex, num, False)
                bonecube(num).SetScale(dist, dist, dist)
                bonecube(num).Render()
            End If
        Next
        Dim pos As TV_3DVECTOR = actor.GetPosition
        Dim fdist As Single = TVcore.tvMath.GetDistanceVec3D(pos, TVcore.Camera.GetPosition) / 1605.0F
        ' The base sphere is tied to the scene rather than the actor and placed by hand at the
        ' actor's position.
        basebone.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_SCENE, 0, 0)
        basebone.SetPosition(pos.x, pos.y, pos.z)
        basebone.SetScale(fdist, fdist, fdist)
        basebone.Render()
    End Sub

#End Region
#Region "Material stuff"
    ''' <summary>
    ''' Format is "r:g:b:a/r:g:b:a" (diffuse/emissive). When monsterfile is False it adds "/Team", or else
    ''' "/True" or "/False" for isskin. Team wins over isskin. Single.ToString follows the current
    ''' culture, so the decimal separator can differ between machines.
    ''' </summary>
    Public Function savemat(ByVal monsterfile As Boolean) As String
        ' Read into its own variable, since the myMaterial setter deletes whatever matnum holds.
        Dim shown As Integer = actor.GetMaterial
        dif = TVcore.MFact.GetDiffuse(shown)
        emi = TVcore.MFact.GetEmissive(shown)
        Dim out As String
        If monsterfile = True Then
            out = colorstring(dif) + "/" + colorstring(emi)
        Else
            If isteam = True Then
                out = colorstring(dif) + "/" + colorstring(emi) + "/Team"
            Else
                out = colorstring(dif) + "/" + colorstring(emi) + "/" + CStr(isskin)
            End If
        End If
        Return out
    End Function
    Private Function colorstring(ByVal col As TV_COLOR) As String
        ' Example: a colour of r 1, g 0.5, b 0, a 1 gives "1:0.5:0:1" under a culture that uses
        ' "." as the decimal separator.
        Dim out As String = col.r.ToString + ":" + col.g.ToString + ":" + col.b.ToString + ":" + col.a.ToString
        Return out
    End Function
    ''' <summary>
    ''' The getter reports whatever material the actor currently has, which is not always matnum
    ''' (ActorCreate assigns TVcore.selmat directly). The setter frees the previous private copy,
    ''' duplicates the given material and assigns the copy, so the caller's material is never edited
    ''' through this part.
    ''' </summary>
    Public Property myMaterial() As Integer
        Get
            Return actor.GetMaterial
        End Get
        Set(ByVal value As Integer)
            If (matnum <> Nothing) Then
                TVcore.MFact.DeleteMaterial(matnum)
            End If
            matnum = TVcore.MFact.Duplicate(value)
            TVcore.MFact.SetMaterialName(matnum, "meh")
            actor.SetMaterial(matnum)
        End Set
    End Property
    ''' <summary>
    ''' Setting A swaps the actor reference only; the old actor is not destroyed and the bone arrays
    ''' are not refreshed.
    ''' </summary>
    Public Property A() As TVActor
        Get
            Return actor
        End Get
        Set(ByVal Value As TVActor)
            actor = Value
        End Set
    End Property
    Public Sub setbonemat()
    End Sub
#End Region

    ''' <summary>
    ''' Linear scan over Bone and rBone bones for the one nearest v. It returns 0 when the model has
    ''' fewer than four bones or no bone lies within 30000 units. Strict &lt; keeps the lowest id on
    ''' ties.
    ''' </summary>
    Function GetClosestBone(ByVal v As TV_3DVECTOR) As Integer
        Dim boneid As Integer = Nothing
        Dim dist As Single = 30000
        Dim bcount As Integer = actor.GetBoneCount - 1
        If bcount > 2 Then
            For X = 1 To bcount
                Dim b As String = actor.GetBoneName(X)
                If b.StartsWith("rBone") = True Or b.StartsWith("Bone") = True Then
                    Dim bonepos As TV_3DVECTOR = actor.GetBonePosition(X, False)
                    Dim d As Single = TVcore.tvMath.GetDistanceVec3D(v, bonepos)
                    If d < dist Then
                        dist = d
                        boneid = X
                    End If
                End If
            Next
        End If
        Return boneid
    End Function

    ''' <summary>
    ''' Enables or disables the actor, its handles and, recursively, every child part; unlike
    ''' togglebones it ignores the animate timer, and particles are untouched.
    ''' </summary>
    Sub Toggle(ByVal b As Boolean)
        actor.Enable(b)
        For Each thing As KeyValuePair(Of Integer, TVMesh) In bonecube
            thing.Value.Enable(b)
        Next
        For Each thing As KeyValuePair(Of Integer, things) In Children
            thing.Value.Toggle(b)
        Next
    End Sub
    ''' <summary>
    ''' Sets the actor's Bone-prefixed bones back to unit scale without touching bonesca, so
    ''' rescalebones can reapply the stored scales afterwards.
    ''' </summary>
    Sub descalebones()
        Dim bcount As Integer = actor.GetBoneCount - 1
        If bcount >= 2 Then
            For boneid As Integer = 1 To bcount
                Dim b As String = actor.GetBoneName(boneid)
                If b.StartsWith("Bone") = True Then
                    actor.SetBoneScale(boneid, 1, 1, 1)
                End If
            Next
        End If
        actor.Update()
        actor.ForceMatrixUpdate()
    End Sub
    Sub rescalebones()
        Dim bcount As Integer = actor.GetBoneCount - 1
        If bcount >= 2 Then
            For boneid As Integer = 1 To bcount
                Dim b As String = actor.GetBoneName(boneid)
                If b.StartsWith("Bone") = True Then
                    Dim sc As TV_3DVECTOR = bonesca(boneid)
                    actor.SetBoneScale(boneid, sc.x, sc.y, sc.z)
                End If
            Next
        End If
        actor.Update()
        actor.ForceMatrixUpdate()
        dohistory = True
    End Sub

#Region "Position / Rotation Stuff"
    ''' <summary>
    ''' Default property: parts(5) reads bonetra(5). For boneid 0 or below the getter falls through
    ''' and returns the default vector, and the setter only raises dohistory.
    ''' </summary>
    Default Public Property boneposition(ByVal boneid As Integer) As TV_3DVECTOR
        Get
            If boneid > 0 Then
                Return bonetra(boneid)
            End If
        End Get
        Set(ByVal value As TV_3DVECTOR)
            If boneid > 0 Then
                bonetra(boneid) = value
                actor.SetBoneTranslation(boneid, value.x, value.y, value.z, True)
            End If
            dohistory = True
        End Set
    End Property
    ''' <summary>
    ''' The value is normalised before storing, e.g. (0, 0, 0, 2) becomes (0, 0, 0, 1). MyCog is
    ''' updated first so GlobalQuaternion already includes the parent before it reaches the actor.
    ''' </summary>
    Public Property Quaternion() As TV_3DQUATERNION
        Get
            Return MyCog.Quaternion
        End Get
        Set(ByVal value As TV_3DQUATERNION)
            TVcore.tvMath.TVQuaternionNormalize(value, value)
            MyCog.Quaternion = value
            MyCog.Update()
            actor.SetQuaternion(MyCog.GlobalQuaternion)
            Update()
        End Set
    End Property
    ''' <summary>
    ''' Stores the position relative to MyCog; the actor receives the resulting global position.
    ''' </summary>
    Public Property Position() As TV_3DVECTOR
        Get
            Return MyCog.Position
        End Get
        Set(ByVal value As TV_3DVECTOR)
            MyCog.Position = value
            With MyCog.GlobalPosition
                actor.SetPosition(.x, .y, .z)
            End With
            Update()
        End Set
    End Property
    Public Sub MoveRelative(ByVal p As TV_3DVECTOR)
        MyCog.Move(p)
        Update()
    End Sub
    ''' <summary>
    ''' Each child's Update calls its own UpdateChildren, so one call refreshes the whole subtree.
    ''' </summary>
    Sub UpdateChildren()
        For Each thing As KeyValuePair(Of Integer, things) In Children
            thing.Value.MyCog.Update()
            thing.Value.Update()
        Next
        For Each e As KeyValuePair(Of Integer, Emit) In Particles
            e.Value.myCog.Update()
            e.Value.Update()
        Next
    End Sub
    ''' <summary>
    ''' The getter has no bounds check. The setter turns the quaternion into a rotation matrix and
    ''' applies it, updating the actor first.
    ''' </summary>
    Public Property bonequat(ByVal bone As Integer) As TV_3DQUATERNION
        Get
            Return boneq(bone)
        End Get
        Set(ByVal value As TV_3DQUATERNION)
            If bone > 0 Then
                actor.Update()
                Dim mat As New TV_3DMATRIX
                TVcore.tvMath.TVMatrixRotationQuaternion(mat, value)
                boneq(bone) = value
                actor.SetBoneRotationMatrix(bone, mat, True)
                dohistory = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Each axis is clamped to 0.01–100 before it is stored and applied, e.g. (0, 5, 250) becomes
    ''' (0.01, 5, 100).
    ''' </summary>
    Public Property bonescale(ByVal bone As Integer) As TV_3DVECTOR
        Get
            Return bonesca(bone)
        End Get
        Set(ByVal value As TV_3DVECTOR)
            If bone > 0 Then
                If value.x < 0.01 Then value.x = 0.01
                If value.y < 0.01 Then value.y = 0.01
                If value.z < 0.01 Then value.z = 0.01
                If value.x > 100 Then value.x = 100
                If value.y > 100 Then value.y = 100
                If value.z > 100 Then value.z = 100
                bonesca(bone) = value
                actor.SetBoneScale(bone, value.x, value.y, value.z)
                dohistory = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Reads only the x scale; writing sets all three axes through bonescale, so the same clamp
    ''' applies.
    ''' </summary>
    Public Property BoneScaleAll(ByVal bone As Integer) As Single
        Get
            Return bonesca(bone).x
        End Get
        Set(ByVal value As Single)
            bonescale(bone) = TVcore.globals.Vector3(value, value, value)
        End Set
    End Property
    ''' <summary>
    ''' Distance between a bone and its parent bone after refreshing the actor, so both positions
    ''' reflect the current pose.
    ''' </summary>
    Function getparentdist(ByVal boneid As Integer) As Single
        actor.Update()
        Dim parentid As Integer = actor.GetBoneParent(boneid)
        Dim parentpos As TV_3DVECTOR = actor.GetBonePosition(parentid, False)
        Dim mypos As TV_3DVECTOR = actor.GetBonePosition(boneid, False)
        Return TVcore.tvMath.GetDistanceVec3D(mypos, parentpos)
    End Function
    ''' <summary>
    ''' Moves a bone along its own axes, always measured from its base translation so repeated calls
    ''' do not add up. value is applied with x and z swapped. Example: base (0, 10, 0), node moves
    ''' from (5, 5, 5) to (5, 5, 8), delta (0, 0, 3), so the new translation is (0, 10, 3).
    ''' </summary>
    Public Function MoveBone(ByVal boneid As Integer, ByVal value As TV_3DVECTOR) As TV_3DVECTOR
        Dim newpos As TV_3DVECTOR
        boneposition(boneid) = basebonepos(boneid)
        actor.Update()
        node.SetMatrix(actor.GetBoneMatrix(boneid, True))
        Dim startpos As TV_3DVECTOR = node.GetPosition
        node.MoveRelative(value.z, value.y, value.x)
        newpos = node.GetPosition
        TVcore.tvMath.TVVec3Subtract(newpos, newpos, startpos)
        TVcore.tvMath.TVVec3Add(newpos, newpos, basebonepos(boneid))
        boneposition(boneid) = newpos
        Return newpos
    End Function
    ''' <summary>
    ''' Records where the helper node lands at each handled bone's matrix; ScaleBonePositions later
    ''' uses this as the full-size offset.
    ''' </summary>
    Sub setBoneScaler()
        For Each handle As KeyValuePair(Of Integer, TVMesh) In bonecube
            actor.Update()
            node.SetMatrix(actor.GetBoneMatrix(handle.Key, True))
            BoneScaler(handle.Key) = node.GetPosition
        Next handle
    End Sub
    ''' <summary>
    ''' With the usual lerp a + s·(b − a), the offset is BoneScaler × amount: amount 1 reapplies the
    ''' full recorded offset, and amount 0 leaves each bone at its base translation.
    ''' </summary>
    Sub ScaleBonePositions(ByVal amount As Single)
        For Each handle As KeyValuePair(Of Integer, TVMesh) In bonecube
            boneposition(handle.Key) = basebonepos(handle.Key)
            actor.Update()
            node.SetMatrix(actor.GetBoneMatrix(handle.Key, True))
            Dim startpos As TV_3DVECTOR = node.GetPosition
            Dim newpos As New TV_3DVECTOR
            Dim zero As TV_3DVECTOR = TVcore.globals.Vector3(0, 0, 0)
            TVcore.tvMath.TVVec3Lerp(newpos, BoneScaler(handle.Key), zero, 1 - amount)
            node.MoveRelative(newpos.x, newpos.y, newpos.z)
            newpos = node.GetPosition
            TVcore.tvMath.TVVec3Subtract(newpos, newpos, startpos)
            TVcore.tvMath.TVVec3Add(newpos, newpos, basebonepos(handle.Key))
            boneposition(handle.Key) = newpos
        Next handle
    End Sub
    ''' <summary>
    ''' Borrows the shared helper node: it attaches it to the bone, reads its absolute position,
    ''' then detaches it to the scene again so MoveBone and setBoneScaler can use it.
    ''' </summary>
    Public Function BoneAbsPos(ByVal boneid As Integer) As TV_3DVECTOR
        node.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_ACTOR, actor.GetIndex, boneid)
        node.MoveRelative(0, 0, 0)
        Dim npos As TV_3DVECTOR = node.GetAbsolutePosition
        node.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_SCENE, 0, 0)
        Return npos
    End Function
    ''' <summary>
    ''' Snapshots the part transform and every handled bone; restoreBase puts back only the part
    ''' transform, not the bones.
    ''' </summary>
    Public Sub setbase()
        basepos = Position
        baseq = Quaternion
        basesca = actor.GetScale
        For Each handle As KeyValuePair(Of Integer, TVMesh) In bonecube
            basebonesca(handle.Key) = bonescale(handle.Key)
            basebonepos(handle.Key) = boneposition(handle.Key)
            baseboneabspos(handle.Key) = BoneAbsPos(handle.Key)
        Next handle
    End Sub
    Public Sub restoreBase()
        Quaternion = baseq
        Position = basepos
        actor.SetScale(basesca.x, basesca.y, basesca.z)
    End Sub
#End Region

    ''' <summary>
    ''' Detaches from any previous parent's Children, links the cogs, refreshes this subtree, then
    ''' registers with the new parent. Children.Add throws if this index is already listed there.
    ''' </summary>
    Sub ConnectTo(ByVal part As things)
        If Parent <> Nothing And Objects.ContainsKey(Parent) = True Then
            Objects(Parent).Children.Remove(index)
        End If
        MyParent = part
        Parent = MyParent.index
        MyCog.ConnectTo(MyParent.MyCog)
        UpdateChildren()
        MyParent.Children.Add(index, Me)
    End Sub
    ''' <summary>
    ''' The actor is not updated here, so it keeps its last transform until Update runs.
    ''' </summary>
    Public Sub Disconnect()
        If Parent <> Nothing And Objects.ContainsKey(Parent) = True Then
            Objects(Parent).Children.Remove(index)
        End If
        MyParent = Nothing
        Parent = Nothing
        MyCog.Disconnect()
        dohistory = True
    End Sub
    ''' <summary>
    ''' Uses MyCog.Scale directly for the actor's scale, while position and rotation come from the
    ''' global values.
    ''' </summary>
    Sub Update()
        With MyCog.GlobalPosition
            actor.SetQuaternion(MyCog.GlobalQuaternion)
            actor.SetPosition(.x, .y, .z)
        End With
        With MyCog.Scale
            actor.SetScale(.x, .y, .z)
        End With
        UpdateChildren()
        dohistory = True
    End Sub
    ''' <summary>
    ''' The counter rises under the Objects lock, so indexes handed out by this constructor do not
    ''' repeat. BaseScale is only set here.
    ''' </summary>
    Public Sub New()
        SyncLock (Objects)
            wobjectcount += 1
            index = wobjectcount
            Objects.Add(wobjectcount, Me)
            dohistory = True
        End SyncLock
        BaseScale = TVcore.globals.Vector3(1, 1, 1)
    End Sub
    ''' <summary>
    ''' Takes over a given index by destroying any part already registered under it, which frees the
    ''' key for Add. It raises wobjectcount so later parameterless constructions start above it.
    ''' </summary>
    Public Sub New(ByVal number As Integer)
        SyncLock (Objects)
            If Objects.ContainsKey(number) Then
                Objects(number).destroy()
            End If
            If number > wobjectcount Then
                wobjectcount = number
            End If
            index = number
            Objects.Add(number, Me)
            dohistory = True
        End SyncLock
    End Sub
    Public index As Integer

    ''' <summary>
    ''' Unregisters the part and frees its children, particle emitters, handles, base sphere and
    ''' actor, in that order. An exception ends the teardown at that step and is discarded;
    ''' dohistory is raised either way.
    ''' </summary>
    Sub destroy()
        Try
            SyncLock (Objects)
                ' Releases msphere if it is connected to this part.
                If msphere.connectid = index Then
                    msphere.ConnectSphere(0, 0)
                End If
                MyCog.Disconnect()
                If Parent <> Nothing Then
                    If Objects.ContainsKey(Parent) Then
                        Objects.Item(Parent).Children.Remove(index)
                    End If
                End If
                If Objects.ContainsKey(index) Then Objects.Remove(index)
            End SyncLock
            For Each thing As KeyValuePair(Of Integer, things) In Children
                thing.Value.destroy()
            Next
            For Each thing As KeyValuePair(Of Integer, Emit) In ParticleChildren
                thing.Value.Destroy()
            Next
            For Each thing As KeyValuePair(Of Integer, TVMesh) In bonecube
                thing.Value.Destroy()
            Next thing
            bonecube.Clear()
            basebone.Destroy()
            actor.Destroy()
            updatetriangles()
        Catch ex As Exception

        End Try
        dohistory = True
    End Sub
    Public Sub StartMirror()

    End Sub
    Public Sub EndMirror()

    End Sub
End Class
