''' <summary>
''' Drives the particle tab through its own controls and the particle input step. The first test
''' creates an emitter with a chosen texture, life and colour, selects it by clicking, slides it
''' onto a part so it follows that part, edits and reverts its fields, and deletes it by key. The
''' second drags a move arrow and checks the emitter moves once by the whole drag. Tick sets the
''' button flags, runs ParticleInput once and then clears the click-up flag so a release never
''' carries into the next step. ParticleTimer is stopped so only these manual ticks advance the tab.
''' </summary>
<Collection("Maker")>
Public Class ParticleTests
    ''' <summary>A key going down or up, as the window's message loop hands it to the input reader.</summary>
    Private Shared Sub Key(ByVal k As Keys, ByVal down As Boolean)
        ' &H100 and &H101 are the Windows key-down and key-up messages, and WParam carries the
        ' virtual key code.
        Dim m As New Message With {.Msg = If(down, &H100, &H101), .WParam = New IntPtr(CInt(k))}
        Application.FilterMessage(m)
    End Sub

    ''' <summary>Steps the Particles tab as ParticleTimer does, with the button up or held.</summary>
    Private Shared Sub Tick(ByVal held As Boolean, Optional ByVal clickup As Boolean = False)
        Input.button1 = held
        Input.globalclickup = clickup
        ParticleInput()
        Input.globalclickup = False
    End Sub

    <Fact>
    Public Sub EmitterIsAddedSlidOntoAPartSetGotAndDeleted()
        MakerApp.Run(Sub()
                         Dim f As MakerDisplay = MakerApp.Form
                         MakerApp.Fresh()
                         Dim body As things = PartTests.DropPart("Body.tva", 0.5, 0.5)
                         f.TabControl1.SelectedTab = f.ParticlesTab
                         f.ParticleTimer.Stop()
                         f.ListBox6.SelectedItem = "spark.dds"
                         f.TextBox13.Text = "10"
                         f.PictureBox7.BackColor = Drawing.Color.Red   ' as the colour picker leaves it
                         f.Button27.PerformClick()
                         Dim em As Emit = Particles.Values.Last
                         Assert.Equal(10, em.lif)
                         ' Red has a green component of 0, so this shows the first frame took the
                         ' picker's colour.
                         Assert.Equal(0, em.eframes(0).cColor.g, 3)

                         MakerApp.PointAt(0.5, 0.5)
                         ' A release at the centre, where the emitter was placed, selects it.
                         Tick(False, True)
                         Assert.Equal(em.Index, selectedparticle)
                         ' Fifty-one held steps (0 to 50) are enough for holding the button to
                         ' start the slide timer.
                         For i As Integer = 0 To 50
                             Tick(True)
                         Next
                         Assert.True(f.ParticleSlideTimer.Enabled)
                         Input.button1 = False
                         MakerApp.PointAt(0.5, 0.49)
                         Input.globalclickup = True
                         ' SlideParticle is called directly to finish the slide with the button
                         ' released just above. That attaches the emitter to the body under the
                         ' pointer.
                         SlideParticle()
                         Input.globalclickup = False
                         ' Stopped again so that only the test's own steps drive the tab from
                         ' here.
                         f.ParticleTimer.Stop()
                         Assert.Equal(body.index, em.Parent)
                         Dim before As Single = em.emesh.GetPosition.y
                         selectobject(body.index)
                         controlmovement("y", 10)
                         ' Moving the parent part 10 up must move the emitter's mesh by the same
                         ' 10, to two decimals.
                         Assert.Equal(before + 10, em.emesh.GetPosition.y, 2)

                         f.TextBox13.Text = "20"
                         f.Button28.PerformClick()
                         Assert.Equal(20, em.lif)
                         f.TextBox13.Text = "3"
                         f.TextBox12.Text = "3"
                         f.PictureBox7.BackColor = Drawing.Color.Blue
                         ' Reverting discards the typed values. Life comes back as 20, set by
                         ' Button28, TextBox12 comes back as 10, and the colour comes back as red
                         ' although blue was picked.
                         f.Button29.PerformClick()
                         Assert.Equal("20", f.TextBox13.Text)
                         Assert.Equal("10", f.TextBox12.Text)
                         Assert.Equal(Drawing.Color.Red.ToArgb, f.PictureBox7.BackColor.ToArgb)

                         Key(Keys.Delete, True)
                         ' Down and up are each followed by a step, so the delete is seen across
                         ' two ticks.
                         Tick(False)
                         Key(Keys.Delete, False)
                         Tick(False)
                         Assert.False(Particles.ContainsKey(em.Index))
                     End Sub)
    End Sub

    <Fact>
    Public Sub DraggingTheUpArrowMovesTheEmitterByTheWholeDragOnlyOnce()
        MakerApp.Run(Sub()
                         Dim f As MakerDisplay = MakerApp.Form
                         MakerApp.Fresh()
                         f.TabControl1.SelectedTab = f.ParticlesTab
                         f.ParticleTimer.Stop()
                         f.Button27.PerformClick()
                         Dim em As Emit = Particles.Values.Last
                         MakerApp.PointAt(0.5, 0.5)
                         Tick(False, True)
                         Base()   ' the tick's drawing sizes the arrows on the selected emitter
                         MakerApp.PointAt(0.5, 0.46)
                         Tick(True)
                         ' A press just above the emitter grabs its up arrow, recorded as action
                         ' "y".
                         Assert.Equal("y", stuff.action)
                         ' The pointer moves 10 once, then two held steps follow at the same
                         ' place. With zzoom at 100 the expected y is 10 * 100 / 100 / 50 = 0.2,
                         ' so a second application of the drag would fail the check.
                         Input.tmpMouseX += 10
                         Tick(True)
                         Tick(True)
                         Tick(False, True)
                         Assert.Equal(10 * Input.zzoom / 100 / 50, em.Position.y, 3)
                         Assert.Equal("", stuff.action)
                     End Sub)
    End Sub
End Class
