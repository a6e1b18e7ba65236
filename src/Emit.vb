' Wraps one billboard particle emitter together with a small sphere mesh that marks its place in
' the scene, and keeps both in step with a Cog that holds its local transform and optional parent
' link. Emitter settings move three ways: ApplyEmit reads them from the maker form's controls,
' GetEmit writes them back, and saveemmiter and loademmiter turn them into and out of a
' colon-separated string. Each instance registers itself in the shared Particles collection under
' a number taken from the global ParticleCount, and Destroy removes it again. Position, Quaternion
' and MoveRelative all end in Update, which pushes the Cog's global pose to the mesh and the
' particle node.
Imports Microsoft.VisualBasic
Imports System.Threading.Thread
Imports System
Imports MTV3D65
Imports System.Windows.Forms
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Public Class Emit
    ''' <summary>
    ''' Four keyframes whose times are derived from lif and whose alphas run 0, 1, 1, 0, so
    ''' particles fade in, hold, then fade out.
    ''' </summary>
    Public eframes(3) As TV_PARTICLE_KEYFRAME
    ''' <summary>
    ''' Handle of the emitter inside partie; it changes every time the emitter is re-created, so
    ''' read it fresh rather than keeping a copy.
    ''' </summary>
    Public I As Integer
    ''' <summary>
    ''' Key of this emitter in Particles and the name given to its marker mesh.
    ''' </summary>
    Public Index As Integer
    ''' <summary>
    ''' emitterpos is assigned only in loademmiter; otherwise it keeps the structure's default zero
    ''' vector.
    ''' </summary>
    Dim direction, emitterpos, randomness As TV_3DVECTOR
    Public pow, rad, wei, lif, max, spe As Single
    Public emesh As TVMesh
    Public pnode As TVNode
    ''' <summary>
    ''' Index of the parent in Objects; 0 means no parent, which ConnectTo and Dissconnect test
    ''' before touching the old parent.
    ''' </summary>
    Public Parent As Integer
    Public basepos As TV_3DVECTOR
    Public baseq As TV_3DQUATERNION
    Public myCog As New Cog
    Public surf, loo As Boolean
    Public texture As String
    Public Movenode As TVNode
    Public MyParent As things
    ''' <summary>
    ''' Render draws the marker only while this is True; Toggle sets it together with the mesh's
    ''' enabled state.
    ''' </summary>
    Public vis As Boolean
    ''' <summary>
    ''' Snapshots the local pose so RestoreBase can return to it later.
    ''' </summary>
    Public Sub SetBase()
        baseq = Quaternion
        basepos = Position
    End Sub
    ''' <summary>
    ''' Restores through the property setters rather than the Cog, so the mesh and particle node
    ''' follow the restored pose.
    ''' </summary>
    Public Sub RestoreBase()
        Quaternion = baseq
        Position = basepos
    End Sub

    Public Sub New()
        ' Placeholder emitter; ApplyEmit destroys it and builds the real one from the form.
        I = partie.CreateEmitter(CONST_TV_EMITTERTYPE.TV_EMITTER_BILLBOARD, 50)
        emesh = Scene.CreateMeshBuilder()
        emesh.CreateSphere(20)
        pnode = Scene.CreateNode
        partie.AttachTo(I, CONST_TV_NODETYPE.TV_NODETYPE_NODE, pnode.GetIndex, 0)
        ' The counter only grows, so each new instance gets a fresh key; Particles.Add then
        ' registers it under that key.
        ParticleCount += 1
        Index = ParticleCount
        Particles.Add(ParticleCount, Me)
        ' Must run after pnode exists, because ApplyEmit attaches the rebuilt emitter to that
        ' node.
        ApplyEmit()
        emesh.SetMeshName(Index.ToString)
        Dim mat As Integer = MFact.CreateLightMaterial(0.7, 0.7, 0.7, 0.9)
        MFact.SetAmbient(mat, 1, 1, 1, 0.5)
        MFact.SetDiffuse(mat, 0.7, 0.7, 0.7, 0.9)
        MFact.SetEmissive(mat, 0, 0, 0, 0)
        MFact.SetOpacity(mat, 0.9)
        MFact.SetPower(mat, 0)
        MFact.SetSpecular(mat, 0, 0, 0, 0)
        emesh.SetTexture(blanktexture)
        emesh.SetMaterial(mat)
        emesh.SetAlphaTest(True)
        emesh.SetBlendingMode(CONST_TV_BLENDINGMODE.TV_BLEND_ALPHA)
        emesh.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED, 2, 2)

        vis = True
    End Sub
    Public Sub New(ByVal loadstring As String)
        loademmiter(loadstring)
        emesh = Scene.CreateMeshBuilder()
        emesh.CreateSphere(20)

        pnode = Scene.CreateNode
        partie.AttachTo(I, CONST_TV_NODETYPE.TV_NODETYPE_NODE, pnode.GetIndex, 0)
        ParticleCount += 1
        Index = ParticleCount
        Particles.Add(ParticleCount, Me)


        emesh.SetMeshName(Index.ToString)
        Dim mat As Integer = MFact.CreateLightMaterial(0.7, 0.7, 0.7, 0.9)
        MFact.SetAmbient(mat, 1, 1, 1, 0.5)
        MFact.SetDiffuse(mat, 0.7, 0.7, 0.7, 0.9)
        MFact.SetEmissive(mat, 0, 0, 0, 0)
        MFact.SetOpacity(mat, 0.9)
        MFact.SetPower(mat, 0)
        MFact.SetSpecular(mat, 0, 0, 0, 0)

        emesh.SetTexture(blanktexture)
        emesh.SetMaterial(mat)
        emesh.SetAlphaTest(True)
        emesh.SetBlendingMode(CONST_TV_BLENDINGMODE.TV_BLEND_ALPHA)
        emesh.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED, 2, 2)
        vis = True
        Movenode = Scene.CreateNode
    End Sub
    Public Sub Destroy()
        ' Locks are taken Objects first, then Particles; holding both keeps other code from seeing
        ' the emitter half removed.
        SyncLock Objects
            SyncLock Particles
                msphere.ConnectToParticle(0)
                ' Emitter and mesh are detached before they are destroyed.
                partie.AttachTo(I, CONST_TV_NODETYPE.TV_NODETYPE_NONE, 0, 0)
                emesh.AttachTo(CONST_TV_NODETYPE.TV_NODETYPE_NONE, 0, 0)
                Particles.Remove(Index)
                partie.DestroyEmitter(I)
                emesh.Destroy()
            End SyncLock
        End SyncLock

    End Sub

    Public Sub Toggle(ByVal s As Boolean)
        vis = s
        emesh.Enable(s)

    End Sub


    Sub ConnectTo(ByVal part As things)
        ' Removes the entry from the old parent first, so reconnecting to the same parent does not
        ' add a duplicate Index key.
        If Me.Parent <> 0 And Objects.ContainsKey(Me.Parent) Then Objects.Item(Me.Parent).ParticleChildren.Remove(Index)
        MyParent = part
        Parent = MyParent.index
        myCog.ConnectTo(MyParent.MyCog)
        MyParent.ParticleChildren.Add(Index, Me)
    End Sub
    Sub Dissconnect()
        If Me.Parent <> 0 And Objects.ContainsKey(Me.Parent) Then Objects.Item(Me.Parent).ParticleChildren.Remove(Index)
        MyParent = Nothing
        Parent = 0
        myCog.Disconnect()
    End Sub

    Public Property Quaternion() As TV_3DQUATERNION
        Get
            Return myCog.Quaternion
        End Get
        Set(ByVal value As TV_3DQUATERNION)
            ' Normalised in place before storing, so the Cog only ever receives a unit quaternion.
            tvMath.TVQuaternionNormalize(value, value)
            myCog.Quaternion = value
            myCog.Update()
            Update()
        End Set
    End Property
    ''' <summary>
    ''' Copies the Cog's global pose to both the marker mesh and pnode; the emitter follows because
    ''' it is attached to pnode.
    ''' </summary>
    Sub Update()
        Dim tempp As TV_3DVECTOR = myCog.GlobalPosition
        Dim tempmat As TV_3DMATRIX
        emesh.SetQuaternion(myCog.GlobalQuaternion)
        emesh.SetPosition(tempp.x, tempp.y, tempp.z)
        Dim tempsc As TV_3DVECTOR = myCog.Scale
        ' The marker is drawn at half the Cog's scale; Render and resetscale replace this with a
        ' distance-based scale.
        emesh.SetScale(tempsc.x * 0.5, tempsc.y * 0.5, tempsc.z * 0.5)
        pnode.SetPosition(tempp.x, tempp.y, tempp.z)
        tvMath.TVMatrixRotationQuaternion(tempmat, myCog.GlobalQuaternion)
        pnode.SetRotationMatrix(tempmat)
    End Sub
    Public Property Position() As TV_3DVECTOR
        Get
            Return myCog.Position
        End Get
        Set(ByVal value As TV_3DVECTOR)
            myCog.Position = value
            Dim tempp As TV_3DVECTOR = myCog.GlobalPosition
            emesh.SetPosition(tempp.x, tempp.y, tempp.z)
            Update()
        End Set
    End Property
    Public Sub MoveRelative(offset As TV_3DVECTOR)
        myCog.Move(offset)
        Update()
    End Sub
    Public Sub ApplyEmit()

        ' The current emitter is destroyed first, because emitter settings such as the maximum
        ' count are only given at creation.
        partie.DestroyEmitter(I)
        texture = MakerDisplay.ListBox6.SelectedItem
        surf = MakerDisplay.CheckBox4.Checked
        loo = MakerDisplay.CheckBox5.Checked
        ' These assignments convert text implicitly, so an empty or non-numeric box raises
        ' InvalidCastException, whereas the Val calls below yield 0.
        rad = MakerDisplay.TextBox10.Text
        lif = MakerDisplay.TextBox13.Text
        max = MakerDisplay.TextBox14.Text
        spe = MakerDisplay.TextBox15.Text
        ' Stored negated and used as gravity y: a form value of 9.8 gives wei = -9.8 and gravity
        ' (0, -9.8, 0), pulling particles down.
        wei = -Val(MakerDisplay.TextBox12.Text)
        direction = globals.Vector3(Val(MakerDisplay.TextBox21.Text), Val(MakerDisplay.TextBox20.Text), Val(MakerDisplay.TextBox19.Text))
        randomness = globals.Vector3(Val(MakerDisplay.TextBox25.Text), Val(MakerDisplay.TextBox24.Text), Val(MakerDisplay.TextBox23.Text))
        pow = MakerDisplay.TextBox22.Text
        With eframes(0)
            ' Form colours are scaled from 0–255 to 0–1; alpha is fixed per keyframe rather than
            ' taken from the picture box.
            .cColor = globals.TVColor(MakerDisplay.PictureBox7.BackColor.R / 255, MakerDisplay.PictureBox7.BackColor.G / 255, MakerDisplay.PictureBox7.BackColor.B / 255, 0)
        End With
        With eframes(1)
            .cColor = globals.TVColor(MakerDisplay.PictureBox8.BackColor.R / 255, MakerDisplay.PictureBox8.BackColor.G / 255, MakerDisplay.PictureBox8.BackColor.B / 255, 1)

        End With
        With eframes(2)
            .cColor = globals.TVColor(MakerDisplay.PictureBox9.BackColor.R / 255, MakerDisplay.PictureBox9.BackColor.G / 255, MakerDisplay.PictureBox9.BackColor.B / 255, 1)

        End With
        With eframes(3)
            .cColor = globals.TVColor(MakerDisplay.PictureBox10.BackColor.R / 255, MakerDisplay.PictureBox10.BackColor.G / 255, MakerDisplay.PictureBox10.BackColor.B / 255, 0)

        End With
        Dim tempsc As Single = Val(MakerDisplay.TextBox7.Text)
        eframes(0).fSize = globals.Vector3(tempsc, tempsc, tempsc)
        tempsc = Val(MakerDisplay.TextBox16.Text)
        eframes(1).fSize = globals.Vector3(tempsc, tempsc, tempsc)
        tempsc = Val(MakerDisplay.TextBox17.Text)
        eframes(2).fSize = globals.Vector3(tempsc, tempsc, tempsc)

        tempsc = Val(MakerDisplay.TextBox18.Text)
        eframes(3).fSize = globals.Vector3(tempsc, tempsc, tempsc)
        ' Example: lif = 10 gives keys 0, 2, 8 and 10, so the fade-in and fade-out each take a
        ' fifth of the life.
        eframes(0).fKey = 0
        eframes(1).fKey = lif / 5
        eframes(2).fKey = lif - (lif / 5)
        eframes(3).fKey = lif
        ' Textures are loaded by file name from the particles folder under AppPath, with the file
        ' name also used as the texture's name.
        Dim textureid As Integer = TextureFactory.LoadTexture(AppPath & "\DDS\particles\" & texture, texture, -1, -1, CONST_TV_COLORKEY.TV_COLORKEY_USE_ALPHA_CHANNEL)
        I = partie.CreateEmitter(CONST_TV_EMITTERTYPE.TV_EMITTER_BILLBOARD, max)
        ' tempsc still holds the fourth keyframe's size here, so the billboard starts at that
        ' size.
        partie.SetBillboard(I, textureid, tempsc, tempsc)
        partie.SetEmitterPosition(I, emitterpos)
        partie.SetEmitterDirection(I, True, direction, randomness)
        partie.SetEmitterPower(I, pow, lif)
        partie.SetEmitterSpeed(I, spe)
        partie.SetEmitterLooping(I, loo)
        ' Unchecked gives a point emitter; checked spawns on a sphere surface whose radius is rad.
        If surf = False Then
            partie.SetEmitterShape(I, CONST_TV_EMITTERSHAPE.TV_EMITTERSHAPE_POINT)
        Else
            partie.SetEmitterShape(I, CONST_TV_EMITTERSHAPE.TV_EMITTERSHAPE_SPHERESURFACE)
        End If
        partie.SetEmitterSphereRadius(I, rad)
        partie.SetEmitterGravity(I, True, globals.Vector3(0, wei, 0))
        ' The 4 matches the four entries of eframes.
        partie.SetParticleKeyFrames(I, 6, 4, eframes)
        partie.AttachTo(I, CONST_TV_NODETYPE.TV_NODETYPE_NODE, pnode.GetIndex, 0, False)
    End Sub
    Public Sub GetEmit()
        ' Inverse of ApplyEmit: fills the form controls from this emitter's stored fields.
        MakerDisplay.ListBox6.SelectedItem = texture
        MakerDisplay.CheckBox4.Checked = surf
        MakerDisplay.CheckBox5.Checked = loo
        MakerDisplay.TextBox10.Text = rad
        MakerDisplay.TextBox13.Text = lif
        MakerDisplay.TextBox14.Text = max
        MakerDisplay.TextBox15.Text = spe
        ' Negated back so the form shows the same sign the user entered.
        MakerDisplay.TextBox12.Text = -wei
        MakerDisplay.TextBox21.Text = direction.x
        MakerDisplay.TextBox20.Text = direction.y
        MakerDisplay.TextBox19.Text = direction.z
        MakerDisplay.TextBox25.Text = randomness.x
        MakerDisplay.TextBox24.Text = randomness.y
        MakerDisplay.TextBox23.Text = randomness.z
        MakerDisplay.TextBox22.Text = pow
        Dim tempcol As TV_COLOR = eframes(0).cColor
        ' The keyframe alpha is not kept; the picture boxes are always fully opaque.
        MakerDisplay.PictureBox7.BackColor = Color.FromArgb(255, tempcol.r * 255, tempcol.g * 255, tempcol.b * 255)
        tempcol = eframes(1).cColor
        MakerDisplay.PictureBox8.BackColor = Color.FromArgb(255, tempcol.r * 255, tempcol.g * 255, tempcol.b * 255)
        tempcol = eframes(2).cColor
        MakerDisplay.PictureBox9.BackColor = Color.FromArgb(255, tempcol.r * 255, tempcol.g * 255, tempcol.b * 255)
        tempcol = eframes(3).cColor
        MakerDisplay.PictureBox10.BackColor = Color.FromArgb(255, tempcol.r * 255, tempcol.g * 255, tempcol.b * 255)
        ' All three size components are equal, so y alone stands for the size.
        MakerDisplay.TextBox7.Text = eframes(0).fSize.y
        MakerDisplay.TextBox16.Text = eframes(1).fSize.y
        MakerDisplay.TextBox17.Text = eframes(2).fSize.y
        MakerDisplay.TextBox18.Text = eframes(3).fSize.y

    End Sub
    Sub Render()
        If vis = False Then Exit Sub

        ' Distance to the camera divided by 900: at 900 units the marker is drawn at scale 0.5, at
        ' 1800 at scale 1, keeping its on-screen size roughly constant.
        Dim tempdist As Single = tvMath.GetDistanceVec3D(emesh.GetWorldPosition(globals.Vector3(0, 0, 0)), Camera.GetPosition) / 900

        emesh.SetScale(tempdist * 0.5, tempdist * 0.5, tempdist * 0.5)
        emesh.Render()
        ' Scale is reset to 1 after drawing so other code sees a unit scale.
        emesh.SetScale(1, 1, 1)
        emesh.Update()

    End Sub
    Public Sub resetscale()
        ' Same distance scaling as Render, but left applied and without drawing.
        Dim tempdist As Single = tvMath.GetDistanceVec3D(emesh.GetWorldPosition(globals.Vector3(0, 0, 0)), Camera.GetPosition) / 900

        emesh.SetScale(tempdist * 0.5, tempdist * 0.5, tempdist * 0.5)
        emesh.Update()
    End Sub
    ''' <summary>
    ''' Writes 34 colon-separated fields in the exact order loademmiter reads them; any new field
    ''' has to be added at the same position in both.
    ''' </summary>
    Public Function saveemmiter() As String
        Dim tempstring As String
        Dim tempcol As TV_COLOR
        tempstring = texture & ":"
        tempstring = tempstring & (surf) & ":"
        tempstring = tempstring & (loo) & ":"
        tempstring = tempstring & (rad) & ":"
        tempstring = tempstring & (lif) & ":"
        tempstring = tempstring & (spe) & ":"
        tempstring = tempstring & (wei) & ":"
        tempstring = tempstring & (direction.x) & ":" & direction.y & ":" & direction.z & ":"
        tempstring = tempstring & (randomness.x) & ":" & randomness.y & ":" & randomness.z & ":"
        tempstring = tempstring & (pow) & ":"

        tempcol = eframes(0).cColor
        tempstring = tempstring & (tempcol.r) & ":" & tempcol.g & ":" & tempcol.b & ":"
        tempcol = eframes(1).cColor
        tempstring = tempstring & (tempcol.r) & ":" & tempcol.g & ":" & tempcol.b & ":"
        tempcol = eframes(2).cColor
        tempstring = tempstring & (tempcol.r) & ":" & tempcol.g & ":" & tempcol.b & ":"
        tempcol = eframes(3).cColor
        tempstring = tempstring & (tempcol.r) & ":" & tempcol.g & ":" & tempcol.b & ":"

        tempstring = tempstring & (eframes(0).fSize.x) & ":"
        tempstring = tempstring & (eframes(1).fSize.x) & ":"
        tempstring = tempstring & (eframes(2).fSize.x) & ":"
        tempstring = tempstring & (eframes(3).fSize.x) & ":"
        tempstring = tempstring & (max) & ":"
        ' The last field has no trailing colon, so a split yields exactly 34 parts.
        tempstring = tempstring & (emitterpos.x) & ":" & emitterpos.y & ":" & emitterpos.z


        Return tempstring

    End Function
    Public Sub loademmiter(ByVal loader As String)
        Dim loadstring() As String
        ' Parts are read by position, so a texture name containing a colon would shift every later
        ' field.
        loadstring = loader.Split(CChar(":"))
        texture = loadstring(0)
        surf = CBool(loadstring(1))
        loo = CBool(loadstring(2))
        rad = CSng(loadstring(3))
        lif = CSng(loadstring(4))
        spe = CSng(loadstring(5))
        wei = CSng(loadstring(6))
        direction = globals.Vector3(CSng(loadstring(7)), CSng(loadstring(8)), CSng(loadstring(9)))
        randomness = globals.Vector3(CSng(loadstring(10)), CSng(loadstring(11)), CSng(loadstring(12)))
        pow = CSng(loadstring(13))
        ' Alpha is not saved; it is restored here as the same 0, 1, 1, 0 pattern that ApplyEmit
        ' uses.
        eframes(0).cColor = globals.TVColor(CSng(loadstring(14)), CSng(loadstring(15)), CSng(loadstring(16)), 0)
        eframes(1).cColor = globals.TVColor(CSng(loadstring(17)), CSng(loadstring(18)), CSng(loadstring(19)), 1)
        eframes(2).cColor = globals.TVColor(CSng(loadstring(20)), CSng(loadstring(21)), CSng(loadstring(22)), 1)
        eframes(3).cColor = globals.TVColor(CSng(loadstring(23)), CSng(loadstring(24)), CSng(loadstring(25)), 0)
        ' After the last of these assignments tempsc holds the fourth keyframe's size, which
        ' SetBillboard uses below.
        Dim tempsc As Single = CSng(loadstring(26))
        eframes(0).fSize = globals.Vector3(tempsc, tempsc, tempsc)
        tempsc = CSng(loadstring(27))
        eframes(1).fSize = globals.Vector3(tempsc, tempsc, tempsc)
        tempsc = CSng(loadstring(28))
        eframes(2).fSize = globals.Vector3(tempsc, tempsc, tempsc)
        tempsc = CSng(loadstring(29))
        eframes(3).fSize = globals.Vector3(tempsc, tempsc, tempsc)
        max = CSng(max & loadstring(30))
        emitterpos = globals.Vector3(CSng(loadstring(31)), CSng(loadstring(32)), CSng(loadstring(33)))
        ' Keyframe times are not saved but recomputed from lif, exactly as in ApplyEmit.
        eframes(0).fKey = 0
        eframes(1).fKey = lif / 5
        eframes(2).fKey = lif - (lif / 5)
        eframes(3).fKey = lif
        Dim textureid As Integer = TextureFactory.LoadTexture(AppPath & "\DDS\particles\" & texture, texture, -1, -1, CONST_TV_COLORKEY.TV_COLORKEY_USE_ALPHA_CHANNEL)

        ' The emitter is created but not attached to a node here; the string constructor attaches
        ' it to pnode afterwards.
        I = partie.CreateEmitter(CONST_TV_EMITTERTYPE.TV_EMITTER_BILLBOARD, max)
        partie.SetBillboard(I, textureid, tempsc, tempsc)
        partie.SetEmitterPosition(I, emitterpos)
        partie.SetEmitterDirection(I, True, direction, randomness)
        partie.SetEmitterPower(I, pow, lif)
        partie.SetEmitterSpeed(I, spe)
        partie.SetEmitterLooping(I, loo)
        If surf = False Then
            partie.SetEmitterShape(I, CONST_TV_EMITTERSHAPE.TV_EMITTERSHAPE_POINT)
        Else
            partie.SetEmitterShape(I, CONST_TV_EMITTERSHAPE.TV_EMITTERSHAPE_SPHERESURFACE)
        End If
        partie.SetEmitterSphereRadius(I, rad)
        partie.SetEmitterGravity(I, True, globals.Vector3(0, wei, 0))
        partie.SetParticleKeyFrames(I, 6, 4, eframes)
    End Sub

End Class
