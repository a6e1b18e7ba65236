' Stand-in for the MTV3D65 3D engine, which is closed, Windows-only and served by no registry.
' This file: the engine's structures, constants and math (vectors, quaternions, row-vector
' matrices as Direct3D uses them, angles in degrees once TV_ANGLE_DEGREE is set).
Imports System.Math

Namespace MTV3D65
    Public Structure TV_2DVECTOR
        Public x, y As Single
    End Structure

    Public Structure TV_3DVECTOR
        Public x, y, z As Single
        Public Sub New(ByVal x As Single, ByVal y As Single, ByVal z As Single)
            Me.x = x : Me.y = y : Me.z = z
        End Sub
    End Structure

    Public Structure TV_3DQUATERNION
        Public x, y, z, w As Single
        Public Sub New(ByVal x As Single, ByVal y As Single, ByVal z As Single, ByVal w As Single)
            Me.x = x : Me.y = y : Me.z = z : Me.w = w
        End Sub
    End Structure

    Public Structure TV_3DMATRIX
        Public m11, m12, m13, m14, m21, m22, m23, m24, m31, m32, m33, m34, m41, m42, m43, m44 As Single
    End Structure

    Public Structure TV_COLOR
        Public r, g, b, a As Single
        Public Function GetIntColor() As Integer
            Return TVGlobals.Pack(r, g, b, a)
        End Function
    End Structure

    Public Structure TV_PARTICLE_KEYFRAME
        Public fKey As Single
        Public cColor As TV_COLOR
        Public fSize As TV_3DVECTOR
    End Structure

    Public Structure TV_TEXTURE
        Public Name As String
    End Structure

    Public Enum CONST_TV_ANGLE
        TV_ANGLE_RADIAN = 0
        TV_ANGLE_DEGREE = 1
    End Enum

    Public Enum CONST_TV_NODETYPE
        TV_NODETYPE_NONE = 0
        TV_NODETYPE_MESH = 1
        TV_NODETYPE_ACTOR = 2
        TV_NODETYPE_NODE = 3
        TV_NODETYPE_SCENE = 4
        TV_NODE_NONE = 0
        TV_NODE_MESH = 1
        TV_NODE_ACTOR = 2
    End Enum

    Public Enum CONST_TV_OBJECT_TYPE
        TV_OBJECT_NONE = 0
        TV_OBJECT_MESH = 1
        TV_OBJECT_ACTOR = 8
    End Enum

    ' DirectInput scan codes.
    Public Enum CONST_TV_KEY
        ''' <summary>
        ''' Only six keys are defined here, each with its DirectInput scan code; the engine's own
        ''' enum has a member for every key, so code that names any other key will not compile
        ''' against this stub.
        ''' </summary>
        TV_KEY_LEFTCONTROL = 29
        TV_KEY_LEFTSHIFT = 42
        TV_KEY_F1 = 59
        TV_KEY_HOME = 199
        TV_KEY_END = 207
        TV_KEY_DELETE = 211
    End Enum

    Public Enum CONST_TV_ACTORMODE
        TV_ACTORMODE_CPU = 1
    End Enum
    Public Enum CONST_TV_BLENDINGMODE
        TV_BLEND_ALPHA = 1
    End Enum
    Public Enum CONST_TV_COLORKEY
        TV_COLORKEY_NO = 0
        TV_COLORKEY_USE_ALPHA_CHANNEL = 1
    End Enum
    Public Enum CONST_TV_CULLING
        TV_BACK_CULL = 1
        TV_DOUBLESIDED = 3
    End Enum
    Public Enum CONST_TV_DEPTHBUFFER
        TV_DEPTHBUFFER_AWARE = 1
    End Enum
    Public Enum CONST_TV_EMITTERSHAPE
        TV_EMITTERSHAPE_POINT = 0
        TV_EMITTERSHAPE_SPHERESURFACE = 2
    End Enum
    Public Enum CONST_TV_EMITTERTYPE
        TV_EMITTER_BILLBOARD = 1
    End Enum
    Public Enum CONST_TV_IMAGEFORMAT
        TV_IMAGE_PNG = 3
    End Enum
    Public Enum CONST_TV_LIGHTINGMODE
        TV_LIGHTING_NONE = 0
        TV_LIGHTING_MANAGED = 2
        TV_LIGHTMODE_WHITELIGHTING = 5
    End Enum
    Public Enum CONST_TV_MULTISAMPLE_TYPE
        TV_MULTISAMPLE_8_SAMPLES = 8
    End Enum
    Public Enum CONST_TV_RENDERSURFACEFORMAT
        TV_RENDERSURFACE_FORMAT_A8R8G8B8 = 1
    End Enum
    Public Enum CONST_TV_SHADEMODE
        TV_SHADE_GOURAUD = 2
    End Enum
    Public Enum CONST_TV_SHADERMODEL
        TV_SHADERMODEL_20 = 2
    End Enum
    Public Enum CONST_TV_TESTTYPE
        TV_TESTTYPE_ACCURATETESTING = 2
    End Enum
    Public Enum CONST_TV_TEXTUREFILTER
        TV_TEXTUREFILTER_ANISO = 3
    End Enum

    Public Class TVGlobals
        Public Function Vector3(ByVal x As Single, ByVal y As Single, ByVal z As Single) As TV_3DVECTOR
            Return New TV_3DVECTOR(x, y, z)
        End Function

        Public Function Quaternion(ByVal x As Single, ByVal y As Single, ByVal z As Single, ByVal w As Single) As TV_3DQUATERNION
            Return New TV_3DQUATERNION(x, y, z, w)
        End Function

        Public Function TVColor(ByVal r As Single, ByVal g As Single, ByVal b As Single, ByVal a As Single) As TV_COLOR
            Return New TV_COLOR With {.r = r, .g = g, .b = b, .a = a}
        End Function

        Public Function RGBA(ByVal r As Single, ByVal g As Single, ByVal b As Single, ByVal a As Single) As Integer
            Return Pack(r, g, b, a)
        End Function

        ' Packed ARGB, one byte a channel, as Color.FromArgb(Integer) reads it.
        Friend Shared Function Pack(ByVal r As Single, ByVal g As Single, ByVal b As Single, ByVal a As Single) As Integer
            Return System.Drawing.Color.FromArgb(ToByte(a), ToByte(r), ToByte(g), ToByte(b)).ToArgb()
        End Function

        Private Shared Function ToByte(ByVal v As Single) As Integer
            Return CInt(Max(0, Min(255, Round(v * 255))))
        End Function
    End Class

    ''' <summary>
    ''' Vector, quaternion and matrix math. Quaternions rotate as q v q*; matrices are Direct3D's
    ''' row-vector kind (v' = v M, translation in the fourth row).
    ''' </summary>
    Public Class TVMathLibrary
        Friend Shared Degrees As Boolean

        Friend Shared Function ToRadians(ByVal a As Single) As Double
            Return If(Degrees, a * PI / 180, a)
        End Function

        Friend Shared Function FromRadians(ByVal a As Double) As Single
            Return CSng(If(Degrees, a * 180 / PI, a))
        End Function

        Public Function GetDistanceVec3D(ByVal a As TV_3DVECTOR, ByVal b As TV_3DVECTOR) As Single
            Return Length(Subtract(a, b))
        End Function

        Public Function TVVec3Distance(ByVal a As TV_3DVECTOR, ByVal b As TV_3DVECTOR) As Single
            Return Length(Subtract(a, b))
        End Function

        Public Sub TVVec3Add(ByRef out As TV_3DVECTOR, ByVal a As TV_3DVECTOR, ByVal b As TV_3DVECTOR)
            out = New TV_3DVECTOR(a.x + b.x, a.y + b.y, a.z + b.z)
        End Sub

        Public Sub TVVec3Subtract(ByRef out As TV_3DVECTOR, ByVal a As TV_3DVECTOR, ByVal b As TV_3DVECTOR)
            out = Subtract(a, b)
        End Sub

        Public Function VSubtract(ByVal a As TV_3DVECTOR, ByVal b As TV_3DVECTOR) As TV_3DVECTOR
            Return Subtract(a, b)
        End Function

        Public Sub TVVec3Lerp(ByRef out As TV_3DVECTOR, ByVal a As TV_3DVECTOR, ByVal b As TV_3DVECTOR, ByVal t As Single)
            out = New TV_3DVECTOR(a.x + (b.x - a.x) * t, a.y + (b.y - a.y) * t, a.z + (b.z - a.z) * t)
        End Sub

        Public Sub TVVec3Minimize(ByRef out As TV_3DVECTOR, ByVal a As TV_3DVECTOR, ByVal b As TV_3DVECTOR)
            out = New TV_3DVECTOR(Min(a.x, b.x), Min(a.y, b.y), Min(a.z, b.z))
        End Sub

        Public Sub TVVec3Maximize(ByRef out As TV_3DVECTOR, ByVal a As TV_3DVECTOR, ByVal b As TV_3DVECTOR)
            out = New TV_3DVECTOR(Max(a.x, b.x), Max(a.y, b.y), Max(a.z, b.z))
        End Sub

        ''' <summary>The point at that distance from centre, turned by yaw about Y and pitch about X
        ''' (a negative pitch is above the centre).</summary>
        Public Function MoveAroundPoint(ByVal centre As TV_3DVECTOR, ByVal distance As Single, ByVal yaw As Single, ByVal pitch As Single) As TV_3DVECTOR
            Dim d As TV_3DVECTOR = Rotate(YawPitchRoll(yaw, pitch, 0), New TV_3DVECTOR(0, 0, 1))
            Return New TV_3DVECTOR(centre.x + d.x * distance, centre.y + d.y * distance, centre.z + d.z * distance)
        End Function

        Public Function TVQuaternionDot(ByVal a As TV_3DQUATERNION, ByVal b As TV_3DQUATERNION) As Single
            Return a.x * b.x + a.y * b.y + a.z * b.z + a.w * b.w
        End Function

        Public Sub TVQuaternionNormalize(ByRef out As TV_3DQUATERNION, ByVal q As TV_3DQUATERNION)
            out = Normalize(q)
        End Sub

        Public Sub TVQuaternionInverse(ByRef out As TV_3DQUATERNION, ByVal q As TV_3DQUATERNION)
            Dim n As Single = TVQuaternionDot(q, q)
            If n = 0 Then out = q : Return
            out = New TV_3DQUATERNION(-q.x / n, -q.y / n, -q.z / n, q.w / n)
        End Sub

        Public Sub TVQuaternionLerp(ByRef out As TV_3DQUATERNION, ByVal a As TV_3DQUATERNION, ByVal b As TV_3DQUATERNION, ByVal t As Single)
            out = Normalize(New TV_3DQUATERNION(a.x + (b.x - a.x) * t, a.y + (b.y - a.y) * t, a.z + (b.z - a.z) * t, a.w + (b.w - a.w) * t))
        End Sub

        ''' <summary>out rotates by a, then by b.</summary>
        Public Sub TVQuaternionMultiply(ByRef out As TV_3DQUATERNION, ByVal a As TV_3DQUATERNION, ByVal b As TV_3DQUATERNION)
            out = Compose(a, b)
        End Sub

        Public Sub TVQuaternionRotationAxis(ByRef out As TV_3DQUATERNION, ByVal axis As TV_3DVECTOR, ByVal angle As Single)
            out = AxisAngle(axis, ToRadians(angle))
        End Sub

        Public Sub TVQuaternionRotationYawPitchRoll(ByRef out As TV_3DQUATERNION, ByVal yaw As Single, ByVal pitch As Single, ByVal roll As Single)
            out = YawPitchRoll(yaw, pitch, roll)
        End Sub

        Public Sub TVMatrixRotationQuaternion(ByRef out As TV_3DMATRIX, ByVal q As TV_3DQUATERNION)
            out = Compose(New TV_3DVECTOR(1, 1, 1), q, New TV_3DVECTOR(0, 0, 0))
        End Sub

        Public Sub TVMatrixDecompose(ByRef scale As TV_3DVECTOR, ByRef rotation As TV_3DQUATERNION, ByRef translation As TV_3DVECTOR, ByVal m As TV_3DMATRIX)
            Decompose(m, scale, rotation, translation)
        End Sub

        ' The shared math the engine's objects use.

        Friend Shared Function Subtract(ByVal a As TV_3DVECTOR, ByVal b As TV_3DVECTOR) As TV_3DVECTOR
            Return New TV_3DVECTOR(a.x - b.x, a.y - b.y, a.z - b.z)
        End Function

        Friend Shared Function Length(ByVal v As TV_3DVECTOR) As Single
            Return CSng(Sqrt(v.x * v.x + v.y * v.y + v.z * v.z))
        End Function

        Friend Shared Function Normalize(ByVal q As TV_3DQUATERNION) As TV_3DQUATERNION
            Dim n As Double = Sqrt(q.x * q.x + q.y * q.y + q.z * q.z + q.w * q.w)
            If n = 0 Then Return New TV_3DQUATERNION(0, 0, 0, 1)
            Return New TV_3DQUATERNION(CSng(q.x / n), CSng(q.y / n), CSng(q.z / n), CSng(q.w / n))
        End Function

        Friend Shared Function AxisAngle(ByVal axis As TV_3DVECTOR, ByVal radians As Double) As TV_3DQUATERNION
            Dim l As Single = Length(axis)
            If l = 0 Then Return New TV_3DQUATERNION(0, 0, 0, 1)
            Dim s As Double = Sin(radians / 2) / l
            Return New TV_3DQUATERNION(CSng(axis.x * s), CSng(axis.y * s), CSng(axis.z * s), CSng(Cos(radians / 2)))
        End Function

        ''' <summary>Rotates by a, then by b (the Hamilton product b a).</summary>
        Friend Shared Function Compose(ByVal a As TV_3DQUATERNION, ByVal b As TV_3DQUATERNION) As TV_3DQUATERNION
            Return New TV_3DQUATERNION(
                b.w * a.x + b.x * a.w + b.y * a.z - b.z * a.y,
                b.w * a.y - b.x * a.z + b.y * a.w + b.z * a.x,
                b.w * a.z + b.x * a.y - b.y * a.x + b.z * a.w,
                b.w * a.w - b.x * a.x - b.y * a.y - b.z * a.z)
        End Function

        ''' <summary>Roll about Z, then pitch about X, then yaw about Y.</summary>
        Friend Shared Function YawPitchRoll(ByVal yaw As Single, ByVal pitch As Single, ByVal roll As Single) As TV_3DQUATERNION
            Dim qz As TV_3DQUATERNION = AxisAngle(New TV_3DVECTOR(0, 0, 1), ToRadians(roll))
            Dim qx As TV_3DQUATERNION = AxisAngle(New TV_3DVECTOR(1, 0, 0), ToRadians(pitch))
            Dim qy As TV_3DQUATERNION = AxisAngle(New TV_3DVECTOR(0, 1, 0), ToRadians(yaw))
            Return Compose(Compose(qz, qx), qy)
        End Function

        ''' <summary>The angles (pitch x, yaw y, roll z) that YawPitchRoll builds q back from.</summary>
        Friend Shared Function ToAngles(ByVal q As TV_3DQUATERNION) As TV_3DVECTOR
            Dim f As TV_3DVECTOR = Rotate(q, New TV_3DVECTOR(0, 0, 1))
            Dim r As TV_3DVECTOR = Rotate(q, New TV_3DVECTOR(1, 0, 0))
            Dim u As TV_3DVECTOR = Rotate(q, New TV_3DVECTOR(0, 1, 0))
            Dim pitch As Double = Asin(Max(-1, Min(1, -f.y)))
            Dim yaw, roll As Double
            If Abs(f.y) < 0.9999 Then
                yaw = Atan2(f.x, f.z)
                roll = Atan2(r.y, u.y)
            Else
                yaw = Atan2(-r.z, r.x)
                roll = 0
            End If
            Return New TV_3DVECTOR(FromRadians(pitch), FromRadians(yaw), FromRadians(roll))
        End Function

        Friend Shared Function Rotate(ByVal q As TV_3DQUATERNION, ByVal v As TV_3DVECTOR) As TV_3DVECTOR
            ' v + 2w (q x v) + 2 q x (q x v)
            Dim cx As Single = q.y * v.z - q.z * v.y
            Dim cy As Single = q.z * v.x - q.x * v.z
            Dim cz As Single = q.x * v.y - q.y * v.x
            Dim dx As Single = q.y * cz - q.z * cy
            Dim dy As Single = q.z * cx - q.x * cz
            Dim dz As Single = q.x * cy - q.y * cx
            Return New TV_3DVECTOR(v.x + 2 * (q.w * cx + dx), v.y + 2 * (q.w * cy + dy), v.z + 2 * (q.w * cz + dz))
        End Function

        Friend Shared Function Identity() As TV_3DMATRIX
            Return New TV_3DMATRIX With {.m11 = 1, .m22 = 1, .m33 = 1, .m44 = 1}
        End Function

        ''' <summary>Scale, then rotation, then translation.</summary>
        Friend Shared Function Compose(ByVal s As TV_3DVECTOR, ByVal q As TV_3DQUATERNION, ByVal t As TV_3DVECTOR) As TV_3DMATRIX
            q = Normalize(q)
            Dim xx = q.x * q.x, yy = q.y * q.y, zz = q.z * q.z
            Dim xy = q.x * q.y, xz = q.x * q.z, yz = q.y * q.z
            Dim wx = q.w * q.x, wy = q.w * q.y, wz = q.w * q.z
            Dim m As New TV_3DMATRIX
            m.m11 = s.x * (1 - 2 * (yy + zz)) : m.m12 = s.x * 2 * (xy + wz) : m.m13 = s.x * 2 * (xz - wy)
            m.m21 = s.y * 2 * (xy - wz) : m.m22 = s.y * (1 - 2 * (xx + zz)) : m.m23 = s.y * 2 * (yz + wx)
            m.m31 = s.z * 2 * (xz + wy) : m.m32 = s.z * 2 * (yz - wx) : m.m33 = s.z * (1 - 2 * (xx + yy))
            m.m41 = t.x : m.m42 = t.y : m.m43 = t.z : m.m44 = 1
            Return m
        End Function

        Friend Shared Sub Decompose(ByVal m As TV_3DMATRIX, ByRef s As TV_3DVECTOR, ByRef q As TV_3DQUATERNION, ByRef t As TV_3DVECTOR)
            t = New TV_3DVECTOR(m.m41, m.m42, m.m43)
            s = New TV_3DVECTOR(Length(New TV_3DVECTOR(m.m11, m.m12, m.m13)), Length(New TV_3DVECTOR(m.m21, m.m22, m.m23)), Length(New TV_3DVECTOR(m.m31, m.m32, m.m33)))
            Dim det As Single = m.m11 * (m.m22 * m.m33 - m.m23 * m.m32) - m.m12 * (m.m21 * m.m33 - m.m23 * m.m31) + m.m13 * (m.m21 * m.m32 - m.m22 * m.m31)
            If det < 0 Then s.x = -s.x
            If s.x = 0 Or s.y = 0 Or s.z = 0 Then q = New TV_3DQUATERNION(0, 0, 0, 1) : Return
            Dim a11 = m.m11 / s.x, a12 = m.m12 / s.x, a13 = m.m13 / s.x
            Dim a21 = m.m21 / s.y, a22 = m.m22 / s.y, a23 = m.m23 / s.y
            Dim a31 = m.m31 / s.z, a32 = m.m32 / s.z, a33 = m.m33 / s.z
            Dim tr As Double = a11 + a22 + a33
            Dim r As Double
            If tr > 0 Then
                r = Sqrt(tr + 1) * 2
                q = New TV_3DQUATERNION(CSng((a23 - a32) / r), CSng((a31 - a13) / r), CSng((a12 - a21) / r), CSng(r / 4))
            ElseIf a11 > a22 And a11 > a33 Then
                r = Sqrt(1 + a11 - a22 - a33) * 2
                q = New TV_3DQUATERNION(CSng(r / 4), CSng((a12 + a21) / r), CSng((a31 + a13) / r), CSng((a23 - a32) / r))
            ElseIf a22 > a33 Then
                r = Sqrt(1 + a22 - a11 - a33) * 2
                q = New TV_3DQUATERNION(CSng((a12 + a21) / r), CSng(r / 4), CSng((a23 + a32) / r), CSng((a31 - a13) / r))
            Else
                r = Sqrt(1 + a33 - a11 - a22) * 2
                q = New TV_3DQUATERNION(CSng((a31 + a13) / r), CSng((a23 + a32) / r), CSng(r / 4), CSng((a12 - a21) / r))
            End If
            q = Normalize(q)
        End Sub

        Friend Shared Function Multiply(ByVal a As TV_3DMATRIX, ByVal b As TV_3DMATRIX) As TV_3DMATRIX
            Dim x(15), y(15), r(15) As Single
            ToArray(a, x) : ToArray(b, y)
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    r(i * 4 + j) = x(i * 4) * y(j) + x(i * 4 + 1) * y(4 + j) + x(i * 4 + 2) * y(8 + j) + x(i * 4 + 3) * y(12 + j)
                Next
            Next
            Return New TV_3DMATRIX With {.m11 = r(0), .m12 = r(1), .m13 = r(2), .m14 = r(3), .m21 = r(4), .m22 = r(5), .m23 = r(6), .m24 = r(7),
                .m31 = r(8), .m32 = r(9), .m33 = r(10), .m34 = r(11), .m41 = r(12), .m42 = r(13), .m43 = r(14), .m44 = r(15)}
        End Function

        Private Shared Sub ToArray(ByVal m As TV_3DMATRIX, ByVal a() As Single)
            a(0) = m.m11 : a(1) = m.m12 : a(2) = m.m13 : a(3) = m.m14
            a(4) = m.m21 : a(5) = m.m22 : a(6) = m.m23 : a(7) = m.m24
            a(8) = m.m31 : a(9) = m.m32 : a(10) = m.m33 : a(11) = m.m34
            a(12) = m.m41 : a(13) = m.m42 : a(14) = m.m43 : a(15) = m.m44
        End Sub

        ''' <summary>The inverse of an affine matrix; False when it has none (a zero scale).</summary>
        Friend Shared Function Invert(ByVal m As TV_3DMATRIX, ByRef inv As TV_3DMATRIX) As Boolean
            Dim det As Double = m.m11 * (m.m22 * m.m33 - m.m23 * m.m32) - m.m12 * (m.m21 * m.m33 - m.m23 * m.m31) + m.m13 * (m.m21 * m.m32 - m.m22 * m.m31)
            If Abs(det) < 0.000000000001 Then Return False
            inv = New TV_3DMATRIX With {.m44 = 1,
                .m11 = CSng((m.m22 * m.m33 - m.m23 * m.m32) / det), .m12 = CSng((m.m13 * m.m32 - m.m12 * m.m33) / det), .m13 = CSng((m.m12 * m.m23 - m.m13 * m.m22) / det),
                .m21 = CSng((m.m23 * m.m31 - m.m21 * m.m33) / det), .m22 = CSng((m.m11 * m.m33 - m.m13 * m.m31) / det), .m23 = CSng((m.m13 * m.m21 - m.m11 * m.m23) / det),
                .m31 = CSng((m.m21 * m.m32 - m.m22 * m.m31) / det), .m32 = CSng((m.m12 * m.m31 - m.m11 * m.m32) / det), .m33 = CSng((m.m11 * m.m22 - m.m12 * m.m21) / det)}
            Dim t As TV_3DVECTOR = TransformNormal(New TV_3DVECTOR(m.m41, m.m42, m.m43), inv)
            inv.m41 = -t.x : inv.m42 = -t.y : inv.m43 = -t.z
            Return True
        End Function

        Friend Shared Function TransformPoint(ByVal v As TV_3DVECTOR, ByVal m As TV_3DMATRIX) As TV_3DVECTOR
            Return New TV_3DVECTOR(v.x * m.m11 + v.y * m.m21 + v.z * m.m31 + m.m41, v.x * m.m12 + v.y * m.m22 + v.z * m.m32 + m.m42, v.x * m.m13 + v.y * m.m23 + v.z * m.m33 + m.m43)
        End Function

        Friend Shared Function TransformNormal(ByVal v As TV_3DVECTOR, ByVal m As TV_3DMATRIX) As TV_3DVECTOR
            Return New TV_3DVECTOR(v.x * m.m11 + v.y * m.m21 + v.z * m.m31, v.x * m.m12 + v.y * m.m22 + v.z * m.m32, v.x * m.m13 + v.y * m.m23 + v.z * m.m33)
        End Function
    End Class
End Namespace
