' Builds and drives a TV3D editor viewport. start loads the config, initializes the engine, and
' creates the scene objects, render surfaces, shaders, materials, ground grid and avatar
' billboard, then the loader and sound list. MonsterLoop reads input and moves the camera each
' tick, and Base draws a frame: it fills an overlay surface, renders the main scene and glow,
' composites the overlay in 2D, then draws particles. Everything shares module-level fields, and
' render passes hold locks on the Objects and Particles dictionaries. start must finish before the
' loop runs, because the camera and render code dereference objects it creates.
Option Strict Off
Imports MTV3D65
Module TVcore
    Public Categories As String() = {"Monster", "Stuff", "Hat", "Sword", "Shield"}
    Public Engine As New TVEngine
    Public AppPath As String
    Public atmosphere As New TVAtmosphere
    Public TextureFactory As TVTextureFactory
    Public LightEngine As New TVLightEngine
    Public startedup As Boolean = False
    Public Screen As New TVScreen2DImmediate
    Public Scene As TVScene
    Public Camera As TVCamera
    Public Effect As TVGraphicEffect
    Public ShowAvatar As Boolean = False
    Public ShowGround As Boolean = True
    Public onscreen As Boolean = True
    Public RenderSurface As TVRenderSurface
    Public Overlay As TVRenderSurface
    Public MFact As TVMaterialFactory
    Public globals As TVGlobals
    Public InputEngine As TVInputEngine
    Public CollisionResult As TVCollisionResult
    Public nod As New TVNode
    Public tvMath As TVMathLibrary
    Public avamesh As TVMesh
    Public autocam As Boolean = False
    ''' <summary>
    ''' Integer material handles assigned in IntMaterials from MFact.CreateLightMaterial; they stay
    ''' at their default 0 until IntMaterials has run.
    ''' </summary>
    Public matxh, matzh, matyh, mat, matx, matz, maty As Integer
    Public alphatexture, trans, blue, black As Integer
    Public animat As Integer
    Public bmat, bmath As Integer
    Public selmat, mats, mat2 As Integer
    Public sky1, sky2, sky3 As Integer
    Public currentsky As Integer
    Public actorshader, meshshader As TVShader
    ''' <summary>
    ''' Display size captured in start. IntShaders sizes both render surfaces from it, so it must be
    ''' assigned before IntShaders is called.
    ''' </summary>
    Public wid, hgt As Short
    Public mreset As TV_3DMATRIX
    Public CHelper As TVMesh
    Public light As Integer
    Public lightdir As TV_3DVECTOR
    ''' <summary>
    ''' Time value read from the engine at the end of every Base frame; MoveTheCamera multiplies the
    ''' focus node's step by it.
    ''' </summary>
    Public tlapse As Single
    Public Sub start()
        ' The config is loaded before the engine is configured, so the debug and FPS settings used
        ' just below come from that file.
        LoadConfigFile(AppPath + configFile)
        Try
            With Engine
                .SetLicenseFile("maker.lic")
                .SetDebugMode(DebugEnable)
                .SetDebugFile(AppPath + "\debugconstruct.txt")
                .Init3DWindowed(MakerDisplay.Display.Handle, True)
                .DisplayFPS(showFPS)
                .SetSearchDirectory(AppPath)
            End With

        Catch ex As Exception
            MsgBox("startfail: " + ex.Message)

        End Try
        wid = MakerDisplay.Display.Width
        hgt = MakerDisplay.Display.Height
        Engine.EnableProfiler(False, False)
        Engine.GetViewport.SetAutoResize(True)
        Engine.SetAngleSystem(CONST_TV_ANGLE.TV_ANGLE_DEGREE)
        Engine.SetInternalShaderVersion(CONST_TV_SHADERMODEL.TV_SHADERMODEL_20)

        InputEngine = New TVInputEngine()
        Scene = New TVScene
        Camera = New TVCamera()
        LightEngine = New TVLightEngine()
        Effect = New TVGraphicEffect
        TextureFactory = New TVTextureFactory()
        MFact = New TVMaterialFactory()
        tvMath = New TVMathLibrary
        globals = New TVGlobals

        InputEngine.Initialize(True, True)
        Scene.SetTextureFilter(CONST_TV_TEXTUREFILTER.TV_TEXTUREFILTER_ANISO)
        Scene.SetShadeMode(CONST_TV_SHADEMODE.TV_SHADE_GOURAUD)
        Scene.SetDepthBuffer(CONST_TV_DEPTHBUFFER.TV_DEPTHBUFFER_AWARE)
        Scene.SetViewFrustum(65, 40000)
        Scene.SetBackgroundColor(0.5, 0.5, 0.5)
        CHelper = Scene.CreateMeshBuilder()
        CHelper.CreateBox(1, 1, 1)
        CHelper.Enable(False)
        nod = Scene.CreateNode("meh")
        ' The matrix of a freshly created node is kept as a reset reference.
        mreset = nod.GetMatrix


        LightEngine.SetSpecularLighting(True)
        ' The directional light points straight down the negative Y axis.
        lightdir = globals.Vector3(0, -1, 0)
        light = LightEngine.CreateDirectionalLight(lightdir, 0.9, 0.9, 0.9, "Light", 0.3)
        LightEngine.SetLightAmbientColor(light, 0.5, 0.5, 0.5)
        LightEngine.SetLightProperties(light, True, False, True)

        ' IntShaders creates Overlay and RenderSurface, which the next lines use, and it needs
        ' wid, hgt and Effect already set, so its place in this sequence matters.
        IntShaders()
        Camera.SetPosition(1000, 1000, 1000)
        Camera.SetLookAt(0, 0, 0)
        Camera.SetViewFrustum(15, 30000)
        RenderSurface.SetBackgroundColor(0)
        Overlay.SetNewCamera(Camera)
        SaveSurface = Scene.CreateAlphaRenderSurface(256, 256)
        SaveSurface.SetBackgroundColor(globals.RGBA(0, 0, 0, 0))
        IntMaterials()
        InitilizeParticles()
        ' New String(5) gives six slots, indexes 0 through 5, and each is filled with "none".
        Anis = New String(5) {}
        'init loader stuff
        Anis(0) = "none"
        Anis(1) = "none"
        Anis(2) = "none"
        Anis(3) = "none"
        Anis(4) = "none"
        Anis(5) = "none"
        ' startedup is set here, so the check further down is always true when reached from start.
        startedup = True
        Dim groundtexture As Integer
        groundtexture = TextureFactory.LoadTexture("data\g.png", "g", 1000, 1000, CONST_TV_COLORKEY.TV_COLORKEY_USE_ALPHA_CHANNEL, False)
        groundobject = Scene.CreateMeshBuilder("monsterground")
        ' The floor grid spans corners at plus and minus 10000 on X and Z; the SetScale below
        ' halves it to about plus and minus 5000.
        groundobject.AddFloorGrid(groundtexture, 10000, 10000, -10000, -10000, 10, 10, 0, 10, 10)
        groundobject.SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTMODE_WHITELIGHTING)
        groundobject.SetCullMode(CONST_TV_CULLING.TV_BACK_CULL)
        Dim groundlight As Integer = MFact.CreateLightMaterial(1, 1, 1, 0.6, 1, 0, "meh")
        groundobject.SetMaterial(groundlight)
        groundobject.SetBlendingMode(CONST_TV_BLENDINGMODE.TV_BLEND_ALPHA)
        groundobject.SetScale(0.5, 0.5, 0.5)
        ' The ground is kept disabled. Base and TakePicture draw it by calling Render directly,
        ' and only when ShowGround is set.
        groundobject.Enable(False)
        groundobject.SetAlphaTest(True)
        groundobject.MoveRelative(0.5, 0, 0.5)
        Dim avatartexture As Integer = TextureFactory.LoadTexture(AppPath + "/data/avatarref.png", "A", -1, -1, CONST_TV_COLORKEY.TV_COLORKEY_USE_ALPHA_CHANNEL)
        avamesh = Scene.CreateBillboard(avatartexture, 150, 0, 0, 70, 160)
        avamesh.SetAlphaToCoverage(True)
        avamesh.SetTextureClamping(True)
        avamesh.Enable(False)
        avamesh.SetBlendingMode(CONST_TV_BLENDINGMODE.TV_BLEND_ALPHA)
        ' Example: a scale bar value of 8 gives s = 2, so Setscale sizes the avatar at 0.5.
        Setscale(MakerDisplay.ScaleBar.Value / 4)

        UpdateConfigSettings()

        If startedup = True Then
            Loader.SetFileTypeStuff()
        End If
        Loader.IntHatGuy()
        LoadSounds()

        ' The focus node is created last, and MoveTheCamera reads its position every tick.
        camerafocusnode = Scene.CreateNode
    End Sub
    ''' <summary>
    ''' Hides the fifth tab (index 4), then fills ComboBox3 with "no sound" followed by every .wav
    ''' name in data\sfx. A second call would add duplicate entries.
    ''' </summary>
    Public Sub LoadSounds()
        MakerDisplay.TabControl1.TabPages(4).Hide()
        MakerDisplay.ComboBox3.Items.Add("no sound")
        Dim di As New System.IO.DirectoryInfo(My.Application.Info.DirectoryPath & "\data\sfx\")
        Dim smallfile As System.IO.FileInfo
        For Each smallfile In di.GetFiles("*.wav")

            MakerDisplay.ComboBox3.Items.Add(smallfile.Name)
        Next
    End Sub
    Public Sub sethcursor()
        If button1 = True Then
            MakerDisplay.Display.Cursor = Cursors.SizeWE
        End If
    End Sub
    ''' <summary>
    ''' Overlay is twice the display size with a transparent background, and RenderSurface matches
    ''' the display size. actorshader receives RenderSurface's texture as its "Depth" parameter, so
    ''' the surface must exist before that call.
    ''' </summary>
    Public Sub IntShaders()
        Overlay = Scene.CreateRenderSurfaceEx(wid * 2, hgt * 2, CONST_TV_RENDERSURFACEFORMAT.TV_RENDERSURFACE_FORMAT_A8R8G8B8, True, False, 1)
        Overlay.SetBackgroundColor(globals.TVColor(0, 0, 0, 0.0).GetIntColor)
        RenderSurface = Scene.CreateRenderSurfaceEx(wid, hgt, CONST_TV_RENDERSURFACEFORMAT.TV_RENDERSURFACE_FORMAT_A8R8G8B8, True, True, 0.25) 'renders the scene to a buffer, with a zbuffer
        Effect.InitGlowEffect(RenderSurface) 'applies glow effect to render surface, could also have edgy effect
        Effect.SetGlowParameters(globals.TVColor(1.0, 1.0, 1.0, 1.0), 0.9, 1) 'sets the glow effect, color, brightness, radius

        meshshader = Scene.CreateShader("mesh")
        meshshader.CreateFromEffectFile(AppPath + "\data\8bit.fx")
        meshshader.SetTechnique("rendermesh")
        actorshader = Scene.CreateShader("actor")
        actorshader.CreateFromEffectFile(AppPath + "\data\8bit.fx")
        actorshader.SetEffectParamTexture("Depth", RenderSurface.GetTexture)
        actorshader.SetTechnique("renderactor")

    End Sub
    ''' <summary>
    ''' Loads the sky and utility textures and builds the material handles. mat and mat2 get
    ''' identical settings, and selmat starts out pointing at mat.
    ''' </summary>
    Public Sub IntMaterials()

        Scene.SetBackgroundColor(0.33, 0.52, 0.66)
        currentsky = 1
        sky1 = TextureFactory.LoadTexture("data\sky1.png", "side", 0, 0, CONST_TV_COLORKEY.TV_COLORKEY_USE_ALPHA_CHANNEL, True)
        sky2 = TextureFactory.LoadTexture("data\sky2.png", "side", 0, 0, CONST_TV_COLORKEY.TV_COLORKEY_USE_ALPHA_CHANNEL, True)
        sky3 = TextureFactory.LoadTexture("data\sky3.png", "side", 0, 0, CONST_TV_COLORKEY.TV_COLORKEY_USE_ALPHA_CHANNEL, True)
        alphatexture = TextureFactory.LoadTexture("data\white.png", "white", -1, -1, CONST_TV_COLORKEY.TV_COLORKEY_USE_ALPHA_CHANNEL, True)
        Dim normal As Integer = TextureFactory.LoadTexture("data\normal.png", "normal", -1, -1, CONST_TV_COLORKEY.TV_COLORKEY_NO, True)
        black = TextureFactory.LoadTexture("data\black.png", "black", -1, -1, CONST_TV_COLORKEY.TV_COLORKEY_USE_ALPHA_CHANNEL, True)
        mats = MFact.CreateLightMaterial(1.0, 1.0, 1.0, 1.0, 0.5, 0, "facemat")
        MFact.SetAmbient(mats, 0.5, 0.5, 0.5, 1.0)
        MFact.SetOpacity(mats, 1)
        mat2 = MFact.CreateLightMaterial(1, 1, 1, 1, 0.7, 0.0001, "actorlight")
        MFact.SetDiffuse(mat2, 1.0, 1.0, 1.0, 1.0)
        MFact.SetEmissive(mat2, 0.0, 0.0, 0.0, 0.0)
        MFact.SetSpecular(mat2, 0.0, 0.0, 0.0, 0.0)
        MFact.SetPower(mat2, 25)
        MFact.SetAmbient(mat2, 1.0, 1.0, 1.0, 1.0)
        MFact.SetOpacity(mat2, 1)
        mat = MFact.CreateLightMaterial(1, 1, 1, 1, 0.7, 0.0001, "actorlight")
        MFact.SetDiffuse(mat, 1.0, 1.0, 1.0, 1.0)
        MFact.SetEmissive(mat, 0.0, 0.0, 0.0, 0.0)
        MFact.SetSpecular(mat, 0.0, 0.0, 0.0, 0.0)
        MFact.SetPower(mat, 25)
        MFact.SetAmbient(mat, 1.0, 1.0, 1.0, 1.0)
        MFact.SetOpacity(mat, 1)
        selmat = mat
        trans = MFact.CreateLightMaterial(1.0, 1.0, 1.0, 1.0, 0.5, 0.0001, "transmat")
        MFact.SetDiffuse(trans, 1.0, 1.0, 1.0, 0.5)
        MFact.SetAmbient(trans, 0.6, 0.6, 0.6, 0.6)
        MFact.SetEmissive(trans, 0.0, 0.0, 0.0, 0.0)
        MFact.SetSpecular(trans, 0.0, 0.0, 0.0, 0.0)
        MFact.SetOpacity(trans, 0.5)
        MFact.SetPower(trans, 15)

        animat = MFact.CreateLightMaterial(0.5, 0.5, 0.5, 1.0, 0.4, 0, "animat")

        ' Each axis material pairs a diffuse colour with a matching emissive colour at 0.3 alpha.
        ' The h variants that follow use 0.7 with no emissive.
        matz = MFact.CreateLightMaterial(0, 1, 1, 0.3, 0, 0, "blue")
        MFact.SetEmissive(matz, 0.0, 1.0, 1.0, 1.0)
        maty = MFact.CreateLightMaterial(1, 1, 0, 0.3, 0, 0, "red")
        MFact.SetEmissive(maty, 1.0, 1.0, 0.0, 1.0)
        matx = MFact.CreateLightMaterial(1, 0, 1, 0.3, 0, 0, "green")
        MFact.SetEmissive(matx, 1.0, 0.0, 1.0, 1.0)

        matzh = MFact.CreateLightMaterial(0, 1, 1, 0.7, 1, 0, "blueh")

        matyh = MFact.CreateLightMaterial(1, 1, 0, 0.7, 1, 0, "redh")
        matxh = MFact.CreateLightMaterial(1, 0, 1, 0.7, 1, 0, "greenh")

        bmat = MFact.CreateLightMaterial(1, 0.7, 0.7, 0.8)
        blue = MFact.CreateLightMaterial(0.4, 0.4, 1, 0.7, 0.8)
        bmath = MFact.CreateLightMaterial(1, 1, 1, 1)

        ' The sky sphere starts on sky1, which matches currentsky = 1 set above.
        atmosphere.SkySphere_Enable(True)
        atmosphere.SkySphere_SetPolyCount(50)
        atmosphere.SkySphere_SetTexture(sky1)
        creatematview()
    End Sub
    ''' <summary>
    ''' Deep-copies Objects(num). The copy is duplicated, detached, and given the source's position
    ''' and rotation. Each child is then copied recursively and attached to the new parent. Example:
    ''' a parent with two children, each holding one child, yields five new objects. num must be a
    ''' key in Objects, or the lookup throws.
    ''' </summary>
    Public Function copything(ByVal num As Integer) As Integer
        Dim copy As New things
        copy.Dupe(Objects(num))
        copy.filename = Objects(num).filename
        copy.Disconnect()

        copy.Position = Objects(num).Position
        copy.Quaternion = Objects(num).Quaternion

        Dim childcopy As Integer
        For Each thing As KeyValuePair(Of Integer, things) In Objects(num).Children
            childcopy = copything(thing.Key)
            ' The child's base state is saved before ConnectTo and restored afterwards, bracketing
            ' the attach. Objects(childcopy) requires the recursive copy to be registered under
            ' its index.
            Objects(childcopy).setbase()
            Objects(childcopy).ConnectTo(copy)
            Objects(childcopy).restoreBase()

        Next
        Return copy.index

    End Function
    ''' <summary>
    ''' Input is processed before MoveTheCamera, so the camera uses this tick's mouse and key state.
    ''' </summary>
    Public Sub MonsterLoop()


        AllInput()
        monsterinput()
        ClickonMonsterSphereCheck()
        MoveTheCamera()


    End Sub
    ''' <summary>
    ''' The avatar is scaled by the reciprocal, so s = 4 gives 0.25. With s = 0, Single division
    ''' produces infinity.
    ''' </summary>
    Public Sub Setscale(ByVal s As Single)
        avamesh.SetScale(1 / s, 1 / s, 1 / s)
        MonsterScale = s.ToString


    End Sub
    Public Sub Base()
        Try
            SyncLock Objects
                ' Overlay pass: it draws particles while ParticleTimer runs, bones of the selected
                ' object while AnimateTimer is off, and the sphere when it is connected to
                ' something. All of this is skipped while islocked is set.
                Overlay.StartRender()
                If islocked = False Then
                    If MakerDisplay.ParticleTimer.Enabled = True Then
                        SyncLock Particles

                            For Each kvp As KeyValuePair(Of Integer, Emit) In Particles
                                kvp.Value.Render()
                            Next
                        End SyncLock
                    End If

                    If Objects.ContainsKey(selectedobject) And MakerDisplay.AnimateTimer.Enabled = False Then
                        Objects(selectedobject).RenderBones()
                    End If

                    If msphere.connectid <> 0 Or msphere.connectedparticle <> 0 Then

                        msphere.render()
                    End If

                End If
                Overlay.EndRender()

                ' Main pass: it clears the screen, then draws the sky and all actors before the
                ' FileType-specific props.
                Engine.Clear(True)
                atmosphere.SkySphere_Render()
                Scene.RenderAllActors(True)


                ' Stuff, Monster and Block files show the optional ground and avatar. Any other
                ' type shows the hat or sword model, depending on CheckBox11.
                Select Case FileType
                    Case "Stuff", "Monster", "Block"
                        If ShowGround = True Then
                            groundobject.Render()
                            Scene.SetTextureFilter(CONST_TV_TEXTUREFILTER.TV_TEXTUREFILTER_ANISO)
                        End If
                        If ShowAvatar = True Then
                            avamesh.Render()
                        End If
                    Case Else
                        If MakerDisplay.CheckBox11.Checked Then
                            bitguyhat.Render()
                        Else
                            bitguysword.Render()

                        End If

                End Select

                Effect.DrawGlow()
                ' The hovered object's actor is drawn again after DrawGlow.
                If Objects.ContainsKey(HoverObject) Then
                    Objects(HoverObject).A.Render()

                End If


                Screen.Action_Begin2D()
                ' The overlay, which is twice the display size, is stretched over the display's
                ' current width and height.
                Screen.Draw_Texture(Overlay.GetTexture(), 0, 0, MakerDisplay.Display.Width, MakerDisplay.Display.Height)

                Screen.Action_End2D()

                ' Each emitter is rendered, then partie is updated and rendered, then every
                ' emitter's scale is reset.
                SyncLock Particles
                    For Each kvp As KeyValuePair(Of Integer, Emit) In Particles
                        kvp.Value.Render()
                    Next
                    partie.Update()
                    partie.Render()
                    For Each kvp As KeyValuePair(Of Integer, Emit) In Particles
                        kvp.Value.resetscale()
                    Next
                End SyncLock
                Engine.RenderToScreen()
                tlapse = Engine.AccurateTimeElapsed

            End SyncLock
        Catch ex As Exception
            ' Errors go to the form's title instead of a dialog, and the next call runs the full
            ' frame again.
            MakerDisplay.Text = "base: " + ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Like Base, but with no overlay, glow or 2D pass. Every object's actor is rendered directly,
    ''' and the ground is drawn only for Stuff and Monster, not Block.
    ''' </summary>
    Public Sub TakePicture()
        SyncLock Objects
            Engine.Clear(True)

            atmosphere.SkySphere_Render()
            For Each kvp As KeyValuePair(Of Integer, things) In Objects
                kvp.Value.A.Render()
            Next
            Select Case FileType
                Case "Stuff", "Monster"
                    If ShowGround = True Then
                        groundobject.Render()
                    End If
            End Select
            SyncLock Particles
                partie.Render()
            End SyncLock
            Engine.RenderToScreen()

        End SyncLock
    End Sub


    ''' <summary>
    ''' Converts each .X file in TVA\conversion to .tva unless a .tva with the same base name
    ''' already exists. Example: a.X next to a.tva is skipped, while a lone b.X produces b.tva.
    ''' List.Contains compares case-sensitively, so A.tva does not cover a.X.
    ''' </summary>
    Public Sub doconversions()
        Dim di As New System.IO.DirectoryInfo(My.Application.Info.DirectoryPath & "\TVA\conversion\")
        Dim smallfile As System.IO.FileInfo
        Dim tvaFiles() As System.IO.FileInfo = di.GetFiles("*.tva")
        Dim xFiles() As System.IO.FileInfo = di.GetFiles("*.X")

        Dim converted As List(Of String) = New List(Of String)

        For Each smallfile In tvaFiles
            converted.Add(System.IO.Path.GetFileNameWithoutExtension(smallfile.Name))
        Next

        For Each smallfile In xFiles
            If converted.Contains(System.IO.Path.GetFileNameWithoutExtension(smallfile.Name)) = False Then
                Dim someactor As TVActor
                someactor = Scene.CreateActor

                someactor.LoadXFile(My.Application.Info.DirectoryPath & "\TVA\conversion\" & smallfile.Name)
                someactor.SaveTVA(My.Application.Info.DirectoryPath & "\TVA\conversion\" & System.IO.Path.GetFileNameWithoutExtension(smallfile.Name) & ".tva")
                someactor.Destroy()
            End If

        Next
    End Sub
    ''' <summary>
    ''' autocamzoom is set by DoAutoCam; autocamzoomplus is an added offset that MoveTheCamera keeps
    ''' at or above -200.
    ''' </summary>
    Public autocamzoom, autocamzoomplus As Single
    Public AutoCamPos As TV_3DVECTOR
    Public camerafocusnode As TVNode
    Public Sub MoveTheCamera()
        Dim target As TV_3DVECTOR
        Try
            ' Each key-up of End or Home lowers or raises FocusHeight by 5. This happens before
            ' DoAutoCam runs, so the change applies on the same tick.
            If iskeyup(CONST_TV_KEY.TV_KEY_END) Then
                FocusHeight = FocusHeight - 5
            End If
            If iskeyup(CONST_TV_KEY.TV_KEY_HOME) Then
                FocusHeight = FocusHeight + 5
            End If
            ' When autocam is False, the target and zoom come from DoAutoCam's bounding-box
            ' framing. Example: autocamzoom 300 with autocamzoomplus -250 is floored to -200,
            ' giving a zoom of 100.
            If autocam = False Then
                DoAutoCam()

                target = AutoCamPos
                If autocamzoomplus < -200 Then
                    autocamzoomplus = -200
                End If
                zzoom = autocamzoom + autocamzoomplus

            Else
                ' If these timers are off, target keeps its zero default with no FocusHeight. If they
                ' are on but nothing matches, target is zero plus FocusHeight.
                If MakerDisplay.Timer1.Enabled = True Or MakerDisplay.ParticleTimer.Enabled = True Then
                    ' Priority: the connected bone's position first, then the connected object's
                    ' world origin, then the connected particle's mesh position.
                    If msphere.conboneid <> 0 And Objects.ContainsKey(msphere.connectid) Then
                        target = Objects(msphere.connectid).A.GetBonePosition(msphere.conboneid)
                    ElseIf msphere.connectid <> 0 And Objects.ContainsKey(msphere.connectid) Then
                        target = globals.Vector3(0, 0, 0)
                        target = Objects(msphere.connectid).A.GetWorldPosition(target)

                    ElseIf msphere.connectedparticle <> 0 And Particles.ContainsKey(msphere.connectedparticle) Then
                        target = Particles(msphere.connectedparticle).emesh.GetPosition()

                    End If

                    tvMath.TVVec3Add(target, target, globals.Vector3(0, FocusHeight, 0))
                End If

            End If

            Dim dist As Single
            ' The focus node eases toward the target rather than jumping to it. Example: at a
            ' distance of 500 with tlapse 16, it moves 500/100*16 = 80 units. The camera then aims
            ' at the node, not the raw target.
            dist = tvMath.GetDistanceVec3D(camerafocusnode.GetPosition, target)
            If dist > 0.01 Then
                camerafocusnode.LookAtPoint(target, False)
                camerafocusnode.MoveRelative(dist / 100 * tlapse, 0, 0)
                target = camerafocusnode.GetPosition
            End If

            Dim current As TV_3DVECTOR

            ' zzoommin is reset to 5 on every call before the zoom is clamped to the min and max
            ' range.
            zzoommin = 5
            If Input.zzoom > Input.zzoommax Then
                Input.zzoom = Input.zzoommax
            End If
            If Input.zzoom < Input.zzoommin Then
                Input.zzoom = Input.zzoommin
            End If
            ' While button2 is held, yaw changes freely by mousex/30. Pitch changes by mousey/30
            ' unless it is already past 80 or -80 and moving further out. On release, pitch is
            ' clamped to the range -80 to 90.
            If button2 Then
                If (rotate2 > 80 And mousey > 0) Then


                ElseIf (rotate2 < -80 And mousey < 0) Then

                Else
                    rotate2 = rotate2 + mousey / 30
                End If
                rotate = rotate + mousex / 30

            Else
                If rotate2 > 90 Then
                    rotate2 = 90
                End If
                If rotate2 < -80 Then
                    rotate2 = -80
                End If
            End If
            ' The camera orbits the target at distance zzoom, using yaw rotate and negated pitch
            ' rotate2.
            current = tvMath.MoveAroundPoint(target, zzoom, rotate, -rotate2)
            Camera.SetViewFrustum(15, 30000)
            Camera.SetPosition(current.x, current.y, current.z)
            Camera.SetLookAt(target.x, target.y, target.z)



        Catch ex As Exception

            MsgBox("camera move broke: " + ex.Message)
        End Try

    End Sub
    Public FocusHeight As Single
    ''' <summary>
    ''' Merges the bounding boxes of all actors in Objects. The camera aim is placed at X = 0, Z =
    ''' 0, halfway between the lowest and highest Y, plus FocusHeight. Zoom is the box diagonal
    ''' clamped between 200 and zzoommax. Example: a box from (-50,0,-50) to (50,100,50) gives aim Y
    ''' = 50 and a diagonal of about 173, which is raised to 200.
    ''' </summary>
    Public Sub DoAutoCam()
        Dim bbmin, boxmin, bbmax, boxmax As TV_3DVECTOR

        Dim result As Single
        ' These start values are outside any real box. With no objects they stay inverted, so the
        ' aim Y becomes 0 and the huge diagonal clamps to zzoommax.
        bbmin = globals.Vector3(999999, 999999, 999999)
        bbmax = globals.Vector3(-999999, -999999, -999999)
        For Each t As KeyValuePair(Of Integer, things) In Objects
            t.Value.A.GetBoundingBox(boxmin, boxmax)
            tvMath.TVVec3Minimize(bbmin, boxmin, bbmin)
            tvMath.TVVec3Maximize(bbmax, boxmax, bbmax)


        Next


        tvMath.TVVec3Lerp(AutoCamPos, globals.Vector3(0, bbmax.y, 0), globals.Vector3(0, bbmin.y, 0), 0.5)
        AutoCamPos.y = AutoCamPos.y + FocusHeight

        result = tvMath.TVVec3Distance(bbmax, bbmin)
        If result < 200 Then
            result = 200
        End If
        If result > zzoommax Then
            result = zzoommax
        End If
        autocamzoom = result
    End Sub
End Module
