''' <summary>
''' Drives the animation editor of MakerApp's form end to end on a dropped Body.tva part, then
''' checks the Frames table and the part's position. It works through the form's buttons and track
''' bars and through the AnimationInput, PlaybackUpdate, SaveAnimation and LoadAnimation routines.
''' Slide and ClickView act for a person's hand: a track bar move, and a press, drag and release on
''' the view. Each test starts from MakerApp.Fresh and ends on the Parts tab after stopothertimers,
''' because the tests share one form. The xUnit collection keeps them from running in parallel on
''' it.
''' </summary>
<Collection("Maker")>
Public Class AnimationTests
    ''' <summary>Drags a track bar as a person does: its value, then its Scroll event.</summary>
    Private Shared Sub Slide(ByVal bar As TrackBar, ByVal value As Integer)
        ' Setting Value from code raises only ValueChanged, because WinForms raises Scroll just
        ' for user moves. The protected OnScroll is therefore invoked by reflection so the form's
        ' Scroll handlers run too.
        bar.Value = value
        GetType(TrackBar).GetMethod("OnScroll", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(bar, {EventArgs.Empty})
    End Sub

    ''' <summary>Presses at (x, y) of the view, moves dx pixels and releases, through AnimationInput.</summary>
    Private Shared Sub ClickView(ByVal x As Single, ByVal y As Single, Optional ByVal dx As Integer = 0)
        ' Three AnimationInput passes make one gesture: a press, then a move of dx pixels on
        ' tmpMouseX with the button still down, then a release.
        MakerApp.PointAt(x, y)
        Input.button1 = True : AnimationInput()
        Input.tmpMouseX += dx : AnimationInput()
        ' globalclickup is set only for the release pass and cleared right after, so later input
        ' never sees a stale release.
        Input.button1 = False : Input.globalclickup = True : AnimationInput() : Input.globalclickup = False
    End Sub

    <Fact>
    Public Sub FramesArePosedEditedPlayedSavedAndPutInTheSlot()
        MakerApp.Run(Sub()
                         MakerApp.Fresh()
                         Dim f As MakerDisplay = MakerApp.Form
                         Dim body As things = PartTests.DropPart("Body.tva", 0.5, 0.5)
                         f.TabControl1.SelectedTab = f.TabPage1
                         ' Unlike Slide, this sets the bar with no Scroll event.
                         f.TrackBar4.Value = 30
                         f.Button7.PerformClick()
                         Slide(f.TrackBar3, 2)
                         ' A click at the centre, then a press a little higher dragged 125 pixels
                         ' sideways. The assertions expect this to raise the body, with only frame
                         ' 2 (the one the bar is on) recording the new height and frame 1 staying
                         ' at 0.
                         ClickView(0.5, 0.5)
                         ClickView(0.5, 0.475, 125)
                         Dim up As Single = body.Position.y
                         Assert.True(up > 0)
                         Assert.Equal(up, Frames(2).OinFrame(body.index).Position.y)
                         Assert.Equal(0, Frames(1).OinFrame(body.index).Position.y)
                         ' Frame 2 gets speed 45. Button21 on frame 2, then Button20 on frame 3,
                         ' are expected to give frame 3 both that pose and that speed.
                         Slide(f.TrackBar4, 45)
                         f.Button21.PerformClick()
                         Slide(f.TrackBar3, 3)
                         f.Button20.PerformClick()
                         Assert.Equal(up, body.Position.y)
                         Assert.Equal(45, Frames(3).Speed)
                         f.Button38.PerformClick()
                         Assert.Equal(0, Frames(3).OinFrame(body.index).Position.y)
                         ' With frame 2 at up and frame 3 now at 0, Button61 is expected to put
                         ' frame 3 at a quarter of up, to 3 decimal places. It should leave frame
                         ' 3's y scale at 1 and move the body there as well.
                         f.Button61.PerformClick()
                         Assert.Equal(up / 4, Frames(3).OinFrame(body.index).Position.y, 3)
                         Assert.Equal(1, Frames(3).OinFrame(body.index).Scale.y)
                         Assert.Equal(up / 4, body.Position.y, 3)
                         ' A click near the view's corner is expected to leave frame 3's pose
                         ' unchanged.
                         ClickView(0.02, 0.02)
                         Assert.Equal(up / 4, Frames(3).OinFrame(body.index).Position.y, 3)
                         f.Button19.PerformClick()
                         Assert.Equal(0, Frames(3).OinFrame(body.index).Position.y)

                         f.Button24.PerformClick()
                         ' With tlapse at 50, PlaybackUpdate is stepped until playback is partway
                         ' from frame 1 to frame 2. The 100-step cap stops the loop if that state
                         ' never comes.
                         TVcore.tlapse = 50
                         For i = 1 To 100
                             PlaybackUpdate()
                             If PlaybackFrame = 1 And PlaybackLerp > 0 Then Exit For
                         Next
                         ' Frame 1 is at 0 and frame 2 at up, so the mesh should sit at
                         ' PlaybackLerp times up. For example, a lerp of 0.25 gives up/4.
                         Assert.Equal(PlaybackLerp * up, body.mesh.GetPosition.y, 2)
                         ' While playing, moving the bar is expected to leave CurrentFrame at 3.
                         Slide(f.TrackBar3, 2)
                         Assert.Equal(3, CurrentFrame)
                         f.Button24.PerformClick()
                         Assert.True(f.AnimateTimer.Enabled)

                         ' A round trip through a temp file. Frame 2 is changed by Button19 after
                         ' saving, and loading is expected to bring back its height and its speed
                         ' of 45.
                         Dim mpa As String = Path.GetTempFileName()
                         File.WriteAllText(mpa, SaveAnimation())
                         Slide(f.TrackBar3, 2)
                         f.Button19.PerformClick()
                         LoadAnimation(File.ReadAllText(mpa))
                         File.Delete(mpa)
                         Assert.Equal(up, body.Position.y)
                         Assert.Equal(45, Frames(2).Speed)

                         Dim cwd As String = Environment.CurrentDirectory
                         ' Button25 runs with the temp folder as current directory, which is
                         ' restored straight after so later tests see the old one.
                         Environment.CurrentDirectory = Path.GetTempPath()
                         f.Button25.PerformClick()
                         Environment.CurrentDirectory = cwd
                         Assert.Equal(Drawing.Color.DarkGreen, f.PictureBox6.BackColor)
                         f.Button7.PerformClick()
                         Assert.Equal(up, Frames(2).OinFrame(body.index).Position.y)
                         Slide(f.TrackBar3, 2)
                         ' Answer is expected to give 1 when Button18's dialog is answered OK, and
                         ' the body should end at half of up.
                         Assert.Equal(1, SaveLoadTests.Answer(DialogResult.OK, Sub() f.Button18.PerformClick()))
                         Assert.Equal(up / 2, body.Position.y, 3)
                         f.Button17.PerformClick()
                         Assert.False(f.Panel1.Visible)
                         Assert.Equal(0, body.Position.y)
                         ' With slot 1 set to "none", checkanimationdata is expected to turn the
                         ' indicator dark red.
                         Anis(1) = "none" : checkanimationdata()
                         Assert.Equal(Drawing.Color.DarkRed, f.PictureBox6.BackColor)
                         f.TabControl1.SelectedTab = f.Parts
                         f.stopothertimers()
                     End Sub)
    End Sub

    <Fact>
    Public Sub AnEmittersScaleIsKeptByScrubbingAndSmoothing()
        MakerApp.Run(Sub()
                         MakerApp.Fresh()
                         Dim f As MakerDisplay = MakerApp.Form
                         Dim body As things = PartTests.DropPart("Body.tva", 0.5, 0.5)
                         Dim spark As New Emit ' as Button27 does
                         spark.ConnectTo(body)
                         f.TabControl1.SelectedTab = f.TabPage1
                         f.Button7.PerformClick()
                         ' The emitter's frame 2 scale is the reference. Scrubbing, a corner
                         ' click, Button61 and Button18 must each leave it exactly as it was.
                         Dim size As Single = Frames(2).PinFrame(spark.Index).Scale.x
                         Slide(f.TrackBar3, 2)
                         ClickView(0.02, 0.02)
                         Assert.Equal(size, Frames(2).PinFrame(spark.Index).Scale.x)
                         f.Button61.PerformClick()
                         Assert.Equal(size, Frames(2).PinFrame(spark.Index).Scale.x)
                         Assert.Equal(1, SaveLoadTests.Answer(DialogResult.OK, Sub() f.Button18.PerformClick()))
                         Assert.Equal(size, Frames(2).PinFrame(spark.Index).Scale.x)
                         f.Button17.PerformClick()
                         f.TabControl1.SelectedTab = f.Parts
                         f.stopothertimers()
                     End Sub)
    End Sub

    <Fact>
    Public Sub PlaybackPlaysTheFramesSoundEachTimeAndTheSoundIsSavedAndLoaded()
        MakerApp.Run(Sub()
                         MakerApp.Fresh()
                         Dim f As MakerDisplay = MakerApp.Form
                         PartTests.DropPart("Body.tva", 0.5, 0.5)
                         f.TabControl1.SelectedTab = f.TabPage1
                         f.TrackBar4.Value = 30
                         f.Button6.PerformClick()
                         ' Walking from frame 5 down to 0 gives frame 2 blip.wav and frame 4 no
                         ' selection, and sets every other frame to "no sound".
                         For i = 5 To 0 Step -1
                             Slide(f.TrackBar3, i)
                             f.ComboBox3.SelectedItem = If(i = 2, "blip.wav", If(i = 4, Nothing, "no sound"))
                         Next
                         ' A loaded, unplayed buffer: a "no sound" frame that played anything would show.
                         setsoundfile("blip.wav")
                         f.Button24.PerformClick()
                         ' With tlapse at 200, a single step can move playback to the next frame.
                         TVcore.tlapse = 200
                         Dim plays As Integer = 0
                         For i = 1 To 100
                             Dim was As Integer = PlaybackFrame, buffer As Microsoft.DirectX.DirectSound.SecondaryBuffer = Sound.soundbuffer
                             PlaybackUpdate()
                             ' Entering frame 2 must swap in a new buffer loaded from blip.wav and
                             ' playing. Entering any other frame must keep the same buffer, still
                             ' silent.
                             If PlaybackFrame <> was And PlaybackFrame = 2 Then
                                 Assert.NotSame(buffer, Sound.soundbuffer)
                                 Assert.EndsWith("blip.wav", Sound.soundbuffer.FileName)
                                 Assert.True(Sound.soundbuffer.Status.Playing)
                                 plays += 1
                                 If plays = 2 Then Exit For
                                 ' The sound is reloaded after the first play so the second visit
                                 ' to frame 2 again has an unplayed buffer to replace. Two plays
                                 ' show that frame 2 sounds each time playback comes round to it.
                                 setsoundfile("blip.wav")
                             ElseIf PlaybackFrame <> was Then
                                 Assert.Same(buffer, Sound.soundbuffer)
                                 Assert.False(Sound.soundbuffer.Status.Playing)
                             End If
                         Next
                         Assert.Equal(2, plays)
                         f.Button24.PerformClick()

                         Dim saved As String = SaveAnimation()
                         ' Loading "none" is expected to reset frame 2 to "no sound", so the
                         ' checks that follow prove the saved text itself carries the sound names.
                         LoadAnimation("none")
                         Assert.Equal("no sound", Frames(2).soundtomake)
                         LoadAnimation(saved)
                         Assert.Equal("blip.wav", Frames(2).soundtomake)
                         Assert.Equal("no sound", Frames(3).soundtomake)
                         f.Button17.PerformClick()
                         f.TabControl1.SelectedTab = f.Parts
                         f.stopothertimers()
                     End Sub)
    End Sub
End Class
