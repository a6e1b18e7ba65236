' Keeps one DirectSound device, one buffer description and one secondary buffer as shared module
' state. SoundInitialization must run before setsoundfile, which builds the buffer from both
' objects and then sets Soundset. setVol, PlaySound and Update touch the buffer only once that
' flag is True.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.DirectSound

Module Sound
    Public vol As Single = -1000.0
    Public fadeout As Boolean
    ''' <summary>
    ''' Makes the sound device and the buffer description that setsoundfile hands to every buffer.
    ''' </summary>
    Sub SoundInitialization()
        SoundDev = New Device()
        MusicDisc = New BufferDescription()
    End Sub
    Sub GenBlankSound()

    End Sub
    Public bgmusics As Boolean
    Public PBuffDiscrip As BufferDescription
    Public MusicDisc As BufferDescription
    Public PBuff As Buffer
    Public SoundDev As Device
    Public HeyListen As Listener3D
    Public ListenSet As Listener3DSettings
    Public Soundset As Boolean
    Public soundfile As String
    Public framenum As Integer
    Public soundbuffer As SecondaryBuffer

    Public freq As Single
    Public Volume As Single
    Public loops As Integer

    Sub intrecorder()

    End Sub

    ''' <summary>
    ''' Volume is kept even with no buffer loaded, so setsoundfile applies it to the next buffer;
    ''' CInt rounds, so -1000.6 becomes -1001.
    ''' </summary>
    Sub setVol(ByVal v As Single)

        Volume = v

        If Soundset = True Then

            soundbuffer.Volume = CInt(v)

        End If

    End Sub

    Sub SetFreq(ByVal f As Single)

        freq = f

        If Soundset = True Then

        End If

    End Sub

    Sub setsoundfile(ByVal fname As String)

        If Not fname Is Nothing And fname <> "" Then

            ' Each call replaces the previous buffer; the path is the program folder plus
            ' data\sfx\ plus fname.
            soundbuffer = New SecondaryBuffer(My.Application.Info.DirectoryPath & "\data\sfx\" + fname, MusicDisc, SoundDev)

            soundbuffer.Volume = CInt(Volume)

            Soundset = True

        End If

    End Sub
    Sub PlaySound()

        If Soundset = True Then

            ' Plays once at priority 0, not looping.
            soundbuffer.Play(0, BufferPlayFlags.Default)

        End If

    End Sub

    Sub Update()

        Dim stat As BufferStatus
        If Soundset = False Then Exit Sub

        stat = soundbuffer.Status

        If stat.Playing = False Then

        End If

    End Sub

    Function soundtostring() As String
        Return "none"
    End Function

    Sub stringtosound(ByVal str As String)

    End Sub


End Module
