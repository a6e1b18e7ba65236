' Small helpers over TV3D types: colour conversion, reading one vertex into a structure, and
' removing a character from a string.
Imports MTV3D65

Public Module meh
    Public Structure Vertex_Props
        Public Pos As TV_3DVECTOR
        Public Norm As TV_3DVECTOR
        Public TexCo1 As TV_2DVECTOR
        Public TexCo2 As TV_2DVECTOR
        Public Color As Integer
    End Structure

    ''' <summary>
    ''' TV colour parts run 0 to 1 and are scaled to 0 to 255, so 0.5 gives 127.5, rounded to 128.
    ''' Parts outside 0 to 1 fall outside FromArgb's range and make it throw.
    ''' </summary>
    Public Function TVColToSysCol(ByVal TVCol As TV_COLOR) As System.Drawing.Color
        Return System.Drawing.Color.FromArgb(TVCol.a * 255, TVCol.r * 255, TVCol.g * 255, TVCol.b * 255)
    End Function

    Public Function GetVertexInfoEx(ByVal Mesh As TVMesh, ByVal Num As Integer) As Vertex_Props
        ' GetVertex writes each value straight into the returned structure's fields.
        Mesh.GetVertex(Num, GetVertexInfoEx.Pos.x, GetVertexInfoEx.Pos.y, GetVertexInfoEx.Pos.z, GetVertexInfoEx.Norm.x, GetVertexInfoEx.Norm.y, GetVertexInfoEx.Norm.z, GetVertexInfoEx.TexCo1.x, GetVertexInfoEx.TexCo1.y, GetVertexInfoEx.TexCo2.x, GetVertexInfoEx.TexCo2.y, GetVertexInfoEx.Color)
    End Function

    ''' <summary>
    ''' Only the first character of Character counts, and every occurrence is removed:
    ''' StripString("a-b-c", "-x") gives "abc".
    ''' </summary>
    Function StripString(ByVal InputString As String, ByVal Character As String) As String
        Dim InstrValue As Integer
        Dim FirstChar As String

        StripString = InputString
        FirstChar = Left$(Character, 1)
        InstrValue = InStr(1, StripString, FirstChar)
        Do While InstrValue <> 0
            StripString = Mid$(StripString, 1, InstrValue - 1) & Mid$(StripString, InstrValue + 1)
            InstrValue = InStr(1, StripString, FirstChar)
        Loop
    End Function


End Module
