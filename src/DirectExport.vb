Imports MTV3D65
Imports System.IO

''' <summary>
''' Writes meshes to a DirectX .X file in its text form: one Mesh per mesh index, its vertices
''' placed in the world by the mesh's scale, rotation and position, then its triangles.
''' </summary>
Public Class DirectExport
    ''' <summary>
    ''' Each requested index scans every part in Objects and writes each part whose mesh has that
    ''' index, so a repeated index writes the same mesh again.
    ''' </summary>
    Public Sub SaveMeshGroupToX(ByVal meshes() As Integer, ByVal filename As String, ByVal options As Integer)
        Dim x As New System.Text.StringBuilder
        ' Header of a DirectX text-format file with 32-bit floats.
        x.Append("xof 0303txt 0032" & vbCrLf)
        For Each index As Integer In meshes
            For Each part As things In monsterstuff.Objects.Values
                If part.mesh IsNot Nothing AndAlso part.mesh.GetIndex = index Then
                    WriteMesh(x, part.mesh, "part" & part.index)
                End If
            Next
        Next
        File.WriteAllText(filename, x.ToString)
    End Sub

    Private Sub WriteMesh(ByVal x As System.Text.StringBuilder, ByVal mesh As TVMesh, ByVal name As String)
        Dim rot As New TV_3DMATRIX
        TVcore.tvMath.TVMatrixRotationQuaternion(rot, mesh.GetQuaternion)
        Dim pos As TV_3DVECTOR = mesh.GetPosition
        Dim sca As TV_3DVECTOR = mesh.GetScale
        Dim count As Integer = mesh.GetVertexCount
        x.Append("Mesh " & name & " {" & vbCrLf & count & ";" & vbCrLf)
        For i As Integer = 0 To count - 1
            Dim p As TV_3DVECTOR = GetVertexInfoEx(mesh, i).Pos
            p = New TV_3DVECTOR(p.x * sca.x, p.y * sca.y, p.z * sca.z)
            ' Each vertex is scaled, then multiplied as a row vector by the rotation matrix, then
            ' moved by the position. For example, (1,0,0) with scale (2,1,1), no rotation and
            ' position (0,5,0) becomes (2,5,0).
            p = New TV_3DVECTOR(p.x * rot.m11 + p.y * rot.m21 + p.z * rot.m31 + pos.x, p.x * rot.m12 + p.y * rot.m22 + p.z * rot.m32 + pos.y, p.x * rot.m13 + p.y * rot.m23 + p.z * rot.m33 + pos.z)
            ' Items are separated by commas and the last one ends with ";;", as the .X list syntax
            ' needs.
            x.Append(Num(p.x) & ";" & Num(p.y) & ";" & Num(p.z) & ";" & If(i = count - 1, ";", ",") & vbCrLf)
        Next
        Dim tris As Integer = mesh.GetTriangleCount
        x.Append(tris & ";" & vbCrLf)
        For t As Integer = 0 To tris - 1
            Dim a, b, c As Integer
            mesh.GetTriangleInfo(t, a, b, c)
            x.Append("3;" & a & "," & b & "," & c & ";" & If(t = tris - 1, ";", ",") & vbCrLf)
        Next
        x.Append("}" & vbCrLf)
    End Sub

    Private Function Num(ByVal v As Single) As String
        ' Invariant culture keeps a dot as the decimal mark whatever the user's locale.
        Return v.ToString("0.000000", Globalization.CultureInfo.InvariantCulture)
    End Function
End Class
