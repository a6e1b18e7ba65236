' Keeps a tree of transform nodes, each with a local position, rotation and scale relative to its
' parent and a cached world position and rotation. A hidden unit box mesh is used only for
' arithmetic: the setters place it at the parent's world pose, move it by the local offset and
' read back the world result. After a position or rotation change, each child is told to Update,
' which rebuilds its world values from its own local ones, so the change passes down the whole
' subtree.
Imports MTV3D65

Public Class Cog

    Public Connected
    Public Parent As Cog
    Public Children As New List(Of Cog)

    Private Posi, Sca As TV_3DVECTOR
    Private Quat As TV_3DQUATERNION
    Private Helper As TVMesh

    Public GlobalPosition As TV_3DVECTOR
    Public GlobalQuaternion As TV_3DQUATERNION


    Public Sub New()
        Helper = TVcore.Scene.CreateMeshBuilder()
        Helper.CreateBox(1, 1, 1)
        Helper.Enable(False)
        ' w = 1 makes the starting rotation the identity, and the scale starts at 1.
        Quat.w = 1
        Sca = New TV_3DVECTOR(1, 1, 1)
    End Sub

    Public Sub ConnectTo(ByVal pcog As Cog)

        Connected = True
        Parent = pcog
        pcog.Children.Add(Me)
        '' position relative to parent, turned back by the parent's rotation
        Dim offset As TV_3DVECTOR = TVcore.tvMath.VSubtract(GlobalPosition, pcog.GlobalPosition)
        Dim unturn As TV_3DQUATERNION
        TVcore.tvMath.TVQuaternionInverse(unturn, pcog.GlobalQuaternion)
        ' Turning the helper by the inverse of the parent's rotation re-expresses the world offset
        ' along the parent's axes; the Position setter below turns it back, so the part keeps its
        ' world place.
        Helper.SetQuaternion(unturn)
        Helper.SetPosition(0, 0, 0)
        Helper.MoveRelative(offset.z, offset.y, offset.x)
        Position = Helper.GetPosition

    End Sub

    Public Sub Disconnect()
        If Connected Then
            Parent.Children.Remove(Me)
            Parent = Nothing
            Connected = False
            ' Unparented, the local values are the global ones, so the part stays where it is.
            Posi = GlobalPosition : Quat = GlobalQuaternion
        End If
    End Sub

    Public Property Position() As TV_3DVECTOR
        Set(ByVal value As TV_3DVECTOR)
            ''calculate global position

            Posi = value

            Dim pq As TV_3DQUATERNION = TVcore.globals.Quaternion(0, 0, 0, 1)
            Dim pp As TV_3DVECTOR
            If Connected Then
                pp = Parent.GlobalPosition
                pq = Parent.GlobalQuaternion
            End If

            Helper.SetQuaternion(pq)
            Helper.SetPosition(pp.x, pp.y, pp.z)

            Helper.Update()

            ' The local offset is applied along the parent's axes, with components passed in z, y,
            ' x order as in ConnectTo and Move.
            Helper.MoveRelative(value.z, value.y, value.x)

            GlobalPosition = Helper.GetPosition
            UpdateChildren()
        End Set
        Get
            Return Posi
        End Get
    End Property

    Public Property Scale() As TV_3DVECTOR
        Set(ByVal value As TV_3DVECTOR)
            Sca = value
            Helper.SetScale(Sca.x, Sca.y, Sca.z)
        End Set
        Get
            Return Sca
        End Get
    End Property

    Public Property Quaternion() As TV_3DQUATERNION
        Set(ByVal value As TV_3DQUATERNION)

            TVcore.tvMath.TVQuaternionNormalize(value, value)

            Quat = value

            If Connected Then
                ' World rotation is the normalized local rotation combined with the parent's world
                ' rotation; an unconnected cog's world rotation equals its local one.
                TVcore.tvMath.TVQuaternionMultiply(value, value, Parent.GlobalQuaternion)
            End If
            GlobalQuaternion = value
            Helper.SetQuaternion(value)
            UpdateChildren()
        End Set
        Get
            Return Quat
        End Get
    End Property

    Public Sub Move(ByVal v As TV_3DVECTOR)
        Dim tpos As TV_3DVECTOR = Position
        ' Starting from the local position and rotation makes v act along the cog's own axes; the
        ' result becomes the new local position.
        Helper.SetPosition(tpos.x, tpos.y, tpos.z)
        Helper.SetQuaternion(Quaternion)
        Helper.MoveRelative(v.z, v.y, v.x)

        Position = Helper.GetPosition

        UpdateChildren()
    End Sub

    Public Sub Update()
        ' Called from the parent's UpdateChildren; re-running the setters rebuilds world values
        ' from the parent's current ones and passes them on to this cog's children.
        Position = Posi
        Quaternion = Quat
        Scale = Sca
    End Sub

    Private Sub UpdateChildren()
        For Each child As Cog In Children
            child.Update()
        Next
    End Sub
End Class
