' Stand-in for the MTV3D65 3D engine, which is closed, Windows-only and served by no registry.
' This file: the engine, scene, views, picking, input, textures, materials and particles. It
' draws nothing: render, light, sky, shader and effect calls only keep what they are told.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports M = MTV3D65.TVMathLibrary

Namespace MTV3D65
    Public Class TVEngine
        Private ReadOnly clock As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
        Private lastTime As Double

        Public Sub SetLicenseFile(ByVal file As String)
        End Sub
        Public Sub SetDebugMode(ByVal enable As Boolean, Optional ByVal other As Boolean = False)
        End Sub
        Public Sub SetDebugFile(ByVal file As String)
        End Sub
        Public Sub DisplayFPS(ByVal show As Boolean)
        End Sub
        Public Sub EnableProfiler(ByVal enable As Boolean, Optional ByVal other As Boolean = False)
        End Sub
        Public Sub SetInternalShaderVersion(ByVal model As CONST_TV_SHADERMODEL)
        End Sub
        ''' <summary>
        ''' The body is empty, so antialiasing is never changed here, whereas the engine's call
        ''' switches multisampling on or off with the given sample type.
        ''' </summary>
        Public Sub SetAntialiasing(ByVal enable As Boolean, ByVal type As CONST_TV_MULTISAMPLE_TYPE)
        End Sub
        Public Sub Clear(Optional ByVal depthOnly As Boolean = False)
        End Sub
        Public Sub RenderToScreen()
        End Sub
        Public Sub RenderToOtherHWND(ByVal hwnd As IntPtr)
        End Sub
        Public Sub ReleaseAll()
        End Sub

        ''' <summary>Keeps the window the main view is shown in; the pointer and picks are read
        ''' in its client pixels.</summary>
        Public Function Init3DWindowed(ByVal hwnd As IntPtr, Optional ByVal vsync As Boolean = True) As Boolean
            World.Window = Control.FromHandle(hwnd)
            Return World.Window IsNot Nothing
        End Function

        Public Sub SetSearchDirectory(ByVal folder As String)
            World.SearchDirectory = folder
        End Sub

        Public Sub SetAngleSystem(ByVal system As CONST_TV_ANGLE)
            M.Degrees = (system = CONST_TV_ANGLE.TV_ANGLE_DEGREE)
        End Sub

        Public Function GetViewport() As TVViewport
            Return World.MainViewport
        End Function

        ''' <summary>
        ''' The window handle and name are ignored and a new, unbound viewport is returned each
        ''' time, whereas the engine ties the viewport to that window so it can be rendered into it.
        ''' </summary>
        Public Function CreateViewport(ByVal hwnd As IntPtr, Optional ByVal name As String = "") As TVViewport
            Return New TVViewport
        End Function

        Public Sub SetViewport(ByVal viewport As TVViewport)
        End Sub

        ''' <summary>Milliseconds since the last call.</summary>
        Public Function AccurateTimeElapsed() As Single
            Dim now As Double = clock.Elapsed.TotalMilliseconds
            Dim d As Double = now - lastTime
            lastTime = now
            Return CSng(d)
        End Function

        ''' <summary>A PNG of the main view's size, in the scene's background colour.</summary>
        Public Function Screenshot(ByVal file As String, Optional ByVal format As CONST_TV_IMAGEFORMAT = CONST_TV_IMAGEFORMAT.TV_IMAGE_PNG) As Boolean
            ' The engine's screenshot captures the rendered frame, but this writes only a plain
            ' image in the scene's background colour, 640 by 480 when no window was set. The
            ' format argument is ignored and PNG is always written.
            Dim size As Drawing.Size = If(World.Window Is Nothing, New Drawing.Size(640, 480), World.Window.ClientSize)
            TVRenderSurface.SavePlain(file, size.Width, size.Height, World.BackColor)
            Return True
        End Function
    End Class

    Public Class TVViewport
        Friend Camera As TVCamera

        Public Sub SetAutoResize(ByVal enable As Boolean)
        End Sub

        Public Sub SetCamera(ByVal camera As TVCamera)
            Me.Camera = camera
        End Sub
    End Class

    Public Class TVCameraFactory
        Public Function CreateCamera(Optional ByVal name As String = "") As TVCamera
            Return New TVCamera(True)
        End Function
    End Class

    Public Class TVScene
        Public Function CreateMeshBuilder(Optional ByVal name As String = "") As TVMesh
            Return New TVMesh(name)
        End Function

        Public Function CreateActor(Optional ByVal name As String = "") As TVActor
            Return New TVActor(name)
        End Function

        Public Function CreateNode(Optional ByVal name As String = "") As TVNode
            Return New TVNode(True)
        End Function

        ''' <summary>A flat upright card of the given size, standing on its position.</summary>
        Public Function CreateBillboard(ByVal texture As Integer, ByVal x As Single, ByVal y As Single, ByVal z As Single, ByVal width As Single, ByVal height As Single) As TVMesh
            Dim b As New TVMesh("")
            b.Shape.SetBox(New TV_3DVECTOR(-width / 2, 0, 0), New TV_3DVECTOR(width / 2, height, 0))
            b.SetPosition(x, y, z)
            b.Texture = texture
            Return b
        End Function

        Public Function CreateParticleSystem(Optional ByVal name As String = "") As TVParticleSystem
            Return New TVParticleSystem
        End Function

        Public Function CreateRenderSurfaceEx(ByVal width As Integer, ByVal height As Integer, ByVal format As CONST_TV_RENDERSURFACEFORMAT, Optional ByVal depth As Boolean = True, Optional ByVal other As Boolean = False, Optional ByVal scale As Single = 1) As TVRenderSurface
            Return New TVRenderSurface(CInt(width * scale), CInt(height * scale))
        End Function

        Public Function CreateAlphaRenderSurface(ByVal width As Integer, ByVal height As Integer, Optional ByVal depth As Boolean = True) As TVRenderSurface
            Return New TVRenderSurface(width, height)
        End Function

        Public Function CreateShader(Optional ByVal name As String = "") As TVShader
            Return New TVShader
        End Function

        Public Sub SetViewFrustum(ByVal fov As Single, ByVal farPlane As Single, Optional ByVal nearPlane As Single = 1)
            World.SceneFov = fov
        End Sub

        Public Sub SetBackgroundColor(ByVal r As Single, ByVal g As Single, ByVal b As Single)
            World.BackColor = TVGlobals.Pack(r, g, b, 1)
        End Sub

        Public Sub SetTextureFilter(ByVal filter As CONST_TV_TEXTUREFILTER)
        End Sub
        Public Sub SetShadeMode(ByVal mode As CONST_TV_SHADEMODE)
        End Sub
        Public Sub SetDepthBuffer(ByVal mode As CONST_TV_DEPTHBUFFER)
        End Sub
        Public Sub RenderAllActors(Optional ByVal other As Boolean = False)
        End Sub
        Public Sub RenderAllParticleSystems()
        End Sub

        ''' <summary>
        ''' Casts a ray from the main view's camera through pixel (x, y) of the engine's window and
        ''' returns the nearest enabled object of the kinds asked (1 meshes, 8 actors), tested
        ''' against its box in its own space.
        ''' </summary>
        Public Function MousePick(ByVal x As Integer, ByVal y As Integer, Optional ByVal kinds As Integer = 9, Optional ByVal testType As CONST_TV_TESTTYPE = CONST_TV_TESTTYPE.TV_TESTTYPE_ACCURATETESTING) As TVCollisionResult
            ' testType is ignored. Every object is tested against its box, not against its
            ' triangles as the engine's accurate testing does, so picks can land on empty space
            ' inside a box.
            Dim result As New TVCollisionResult
            Dim cam As TVCamera = If(World.MainViewport.Camera, World.DefaultCamera)
            If cam Is Nothing OrElse World.Window Is Nothing Then Return result
            Dim size As Drawing.Size = World.Window.ClientSize
            If size.Width <= 0 Or size.Height <= 0 Then Return result
            Dim fov As Single = If(cam.Fov > 0, cam.Fov, World.SceneFov)
            Dim tanHalf As Double = Math.Tan(fov * Math.PI / 360)
            Dim px As Double = (2.0 * (x + 0.5) / size.Width - 1) * tanHalf * size.Width / size.Height
            Dim py As Double = (1 - 2.0 * (y + 0.5) / size.Height) * tanHalf
            Dim f As TV_3DVECTOR = M.Rotate(cam.Rot, New TV_3DVECTOR(0, 0, 1))
            Dim r As TV_3DVECTOR = M.Rotate(cam.Rot, New TV_3DVECTOR(1, 0, 0))
            Dim u As TV_3DVECTOR = M.Rotate(cam.Rot, New TV_3DVECTOR(0, 1, 0))
            Dim origin As TV_3DVECTOR = cam.GetAbsolutePosition()
            Dim dir As New TV_3DVECTOR(CSng(f.x + r.x * px + u.x * py), CSng(f.y + r.y * px + u.y * py), CSng(f.z + r.z * px + u.z * py))
            Dim best As Single = Single.MaxValue
            If (kinds And 1) <> 0 Then
                For Each mesh As TVMesh In World.Meshes.Values
                    If mesh.Enabled AndAlso Pick(mesh, mesh.Shape, origin, dir, best, result) Then
                        result.Mesh = mesh : result.Actor = Nothing
                        result.Type = CONST_TV_OBJECT_TYPE.TV_OBJECT_MESH
                    End If
                Next
            End If
            If (kinds And 8) <> 0 Then
                For Each actor As TVActor In World.Actors.Values
                    If actor.Enabled AndAlso Pick(actor, actor.Shape, origin, dir, best, result) Then
                        result.Actor = actor : result.Mesh = Nothing
                        result.Type = CONST_TV_OBJECT_TYPE.TV_OBJECT_ACTOR
                    End If
                Next
            End If
            Return result
        End Function

        Private Shared Function Pick(ByVal obj As TVTransformable, ByVal shape As Shape, ByVal origin As TV_3DVECTOR, ByVal dir As TV_3DVECTOR, ByRef best As Single, ByVal result As TVCollisionResult) As Boolean
            Dim w As TV_3DMATRIX = obj.WorldMatrix(), inv As TV_3DMATRIX
            If Not M.Invert(w, inv) Then Return False
            Dim t As Single, n As TV_3DVECTOR
            If Not shape.Intersect(M.TransformPoint(origin, inv), M.TransformNormal(dir, inv), t, n) OrElse t >= best Then Return False
            best = t
            result.Hit = True
            result.Impact = New TV_3DVECTOR(origin.x + dir.x * t, origin.y + dir.y * t, origin.z + dir.z * t)
            ' A normal goes to the world by the inverse's transpose.
            Dim wn As New TV_3DVECTOR(n.x * inv.m11 + n.y * inv.m12 + n.z * inv.m13, n.x * inv.m21 + n.y * inv.m22 + n.z * inv.m23, n.x * inv.m31 + n.y * inv.m32 + n.z * inv.m33)
            Dim l As Single = M.Length(wn)
            result.Normal = If(l > 0, New TV_3DVECTOR(wn.x / l, wn.y / l, wn.z / l), wn)
            Return True
        End Function
    End Class

    Public Class TVCollisionResult
        Friend Hit As Boolean
        Friend Mesh As TVMesh
        Friend Actor As TVActor
        Friend Impact, Normal As TV_3DVECTOR
        Friend Type As CONST_TV_OBJECT_TYPE = CONST_TV_OBJECT_TYPE.TV_OBJECT_NONE

        Public Function IsCollision() As Boolean
            Return Hit
        End Function
        Public Function GetCollisionObjectType() As CONST_TV_OBJECT_TYPE
            Return Type
        End Function
        Public Function GetCollisionMesh() As TVMesh
            Return Mesh
        End Function
        Public Function GetCollisionActor() As TVActor
            Return Actor
        End Function
        Public Function GetCollisionImpact() As TV_3DVECTOR
            Return Impact
        End Function
        Public Function GetCollisionNormal() As TV_3DVECTOR
            Return Normal
        End Function
    End Class

    Public Class TVRenderSurface
        Private ReadOnly width, height As Integer
        Private background As Integer
        Private camera As New TVCamera(True)

        Friend Sub New(ByVal width As Integer, ByVal height As Integer)
            Me.width = width
            Me.height = height
        End Sub

        Public Sub SetBackgroundColor(ByVal color As Integer)
            background = color
        End Sub
        Public Sub SetNewCamera(ByVal camera As TVCamera)
            Me.camera = camera
        End Sub
        Public Function GetCamera() As TVCamera
            Return camera
        End Function
        ''' <summary>
        ''' This always returns 0, while the engine returns the id of the texture the surface
        ''' renders into.
        ''' </summary>
        Public Function GetTexture() As Integer
            Return 0
        End Function
        Public Sub StartRender(Optional ByVal other As Boolean = True)
        End Sub
        Public Sub EndRender()
        End Sub
        Public Sub Destroy()
        End Sub

        ''' <summary>A PNG of the surface's size, in its background colour.</summary>
        Public Function SaveTexture(ByVal file As String, Optional ByVal format As CONST_TV_IMAGEFORMAT = CONST_TV_IMAGEFORMAT.TV_IMAGE_PNG) As Boolean
            ' Nothing drawn between StartRender and EndRender is kept, so the file holds only the
            ' background colour and not the surface's rendered contents, as the engine's would.
            SavePlain(file, width, height, background)
            Return True
        End Function

        Friend Shared Sub SavePlain(ByVal file As String, ByVal width As Integer, ByVal height As Integer, ByVal argb As Integer)
            Using bmp As New Drawing.Bitmap(Math.Max(1, width), Math.Max(1, height), Drawing.Imaging.PixelFormat.Format32bppArgb)
                Using g As Drawing.Graphics = Drawing.Graphics.FromImage(bmp)
                    g.Clear(Drawing.Color.FromArgb(argb))
                End Using
                bmp.Save(World.LocalPath(file), Drawing.Imaging.ImageFormat.Png)
            End Using
        End Sub
    End Class

    Public Class TVScreen2DImmediate
        Public Sub Action_Begin2D()
        End Sub
        Public Sub Action_End2D()
        End Sub
        Public Sub Draw_Background()
        End Sub
        Public Sub Draw_Texture(ByVal texture As Integer, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
        End Sub
    End Class

    Public Class TVShader
        ''' <summary>
        ''' Success here means only that the file exists. The effect is never compiled, so a file
        ''' that the engine would reject with a compile error still returns True.
        ''' </summary>
        Public Function CreateFromEffectFile(ByVal file As String) As Boolean
            Return System.IO.File.Exists(World.LocalPath(file))
        End Function
        Public Sub SetTechnique(ByVal name As String)
        End Sub
        Public Sub SetEffectParamTexture(ByVal name As String, ByVal texture As Integer)
        End Sub
    End Class

    Public Class TVLightEngine
        Private count As Integer
        Public Function CreateDirectionalLight(ByVal direction As TV_3DVECTOR, ByVal r As Single, ByVal g As Single, ByVal b As Single, Optional ByVal name As String = "", Optional ByVal specular As Single = 0) As Integer
            count += 1
            Return count
        End Function
        Public Sub SetLightAmbientColor(ByVal light As Integer, ByVal r As Single, ByVal g As Single, ByVal b As Single)
        End Sub
        Public Sub SetLightProperties(ByVal light As Integer, ByVal managed As Boolean, ByVal castShadows As Boolean, ByVal lightmaps As Boolean)
        End Sub
        Public Sub SetSpecularLighting(ByVal enable As Boolean)
        End Sub
    End Class

    Public Class TVAtmosphere
        Public Sub SkySphere_Enable(ByVal enable As Boolean)
        End Sub
        Public Sub SkySphere_SetPolyCount(ByVal count As Integer)
        End Sub
        Public Sub SkySphere_SetTexture(ByVal texture As Integer)
        End Sub
        Public Sub SkySphere_Render()
        End Sub
    End Class

    Public Class TVGraphicEffect
        Public Sub InitGlowEffect(ByVal surface As TVRenderSurface)
        End Sub
        Public Sub SetGlowParameters(ByVal color As TV_COLOR, ByVal glow As Single, ByVal radius As Single)
        End Sub
        Public Sub UpdateGlow()
        End Sub
        Public Sub DrawGlow()
        End Sub
    End Class

    ''' <summary>Textures are registered under a name (the path when none is given), and only
    ''' when their file exists. Ids start at 1.</summary>
    Public Class TVTextureFactory
        Private Shared ReadOnly names As New Dictionary(Of Integer, String)

        ''' <summary>
        ''' width, height, colorKey and mipmaps are ignored. Only the file's existence and the name
        ''' decide the returned id, and no image data is read.
        ''' </summary>
        Public Function LoadTexture(ByVal file As String, Optional ByVal name As String = "", Optional ByVal width As Integer = -1, Optional ByVal height As Integer = -1, Optional ByVal colorKey As CONST_TV_COLORKEY = CONST_TV_COLORKEY.TV_COLORKEY_NO, Optional ByVal mipmaps As Boolean = True) As Integer
            If Not System.IO.File.Exists(World.LocalPath(file)) Then Return 0
            If name = "" Then name = file
            For Each kvp As KeyValuePair(Of Integer, String) In names
                If kvp.Value = name Then Return kvp.Key
            Next
            Dim id As Integer = names.Count + 1
            names(id) = name
            Return id
        End Function

        Public Function TextureExists(ByVal name As String) As Boolean
            Return names.ContainsValue(name)
        End Function

        Public Function GetTextureInfo(ByVal texture As Integer) As TV_TEXTURE
            Dim info As New TV_TEXTURE With {.Name = ""}
            If names.ContainsKey(texture) Then info.Name = names(texture)
            Return info
        End Function

        Public Sub SetTextureName(ByVal texture As Integer, ByVal name As String)
            If names.ContainsKey(texture) Then names(texture) = name
        End Sub
    End Class

    ''' <summary>Materials by id, from 1; opacity is the diffuse alpha.</summary>
    Public Class TVMaterialFactory
        Private Class Material
            Public Diffuse, Emissive, Ambient, Specular As TV_COLOR
            Public Power As Single
            Public Name As String
        End Class
        Private Shared ReadOnly materials As New Dictionary(Of Integer, Material)
        Private Shared nextId As Integer = 1

        Private Shared Function Colour(ByVal r As Single, ByVal g As Single, ByVal b As Single, ByVal a As Single) As TV_COLOR
            Return New TV_COLOR With {.r = r, .g = g, .b = b, .a = a}
        End Function

        Private Function Find(ByVal id As Integer) As Material
            If materials.ContainsKey(id) Then Return materials(id)
            Return New Material
        End Function

        Public Function CreateLightMaterial(ByVal r As Single, ByVal g As Single, ByVal b As Single, Optional ByVal a As Single = 1, Optional ByVal ambient As Single = 0.2, Optional ByVal specular As Single = 0, Optional ByVal name As String = "") As Integer
            Dim mat As New Material With {.Diffuse = Colour(r, g, b, a), .Ambient = Colour(ambient, ambient, ambient, 1), .Specular = Colour(specular, specular, specular, 1), .Name = name}
            materials(nextId) = mat
            nextId += 1
            Return nextId - 1
        End Function

        Public Function Duplicate(ByVal material As Integer, Optional ByVal name As String = "") As Integer
            Dim src As Material = Find(material)
            materials(nextId) = New Material With {.Diffuse = src.Diffuse, .Emissive = src.Emissive, .Ambient = src.Ambient, .Specular = src.Specular, .Power = src.Power, .Name = If(name = "", src.Name, name)}
            nextId += 1
            Return nextId - 1
        End Function

        Public Sub DeleteMaterial(ByVal material As Integer)
            materials.Remove(material)
        End Sub

        Public Sub SetMaterialName(ByVal material As Integer, ByVal name As String)
            Find(material).Name = name
        End Sub

        Public Sub SetDiffuse(ByVal material As Integer, ByVal r As Single, ByVal g As Single, ByVal b As Single, ByVal a As Single)
            Find(material).Diffuse = Colour(r, g, b, a)
        End Sub

        Public Sub SetEmissive(ByVal material As Integer, ByVal r As Single, ByVal g As Single, ByVal b As Single, ByVal a As Single)
            Find(material).Emissive = Colour(r, g, b, a)
        End Sub

        Public Sub SetAmbient(ByVal material As Integer, ByVal r As Single, ByVal g As Single, ByVal b As Single, ByVal a As Single)
            Find(material).Ambient = Colour(r, g, b, a)
        End Sub

        Public Sub SetSpecular(ByVal material As Integer, ByVal r As Single, ByVal g As Single, ByVal b As Single, Optional ByVal a As Single = 1)
            Find(material).Specular = Colour(r, g, b, a)
        End Sub

        Public Sub SetPower(ByVal material As Integer, ByVal power As Single)
            Find(material).Power = power
        End Sub

        Public Sub SetOpacity(ByVal material As Integer, ByVal opacity As Single)
            Find(material).Diffuse.a = opacity
        End Sub

        Public Function GetDiffuse(ByVal material As Integer) As TV_COLOR
            Return Find(material).Diffuse
        End Function

        Public Function GetEmissive(ByVal material As Integer) As TV_COLOR
            Return Find(material).Emissive
        End Function

        Public Function GetOpacity(ByVal material As Integer) As Single
            Return Find(material).Diffuse.a
        End Function
    End Class

    ''' <summary>Each emitter's settings, kept by id; nothing is drawn.</summary>
    Public Class TVParticleSystem
        Friend Class Emitter
            Public Type As CONST_TV_EMITTERTYPE
            Public MaxParticles, Texture As Integer
            Public Width, Height, Power, LifeTime, Speed, Radius As Single
            Public Position, Direction, Randomness, Gravity As TV_3DVECTOR
            Public Looping, UseDirection, UseGravity As Boolean
            Public Shape As CONST_TV_EMITTERSHAPE
            Public KeyFrames() As TV_PARTICLE_KEYFRAME
            Public KeyFrameFlags As Integer
            Public AttachType As CONST_TV_NODETYPE
            Public AttachIndex, AttachBone As Integer
        End Class
        Friend ReadOnly Emitters As New Dictionary(Of Integer, Emitter)
        Private nextId As Integer = 1

        Public Function CreateEmitter(ByVal type As CONST_TV_EMITTERTYPE, ByVal maxParticles As Integer) As Integer
            Emitters(nextId) = New Emitter With {.Type = type, .MaxParticles = maxParticles}
            nextId += 1
            Return nextId - 1
        End Function

        Public Sub DestroyEmitter(ByVal emitter As Integer)
            Emitters.Remove(emitter)
        End Sub

        Private Function Find(ByVal id As Integer) As Emitter
            If Emitters.ContainsKey(id) Then Return Emitters(id)
            Return New Emitter
        End Function

        Public Sub SetBillboard(ByVal emitter As Integer, ByVal texture As Integer, ByVal width As Single, ByVal height As Single)
            With Find(emitter)
                .Texture = texture : .Width = width : .Height = height
            End With
        End Sub

        Public Sub SetEmitterPosition(ByVal emitter As Integer, ByVal position As TV_3DVECTOR)
            Find(emitter).Position = position
        End Sub

        Public Sub SetEmitterDirection(ByVal emitter As Integer, ByVal enable As Boolean, ByVal direction As TV_3DVECTOR, ByVal randomness As TV_3DVECTOR)
            With Find(emitter)
                .UseDirection = enable : .Direction = direction : .Randomness = randomness
            End With
        End Sub

        Public Sub SetEmitterPower(ByVal emitter As Integer, ByVal power As Single, ByVal lifeTime As Single)
            With Find(emitter)
                .Power = power : .LifeTime = lifeTime
            End With
        End Sub

        Public Sub SetEmitterSpeed(ByVal emitter As Integer, ByVal speed As Single)
            Find(emitter).Speed = speed
        End Sub

        Public Sub SetEmitterLooping(ByVal emitter As Integer, ByVal looping As Boolean)
            Find(emitter).Looping = looping
        End Sub

        Public Sub SetEmitterShape(ByVal emitter As Integer, ByVal shape As CONST_TV_EMITTERSHAPE)
            Find(emitter).Shape = shape
        End Sub

        Public Sub SetEmitterSphereRadius(ByVal emitter As Integer, ByVal radius As Single)
            Find(emitter).Radius = radius
        End Sub

        Public Sub SetEmitterGravity(ByVal emitter As Integer, ByVal enable As Boolean, ByVal gravity As TV_3DVECTOR)
            With Find(emitter)
                .UseGravity = enable : .Gravity = gravity
            End With
        End Sub

        Public Sub SetParticleKeyFrames(ByVal emitter As Integer, ByVal flags As Integer, ByVal count As Integer, ByVal frames() As TV_PARTICLE_KEYFRAME)
            With Find(emitter)
                .KeyFrameFlags = flags
                .KeyFrames = New TV_PARTICLE_KEYFRAME(count - 1) {}
                Array.Copy(frames, .KeyFrames, Math.Min(count, frames.Length))
            End With
        End Sub

        Public Sub AttachTo(ByVal emitter As Integer, ByVal type As CONST_TV_NODETYPE, ByVal index As Integer, ByVal bone As Integer, Optional ByVal keepWorld As Boolean = False)
            With Find(emitter)
                .AttachType = type : .AttachIndex = index : .AttachBone = bone
            End With
        End Sub

        Public Sub Update()
        End Sub
        Public Sub Render()
        End Sub
    End Class

    ''' <summary>
    ''' The real mouse and keyboard, read through Windows Forms: the pointer in client pixels of
    ''' the engine's window, the buttons held, the wheel position and the keys held.
    ''' </summary>
    Public Class TVInputEngine
        Private Class Listener
            Implements IMessageFilter
            Public ReadOnly Held As New HashSet(Of Keys)
            Public Wheel As Integer

            Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
                Select Case m.Msg
                    Case &H100, &H104
                        Held.Add(CType(CInt(m.WParam.ToInt64() And &HFFFF), Keys))
                    Case &H101, &H105
                        Held.Remove(CType(CInt(m.WParam.ToInt64() And &HFFFF), Keys))
                    Case &H20A
                        Dim d As Integer = CInt((m.WParam.ToInt64() >> 16) And &HFFFF)
                        If d > 32767 Then d -= 65536
                        Wheel += d
                End Select
                Return False
            End Function
        End Class
        Private Shared listen As Listener
        Private lastPointer As Drawing.Point = Control.MousePosition

        Public Sub Initialize(Optional ByVal keyboard As Boolean = True, Optional ByVal mouse As Boolean = True)
            If listen Is Nothing Then
                listen = New Listener
                Application.AddMessageFilter(listen)
            End If
        End Sub

        ''' <summary>
        ''' The body is empty, so the sensitivity has no effect on the movement GetMouseState
        ''' reports.
        ''' </summary>
        Public Sub SetMouseSensitivity(ByVal sensitivity As Single)
        End Sub

        Public Sub GetAbsMouseState(ByRef x As Integer, ByRef y As Integer, Optional ByRef button1 As Boolean = False, Optional ByRef button2 As Boolean = False, Optional ByRef button3 As Boolean = False, Optional ByRef button4 As Boolean = False, Optional ByRef wheel As Integer = 0)
            Dim p As Drawing.Point = Control.MousePosition
            If World.Window IsNot Nothing Then p = World.Window.PointToClient(p)
            x = p.X : y = p.Y
            Dim b As MouseButtons = Control.MouseButtons
            button1 = (b And MouseButtons.Left) <> 0
            button2 = (b And MouseButtons.Right) <> 0
            button3 = (b And MouseButtons.Middle) <> 0
            button4 = (b And MouseButtons.XButton1) <> 0
            If listen IsNot Nothing Then wheel = listen.Wheel
        End Sub

        ''' <summary>The pointer's movement since the last call.</summary>
        Public Sub GetMouseState(ByRef dx As Integer, ByRef dy As Integer)
            Dim p As Drawing.Point = Control.MousePosition
            dx = p.X - lastPointer.X : dy = p.Y - lastPointer.Y
            lastPointer = p
        End Sub

        ''' <summary>
        ''' Only the six keys below are recognised and any other key gives False, whereas the engine
        ''' reports the state of every key it defines.
        ''' </summary>
        Public Function IsKeyPressed(ByVal key As CONST_TV_KEY) As Boolean
            Dim held As HashSet(Of Keys) = If(listen Is Nothing, New HashSet(Of Keys), listen.Held)
            Select Case key
                Case CONST_TV_KEY.TV_KEY_LEFTSHIFT
                    Return (Control.ModifierKeys And Keys.Shift) <> 0 Or held.Contains(Keys.ShiftKey) Or held.Contains(Keys.LShiftKey)
                Case CONST_TV_KEY.TV_KEY_LEFTCONTROL
                    Return (Control.ModifierKeys And Keys.Control) <> 0 Or held.Contains(Keys.ControlKey) Or held.Contains(Keys.LControlKey)
                Case CONST_TV_KEY.TV_KEY_DELETE
                    Return held.Contains(Keys.Delete)
                Case CONST_TV_KEY.TV_KEY_HOME
                    Return held.Contains(Keys.Home)
                Case CONST_TV_KEY.TV_KEY_END
                    Return held.Contains(Keys.End)
                Case CONST_TV_KEY.TV_KEY_F1
                    Return held.Contains(Keys.F1)
            End Select
            Return False
        End Function
    End Class
End Namespace
