' Stand-in for the MTV3D65 3D engine, which is closed, Windows-only and served by no registry.
' This file: the objects of a scene (meshes, actors, nodes, cameras) with real transforms,
' attachment, bones and box shapes. Nothing is drawn.
Imports System.Collections.Generic
Imports System.IO
Imports M = MTV3D65.TVMathLibrary

Namespace MTV3D65
    ''' <summary>The engine's object tables, its window, its views and its search folder.</summary>
    Friend Module World
        Friend Meshes As New Dictionary(Of Integer, TVMesh)
        Friend Actors As New Dictionary(Of Integer, TVActor)
        Friend Nodes As New Dictionary(Of Integer, TVNode)
        Friend NextIndex As Integer = 1
        Friend Window As System.Windows.Forms.Control
        Friend MainViewport As New TVViewport
        Friend DefaultCamera As TVCamera
        Friend SceneFov As Single = 60
        Friend BackColor As Integer = -8355712
        Friend SearchDirectory As String = ""

        Friend Function Find(ByVal type As CONST_TV_NODETYPE, ByVal index As Integer) As TVTransformable
            Select Case type
                Case CONST_TV_NODETYPE.TV_NODETYPE_MESH
                    If Meshes.ContainsKey(index) Then Return Meshes(index)
                Case CONST_TV_NODETYPE.TV_NODETYPE_ACTOR
                    If Actors.ContainsKey(index) Then Return Actors(index)
                Case CONST_TV_NODETYPE.TV_NODETYPE_NODE
                    If Nodes.ContainsKey(index) Then Return Nodes(index)
            End Select
            Return Nothing
        End Function

        ''' <summary>A file path as this machine takes it: backslashes turned, and a relative path
        ''' looked up in the search folder.</summary>
        Friend Function LocalPath(ByVal file As String) As String
            If file Is Nothing Then Return ""
            file = file.Replace("\"c, Path.DirectorySeparatorChar)
            If Not Path.IsPathRooted(file) And SearchDirectory <> "" Then file = Path.Combine(SearchDirectory.Replace("\"c, Path.DirectorySeparatorChar), file)
            Return file
        End Function
    End Module

    ''' <summary>
    ''' A shape as a box in the object's own space. Placeholder part files (.tva, .tvm) are text,
    ''' a record a line, '#' starting a comment:
    '''   box minx miny minz maxx maxy maxz
    '''   bone NAME PARENT offx offy offz    (in order from bone 0, the root, whose parent is -1;
    '''                                       the offset is from the parent bone)
    ''' </summary>
    Friend Class Shape
        Friend Min, Max As TV_3DVECTOR
        Friend HasBox As Boolean
        Friend BoneNames As New List(Of String)
        Friend BoneParents As New List(Of Integer)
        Friend BoneOffsets As New List(Of TV_3DVECTOR)

        Friend Sub SetBox(ByVal a As TV_3DVECTOR, ByVal b As TV_3DVECTOR)
            Min = New TV_3DVECTOR(Math.Min(a.x, b.x), Math.Min(a.y, b.y), Math.Min(a.z, b.z))
            Max = New TV_3DVECTOR(Math.Max(a.x, b.x), Math.Max(a.y, b.y), Math.Max(a.z, b.z))
            HasBox = True
        End Sub

        Friend Function Load(ByVal file As String) As Boolean
            file = World.LocalPath(file)
            If Not System.IO.File.Exists(file) Then Return False
            Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
            For Each line As String In System.IO.File.ReadAllLines(file)
                Dim f() As String = line.Trim().Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                If f.Length = 0 OrElse f(0).StartsWith("#") Then Continue For
                If f(0) = "box" And f.Length >= 7 Then
                    SetBox(New TV_3DVECTOR(Single.Parse(f(1), inv), Single.Parse(f(2), inv), Single.Parse(f(3), inv)), New TV_3DVECTOR(Single.Parse(f(4), inv), Single.Parse(f(5), inv), Single.Parse(f(6), inv)))
                ElseIf f(0) = "bone" And f.Length >= 6 Then
                    BoneNames.Add(f(1))
                    BoneParents.Add(Integer.Parse(f(2), inv))
                    BoneOffsets.Add(New TV_3DVECTOR(Single.Parse(f(3), inv), Single.Parse(f(4), inv), Single.Parse(f(5), inv)))
                End If
            Next
            Return True
        End Function

        Friend Function Copy() As Shape
            Dim s As Shape = DirectCast(MemberwiseClone(), Shape)
            s.BoneNames = New List(Of String)(BoneNames)
            s.BoneParents = New List(Of Integer)(BoneParents)
            s.BoneOffsets = New List(Of TV_3DVECTOR)(BoneOffsets)
            Return s
        End Function

        Friend ReadOnly Property VertexCount As Integer
            Get
                Return If(HasBox, 24, 0)
            End Get
        End Property

        Friend ReadOnly Property TriangleCount As Integer
            Get
                Return If(HasBox, 12, 0)
            End Get
        End Property

        ''' <summary>Four corners a face; faces -X, +X, -Y, +Y, -Z, +Z.</summary>
        Friend Sub Vertex(ByVal num As Integer, ByRef pos As TV_3DVECTOR, ByRef normal As TV_3DVECTOR, ByRef u As Single, ByRef v As Single)
            Dim face As Integer = num \ 4, corner As Integer = num Mod 4
            Dim ax As Integer = face \ 2
            Dim p(2), n(2) As Single
            p(ax) = If(face Mod 2 = 1, Axis(Max, ax), Axis(Min, ax))
            n(ax) = If(face Mod 2 = 1, 1, -1)
            Dim a1 As Integer = (ax + 1) Mod 3, a2 As Integer = (ax + 2) Mod 3
            p(a1) = If((corner And 1) = 1, Axis(Max, a1), Axis(Min, a1))
            p(a2) = If((corner And 2) = 2, Axis(Max, a2), Axis(Min, a2))
            pos = New TV_3DVECTOR(p(0), p(1), p(2))
            normal = New TV_3DVECTOR(n(0), n(1), n(2))
            u = corner And 1
            v = (corner >> 1) And 1
        End Sub

        Friend Sub Triangle(ByVal num As Integer, ByRef a As Integer, ByRef b As Integer, ByRef c As Integer)
            Dim face As Integer = num \ 2
            a = face * 4
            If num Mod 2 = 0 Then
                b = face * 4 + 1 : c = face * 4 + 3
            Else
                b = face * 4 + 3 : c = face * 4 + 2
            End If
        End Sub

        Friend Shared Function Axis(ByVal v As TV_3DVECTOR, ByVal i As Integer) As Single
            Return If(i = 0, v.x, If(i = 1, v.y, v.z))
        End Function

        ''' <summary>Where the ray o + t d (in the shape's space) first enters the box, and the face
        ''' it enters by; False when it misses or starts inside.</summary>
        Friend Function Intersect(ByVal o As TV_3DVECTOR, ByVal d As TV_3DVECTOR, ByRef t As Single, ByRef normal As TV_3DVECTOR) As Boolean
            If Not HasBox Then Return False
            Dim tNear As Double = Double.NegativeInfinity, tFar As Double = Double.PositiveInfinity
            Dim hitAxis As Integer = -1
            For i As Integer = 0 To 2
                Dim oi As Single = Axis(o, i), di As Single = Axis(d, i)
                Dim lo As Single = Axis(Min, i), hi As Single = Axis(Max, i)
                If di = 0 Then
                    If oi < lo Or oi > hi Then Return False
                Else
                    Dim t1 As Double = (lo - oi) / di, t2 As Double = (hi - oi) / di
                    If t1 > t2 Then
                        Dim s As Double = t1 : t1 = t2 : t2 = s
                    End If
                    If t1 > tNear Then tNear = t1 : hitAxis = i
                    If t2 < tFar Then tFar = t2
                End If
            Next
            If hitAxis < 0 Or tNear > tFar Or tNear < 0 Then Return False
            t = CSng(tNear)
            Dim n(2) As Single
            n(hitAxis) = If(Axis(d, hitAxis) > 0, -1, 1)
            normal = New TV_3DVECTOR(n(0), n(1), n(2))
            Return True
        End Function
    End Class

    ''' <summary>What meshes, actors, nodes and cameras share: a position, rotation and scale,
    ''' held relative to what the object is attached to.</summary>
    Public MustInherit Class TVTransformable
        Friend Pos As TV_3DVECTOR
        Friend Rot As New TV_3DQUATERNION(0, 0, 0, 1)
        Friend Scl As New TV_3DVECTOR(1, 1, 1)
        Friend Parent As TVTransformable
        Friend ParentBone As Integer = -1
        Friend Enabled As Boolean = True
        Friend Index As Integer
        Friend Material, Texture As Integer

        Friend Function LocalMatrix() As TV_3DMATRIX
            Return M.Compose(Scl, Rot, Pos)
        End Function

        Friend Function ParentMatrix() As TV_3DMATRIX
            If Parent Is Nothing Then Return M.Identity()
            Dim a As TVActor = TryCast(Parent, TVActor)
            If a IsNot Nothing AndAlso ParentBone >= 0 AndAlso ParentBone < a.Shape.BoneNames.Count Then Return a.BoneWorld(ParentBone)
            Return Parent.WorldMatrix()
        End Function

        Friend Function WorldMatrix() As TV_3DMATRIX
            Return M.Multiply(LocalMatrix(), ParentMatrix())
        End Function

        Public Function GetIndex() As Integer
            Return Index
        End Function

        Public Sub Enable(ByVal enable As Boolean)
            Enabled = enable
        End Sub

        Public Sub SetPosition(ByVal x As Single, ByVal y As Single, ByVal z As Single)
            Pos = New TV_3DVECTOR(x, y, z)
        End Sub

        Public Function GetPosition() As TV_3DVECTOR
            Return Pos
        End Function

        Public Sub SetQuaternion(ByVal q As TV_3DQUATERNION)
            Rot = M.Normalize(q)
        End Sub

        Public Function GetQuaternion() As TV_3DQUATERNION
            Return Rot
        End Function

        Public Sub SetRotation(ByVal x As Single, ByVal y As Single, ByVal z As Single)
            Rot = M.YawPitchRoll(y, x, z)
        End Sub

        Public Function GetRotation() As TV_3DVECTOR
            Return M.ToAngles(Rot)
        End Function

        Public Sub SetRotationMatrix(ByVal m As TV_3DMATRIX)
            Dim s, t As TV_3DVECTOR
            TVMathLibrary.Decompose(m, s, Rot, t)
        End Sub

        Public Sub SetScale(ByVal x As Single, ByVal y As Single, ByVal z As Single)
            Scl = New TV_3DVECTOR(x, y, z)
        End Sub

        Public Function GetScale() As TV_3DVECTOR
            Return Scl
        End Function

        Public Sub SetMatrix(ByVal m As TV_3DMATRIX)
            TVMathLibrary.Decompose(m, Scl, Rot, Pos)
        End Sub

        Public Function GetMatrix() As TV_3DMATRIX
            Return LocalMatrix()
        End Function

        ''' <summary>Moves along the object's own Z (front), Y (up) and X (right).</summary>
        Public Sub MoveRelative(ByVal front As Single, ByVal up As Single, ByVal right As Single)
            Dim d As TV_3DVECTOR = M.Rotate(Rot, New TV_3DVECTOR(right, up, front))
            Pos = New TV_3DVECTOR(Pos.x + d.x, Pos.y + d.y, Pos.z + d.z)
        End Sub

        Public Sub RotateX(ByVal angle As Single, Optional ByVal relative As Boolean = True)
            Rot = M.Normalize(M.Compose(M.AxisAngle(New TV_3DVECTOR(1, 0, 0), M.ToRadians(angle)), Rot))
        End Sub

        Public Sub RotateY(ByVal angle As Single, Optional ByVal relative As Boolean = True)
            Rot = M.Normalize(M.Compose(M.AxisAngle(New TV_3DVECTOR(0, 1, 0), M.ToRadians(angle)), Rot))
        End Sub

        Public Sub RotateZ(ByVal angle As Single, Optional ByVal relative As Boolean = True)
            Rot = M.Normalize(M.Compose(M.AxisAngle(New TV_3DVECTOR(0, 0, 1), M.ToRadians(angle)), Rot))
        End Sub

        ''' <summary>Turns the object's +Z toward a point in the world, its X level.</summary>
        Public Sub LookAtPoint(ByVal target As TV_3DVECTOR, Optional ByVal relative As Boolean = False)
            Dim d As TV_3DVECTOR = M.Subtract(target, GetWorldPosition(New TV_3DVECTOR(0, 0, 0)))
            Dim l As Single = M.Length(d)
            If l = 0 Then Return
            Dim world As TV_3DQUATERNION = M.YawPitchRoll(M.FromRadians(Math.Atan2(d.x, d.z)), M.FromRadians(-Math.Asin(Math.Max(-1, Math.Min(1, d.y / l)))), 0)
            If Parent IsNot Nothing Then
                Dim s, t As TV_3DVECTOR, pq As TV_3DQUATERNION
                TVMathLibrary.Decompose(ParentMatrix(), s, pq, t)
                world = M.Compose(world, New TV_3DQUATERNION(-pq.x, -pq.y, -pq.z, pq.w))
            End If
            Rot = M.Normalize(world)
        End Sub

        Public Function GetWorldPosition(ByVal v As TV_3DVECTOR) As TV_3DVECTOR
            Return M.TransformPoint(v, WorldMatrix())
        End Function

        Public Function GetAbsolutePosition() As TV_3DVECTOR
            Return GetWorldPosition(New TV_3DVECTOR(0, 0, 0))
        End Function

        ''' <summary>Hangs the object under a mesh, an actor's bone, a node, or nothing (NONE or
        ''' SCENE). With keepWorld it keeps its place in the world, and its pose becomes relative to
        ''' the parent; else its pose is taken as relative to the parent.</summary>
        Public Sub AttachTo(ByVal type As CONST_TV_NODETYPE, ByVal index As Integer, Optional ByVal bone As Integer = -1, Optional ByVal keepWorld As Boolean = False, Optional ByVal other As Boolean = False)
            Dim w As TV_3DMATRIX = WorldMatrix()
            Parent = World.Find(type, index)
            If Parent Is Me Then Parent = Nothing
            ParentBone = bone
            Dim inv As TV_3DMATRIX
            If keepWorld AndAlso M.Invert(ParentMatrix(), inv) Then TVMathLibrary.Decompose(M.Multiply(w, inv), Scl, Rot, Pos)
        End Sub

        Public Sub SetMaterial(ByVal material As Integer, Optional ByVal group As Integer = -1)
            Me.Material = material
        End Sub

        Public Sub SetTexture(ByVal texture As Integer, Optional ByVal group As Integer = -1)
            Me.Texture = texture
        End Sub

        Public Function GetTexture(Optional ByVal group As Integer = -1) As Integer
            Return Texture
        End Function

        Public Sub Update()
        End Sub
        ''' <summary>
        ''' Render draws nothing in this stub, unlike the engine, which draws the object.
        ''' </summary>
        Public Sub Render()
        End Sub
        Public Sub SetAlphaTest(ByVal enable As Boolean, Optional ByVal ref As Integer = 0, Optional ByVal write As Boolean = False)
        End Sub
        Public Sub SetBlendingMode(ByVal mode As CONST_TV_BLENDINGMODE)
        End Sub
        Public Sub SetCullMode(ByVal mode As CONST_TV_CULLING)
        End Sub
        Public Sub SetLightingMode(ByVal mode As CONST_TV_LIGHTINGMODE, Optional ByVal a As Integer = 0, Optional ByVal b As Integer = 0)
        End Sub
        Public Sub SetShader(ByVal shader As TVShader)
        End Sub
    End Class

    Public Class TVNode
        Inherits TVTransformable

        Public Sub New()
        End Sub

        Friend Sub New(ByVal register As Boolean)
            Index = World.NextIndex
            World.NextIndex += 1
            World.Nodes(Index) = Me
        End Sub
    End Class

    Public Class TVCamera
        Inherits TVTransformable
        Friend Fov As Single = 0

        ''' <summary>The first camera made this way is the one the main view shows.</summary>
        Public Sub New()
            If World.DefaultCamera Is Nothing Then World.DefaultCamera = Me
        End Sub

        Friend Sub New(ByVal own As Boolean)
        End Sub

        Public Sub SetLookAt(ByVal x As Single, ByVal y As Single, ByVal z As Single)
            LookAtPoint(New TV_3DVECTOR(x, y, z))
        End Sub

        Public Sub LookAtMesh(ByVal mesh As TVMesh)
            LookAtPoint(mesh.GetAbsolutePosition())
        End Sub

        Public Sub SetViewFrustum(ByVal fov As Single, ByVal farPlane As Single, Optional ByVal nearPlane As Single = 1)
            Fov = fov
        End Sub
    End Class

    Public Class TVMesh
        Inherits TVTransformable
        Friend Shape As New Shape
        Friend MeshName As String

        Friend Sub New(ByVal name As String)
            MeshName = name
            Index = World.NextIndex
            World.NextIndex += 1
            World.Meshes(Index) = Me
        End Sub

        Public Sub CreateBox(ByVal width As Single, ByVal height As Single, ByVal depth As Single)
            Shape.SetBox(New TV_3DVECTOR(-width / 2, -height / 2, -depth / 2), New TV_3DVECTOR(width / 2, height / 2, depth / 2))
        End Sub

        ''' <summary>
        ''' In this stub the sphere is only its bounding cube, reaching radius out on each axis, so
        ''' it reports the cube's 24 vertices and 12 triangles. Slices and stacks are ignored here,
        ''' unlike the engine, which builds sphere geometry from them.
        ''' </summary>
        Public Sub CreateSphere(ByVal radius As Single, Optional ByVal slices As Integer = 10, Optional ByVal stacks As Integer = 10)
            Shape.SetBox(New TV_3DVECTOR(-radius, -radius, -radius), New TV_3DVECTOR(radius, radius, radius))
        End Sub

        ''' <summary>A flat grid between two corners at an altitude.</summary>
        Public Sub AddFloorGrid(ByVal texture As Integer, ByVal x1 As Single, ByVal z1 As Single, ByVal x2 As Single, ByVal z2 As Single, Optional ByVal cellsX As Integer = 1, Optional ByVal cellsZ As Integer = 1, Optional ByVal altitude As Single = 0, Optional ByVal tileU As Single = 1, Optional ByVal tileV As Single = 1)
            Shape.SetBox(New TV_3DVECTOR(x1, altitude, z1), New TV_3DVECTOR(x2, altitude, z2))
            Me.Texture = texture
        End Sub

        Public Function LoadTVM(ByVal file As String, Optional ByVal other1 As Boolean = False, Optional ByVal other2 As Boolean = False) As Boolean
            Return Shape.Load(file)
        End Function

        Public Function Duplicate(Optional ByVal name As String = "") As TVMesh
            Dim d As New TVMesh(name)
            d.Shape = Shape.Copy()
            d.Pos = Pos : d.Rot = Rot : d.Scl = Scl
            d.Material = Material : d.Texture = Texture
            Return d
        End Function

        Public Sub Destroy()
            World.Meshes.Remove(Index)
        End Sub

        Public Function GetMeshName() As String
            Return MeshName
        End Function

        Public Sub SetMeshName(ByVal name As String)
            MeshName = name
        End Sub

        Public Function GetVertexCount() As Integer
            Return Shape.VertexCount
        End Function

        Public Function GetTriangleCount() As Integer
            Return Shape.TriangleCount
        End Function

        ''' <summary>A vertex of the shape, in the mesh's own space.</summary>
        Public Sub GetVertex(ByVal num As Integer, ByRef x As Single, ByRef y As Single, ByRef z As Single, ByRef nx As Single, ByRef ny As Single, ByRef nz As Single, ByRef tu1 As Single, ByRef tv1 As Single, ByRef tu2 As Single, ByRef tv2 As Single, ByRef color As Integer)
            Dim p, n As TV_3DVECTOR
            Shape.Vertex(num, p, n, tu1, tv1)
            x = p.x : y = p.y : z = p.z
            nx = n.x : ny = n.y : nz = n.z
            tu2 = tu1 : tv2 = tv1
            color = -1
        End Sub

        Public Sub GetTriangleInfo(ByVal num As Integer, ByRef vertex1 As Integer, ByRef vertex2 As Integer, ByRef vertex3 As Integer)
            Shape.Triangle(num, vertex1, vertex2, vertex3)
        End Sub

        Public Sub ComputeNormalsEx(Optional ByVal smooth As Boolean = False)
        End Sub
        Public Sub WeldVertices()
        End Sub
        Public Sub SetAlphaToCoverage(ByVal enable As Boolean)
        End Sub
        Public Sub SetAttachMode(ByVal enable As Boolean, Optional ByVal other As Boolean = False)
        End Sub
        Public Sub SetOverlay(ByVal enable As Boolean)
        End Sub
        Public Sub SetTextureClamping(ByVal enable As Boolean)
        End Sub
    End Class

    ''' <summary>A skinned part: a box shape and a skeleton whose bones take translation, rotation
    ''' and scale on top of their rest offsets. Bone 0 is the root.</summary>
    Public Class TVActor
        Inherits TVTransformable
        Friend Shape As New Shape
        Friend ActorName As String
        Friend BoneTrans As New List(Of TV_3DVECTOR)
        Friend BoneRot As New List(Of TV_3DQUATERNION)
        Friend BoneScl As New List(Of TV_3DVECTOR)

        Friend Sub New(ByVal name As String)
            ActorName = name
            Index = World.NextIndex
            World.NextIndex += 1
            World.Actors(Index) = Me
        End Sub

        Public Function LoadTVA(ByVal file As String) As Boolean
            Shape = New Shape
            Dim ok As Boolean = Shape.Load(file)
            BoneTrans.Clear() : BoneRot.Clear() : BoneScl.Clear()
            For i As Integer = 0 To Shape.BoneNames.Count - 1
                BoneTrans.Add(New TV_3DVECTOR(0, 0, 0))
                BoneRot.Add(New TV_3DQUATERNION(0, 0, 0, 1))
                BoneScl.Add(New TV_3DVECTOR(1, 1, 1))
            Next
            Return ok
        End Function

        ''' <summary>No .X reader: the placeholder parts are the stand-in's own text files.</summary>
        Public Function LoadXFile(ByVal file As String) As Boolean
            Return False
        End Function

        Public Function SaveTVA(ByVal file As String) As Boolean
            Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
            Dim lines As New List(Of String) From {"# Placeholder for the engine stand-in, in its own small text format."}
            If Shape.HasBox Then lines.Add(String.Format(inv, "box {0} {1} {2} {3} {4} {5}", Shape.Min.x, Shape.Min.y, Shape.Min.z, Shape.Max.x, Shape.Max.y, Shape.Max.z))
            For i As Integer = 0 To Shape.BoneNames.Count - 1
                Dim o As TV_3DVECTOR = Shape.BoneOffsets(i)
                lines.Add(String.Format(inv, "bone {0} {1} {2} {3} {4}", Shape.BoneNames(i), Shape.BoneParents(i), o.x, o.y, o.z))
            Next
            System.IO.File.WriteAllLines(World.LocalPath(file), lines)
            Return True
        End Function

        Public Function Duplicate(Optional ByVal name As String = "") As TVActor
            Dim d As New TVActor(name)
            d.Shape = Shape.Copy()
            d.BoneTrans.AddRange(BoneTrans) : d.BoneRot.AddRange(BoneRot) : d.BoneScl.AddRange(BoneScl)
            d.Pos = Pos : d.Rot = Rot : d.Scl = Scl
            d.Material = Material : d.Texture = Texture
            Return d
        End Function

        Public Sub Destroy()
            World.Actors.Remove(Index)
        End Sub

        Public Function GetName() As String
            Return ActorName
        End Function

        Friend Function ValidBone(ByVal bone As Integer) As Boolean
            Return bone >= 0 And bone < Shape.BoneNames.Count
        End Function

        Friend Function BoneModel(ByVal bone As Integer) As TV_3DMATRIX
            If Not ValidBone(bone) Then Return M.Identity()
            Dim o As TV_3DVECTOR = Shape.BoneOffsets(bone), t As TV_3DVECTOR = BoneTrans(bone)
            Dim local As TV_3DMATRIX = M.Compose(BoneScl(bone), BoneRot(bone), New TV_3DVECTOR(o.x + t.x, o.y + t.y, o.z + t.z))
            Dim p As Integer = Shape.BoneParents(bone)
            If p >= 0 And p <> bone Then Return M.Multiply(local, BoneModel(p))
            Return local
        End Function

        Friend Function BoneWorld(ByVal bone As Integer) As TV_3DMATRIX
            Return M.Multiply(BoneModel(bone), WorldMatrix())
        End Function

        Public Function GetBoneCount() As Integer
            Return Shape.BoneNames.Count
        End Function

        Public Function GetBoneName(ByVal bone As Integer) As String
            Return If(ValidBone(bone), Shape.BoneNames(bone), "")
        End Function

        Public Function GetBoneID(ByVal name As String) As Integer
            Return Shape.BoneNames.IndexOf(name)
        End Function

        Public Function GetBoneParent(ByVal bone As Integer) As Integer
            Return If(ValidBone(bone), Shape.BoneParents(bone), -1)
        End Function

        ''' <summary>The bone's matrix in the actor's own space, or in the world.</summary>
        Public Function GetBoneMatrix(ByVal bone As Integer, Optional ByVal worldSpace As Boolean = False) As TV_3DMATRIX
            Return If(worldSpace, BoneWorld(bone), BoneModel(bone))
        End Function

        Public Function GetBonePosition(ByVal bone As Integer, Optional ByVal other As Boolean = False) As TV_3DVECTOR
            Return M.TransformPoint(New TV_3DVECTOR(0, 0, 0), BoneWorld(bone))
        End Function

        ''' <summary>With relative, the translation is added to the bone's rest offset; else it
        ''' replaces it.</summary>
        Public Sub SetBoneTranslation(ByVal bone As Integer, ByVal x As Single, ByVal y As Single, ByVal z As Single, Optional ByVal relative As Boolean = True)
            If Not ValidBone(bone) Then Return
            Dim o As TV_3DVECTOR = Shape.BoneOffsets(bone)
            BoneTrans(bone) = If(relative, New TV_3DVECTOR(x, y, z), New TV_3DVECTOR(x - o.x, y - o.y, z - o.z))
        End Sub

        Public Sub SetBoneRotationMatrix(ByVal bone As Integer, ByVal m As TV_3DMATRIX, Optional ByVal relative As Boolean = True)
            If Not ValidBone(bone) Then Return
            Dim s, t As TV_3DVECTOR, q As TV_3DQUATERNION
            TVMathLibrary.Decompose(m, s, q, t)
            BoneRot(bone) = q
        End Sub

        Public Sub SetBoneScale(ByVal bone As Integer, ByVal x As Single, ByVal y As Single, ByVal z As Single)
            If ValidBone(bone) Then BoneScl(bone) = New TV_3DVECTOR(x, y, z)
        End Sub

        ''' <summary>The box around the actor's shape, in the world (or in its own space).</summary>
        Public Sub GetBoundingBox(ByRef min As TV_3DVECTOR, ByRef max As TV_3DVECTOR, Optional ByVal localSpace As Boolean = False)
            Dim w As TV_3DMATRIX = If(localSpace, M.Identity(), WorldMatrix())
            min = New TV_3DVECTOR(Single.MaxValue, Single.MaxValue, Single.MaxValue)
            max = New TV_3DVECTOR(Single.MinValue, Single.MinValue, Single.MinValue)
            If Not Shape.HasBox Then
                min = GetAbsolutePosition() : max = min
                Return
            End If
            For c As Integer = 0 To 7
                Dim p As New TV_3DVECTOR(If((c And 1) = 1, Shape.Max.x, Shape.Min.x), If((c And 2) = 2, Shape.Max.y, Shape.Min.y), If((c And 4) = 4, Shape.Max.z, Shape.Min.z))
                p = M.TransformPoint(p, w)
                min = New TV_3DVECTOR(Math.Min(min.x, p.x), Math.Min(min.y, p.y), Math.Min(min.z, p.z))
                max = New TV_3DVECTOR(Math.Max(max.x, p.x), Math.Max(max.y, p.y), Math.Max(max.z, p.z))
            Next
        End Sub

        Public Function GetTriangleCount() As Integer
            Return Shape.TriangleCount
        End Function

        ''' <summary>A new mesh of the actor's shape as it stands (its box in the world).</summary>
        Public Function GetDeformedMesh() As TVMesh
            Dim mesh As New TVMesh(ActorName)
            If Shape.HasBox Then
                Dim a, b As TV_3DVECTOR
                GetBoundingBox(a, b)
                mesh.Shape.SetBox(a, b)
            End If
            mesh.Material = Material : mesh.Texture = Texture
            Return mesh
        End Function

        Public Function GetMaterial(Optional ByVal group As Integer = -1) As Integer
            Return Material
        End Function

        Public Sub ForceMatrixUpdate()
        End Sub
        Public Sub SetActorMode(ByVal mode As CONST_TV_ACTORMODE)
        End Sub
        Public Sub ShowBoundingBox(ByVal show As Boolean)
        End Sub
    End Class
End Namespace
