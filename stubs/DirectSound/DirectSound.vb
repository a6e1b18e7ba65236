' Stand-in for Managed DirectX's DirectSound (Microsoft.DirectX.DirectSound), which is Windows-only
' and served by no registry. It holds only the members Maker calls: a buffer is made from a sound
' file that must exist, Play marks it playing, and nothing is heard.
Namespace Microsoft.DirectX.DirectSound
    Public Class Device
    End Class

    Public Class BufferDescription
    End Class

    Public Structure BufferStatus
        Public Playing As Boolean
    End Structure

    Public Enum BufferPlayFlags
        [Default] = 0
        Looping = 1
    End Enum

    Public Class Buffer
        Private playingNow As Boolean
        Public Property Volume As Integer

        Public ReadOnly Property Status As BufferStatus
            Get
                Return New BufferStatus With {.Playing = playingNow}
            End Get
        End Property

        Public Sub Play(ByVal priority As Integer, ByVal flags As BufferPlayFlags)
            playingNow = True
        End Sub
    End Class

    Public Class SecondaryBuffer
        Inherits Buffer
        Public ReadOnly FileName As String

        Public Sub New(ByVal fileName As String, ByVal description As BufferDescription, ByVal device As Device)
            If Not System.IO.File.Exists(fileName) Then
                Throw New System.IO.FileNotFoundException("Sound file not found.", fileName)
            End If
            Me.FileName = fileName
        End Sub
    End Class

    Public Class Listener3D
    End Class

    Public Structure Listener3DSettings
    End Structure
End Namespace
