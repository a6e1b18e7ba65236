''' <summary>
''' Round-trips creations through save, load, import, export and New. The tests check that
''' positions, parents, bone scales, textures, emitters, sounds, the scale bar, file type and mount
''' slot come back, and that failed writes are reported. Answer closes modal dialogs from a timer
''' while a step runs on the UI thread. WriteTo, used outside Run, types into the native save dialog
''' with xdotool and collects the texts of the message boxes that follow. BuildMonster makes the
''' shared three-part creation with one emitter. Open loads a file into an emptied creation and
''' history and fails if any dialog appears.
''' </summary>
<Collection("Maker")>
Public Class SaveLoadTests
    ''' <summary>Runs a step that may open message boxes or file dialogs; each is answered with
    ''' the given result instead of waiting for a click. Returns how many were shown.</summary>
    Friend Shared Function Answer(ByVal result As DialogResult, ByVal action As Action) As Integer
        ' Counted on the UI thread by the timer callbacks, which run inside the modal loop of
        ' whichever dialog is open.
        Dim shown As Integer
        ' The first tick comes after 500 ms and then every 500 ms. Each tick sets DialogResult on
        ' every modal form open at that moment, which closes it.
        Using t As New System.Threading.Timer(Sub(o) MakerApp.Form.BeginInvoke(New Action(
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(d) d.Modal).ToList()
                    shown += 1 : f.DialogResult = result
                Next
            End Sub)), Nothing, 500, 500)
            ' Dialogs shown after the action returns are not answered, because disposing the timer
            ' stops further ticks.
            action()
        End Using
        Return shown
    End Function

    ''' <summary>Presses a button whose dialog asks where to write, types the path into that dialog
    ''' on the display (xdotool) and closes the message boxes that follow; returns their texts.
    ''' Call it outside Run.</summary>
    Friend Shared Function WriteTo(ByVal file As String, ByVal press As Action) As List(Of String)
        Dim texts As New List(Of String), boxes As Integer
        ' Queued rather than run, since the save dialog it opens blocks the UI thread until
        ' answered.
        Dim pressed As IAsyncResult = MakerApp.Form.BeginInvoke(press)
        ' Waits for a window titled exactly "Save As", pauses a second, focuses it and types the
        ' path; the next call presses Return to confirm.
        Dim info As New ProcessStartInfo("xdotool", "search --sync --name ""^Save As$"" sleep 1 windowfocus --sync type " & file) With {.UseShellExecute = False}
        Using p As Process = Process.Start(info)
            p.WaitForExit()
        End Using
        Using p As Process = Process.Start(New ProcessStartInfo("xdotool", "key Return") With {.UseShellExecute = False})
            p.WaitForExit()
        End Using
        ' Polls once a second. Each pass records every modal form's private msgbox_text and closes
        ' it with OK. The loop ends after a pass that finds none, so chained boxes are all
        ' collected.
        Do
            Threading.Thread.Sleep(1000)
            boxes = 0
            MakerApp.Run(Sub()
                             For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(d) d.Modal).ToList()
                                 texts.Add(CStr(f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                                 f.DialogResult = DialogResult.OK : boxes += 1
                             Next
                         End Sub)
        Loop While boxes > 0
        ' Blocks until the button's handler has finished, so the write has ended before the texts
        ' are returned.
        MakerApp.Form.EndInvoke(pressed)
        Return texts
    End Function

    ''' <summary>Opens a saved creation as ToolStripButton4 does once its dialog is confirmed.</summary>
    Friend Shared Sub Open(ByVal file As String)
        ' Clearing the history first lets callers require that the load is its only step.
        ClearMonster() : ClearHistory()
        ' Any message during loading shows as a nonzero count and fails the test.
        Assert.Equal(0, Answer(DialogResult.OK, Sub() PNGLoader(file)))
    End Sub

    ''' <summary>Body, an arm attached to it, and a head on the ground moved, turned and with a
    ''' bone scaled; the body textured and coloured; an emitter on the arm.</summary>
    Friend Shared Function BuildMonster() As things()
        Dim body As things = PartTests.DropPart("Body.tva", 0.5, 0.5)
        ' Dropped at the same point as the body, so it attaches to it.
        Dim arm As things = PartTests.DropPart("Arm.tva", 0.5, 0.5)
        Dim head As things = PartTests.DropPart("Head.tva", 0.4, 0.6)
        selectobject(head.index)
        controlmovement("x", 10)
        ControlRotation("csy", 15)
        selectbone(1)
        ' The round-trip test expects this bone's y scale to read 1.5 after loading.
        ControlScale("all", 0.5)
        selectobject(0)
        body.Texture = TextureFactory.LoadTexture(AppPath & "\DDS\N9\Stone.dds", "N9\Stone.dds")
        Dim m As Integer = MFact.CreateLightMaterial(0.5, 0.25, 1)
        MFact.SetEmissive(m, 0.1, 0.2, 0.3, 1)
        body.myMaterial = m
        MakerApp.Form.ListBox6.SelectedItem = "spark.dds"
        Dim spark As New Emit ' as Button27 does
        spark.ConnectTo(arm)
        spark.Position = New TV_3DVECTOR(0, 5, 0)
        Return {body, arm, head}
    End Function

    ''' <summary>Moves the scale bar as a person does: its value, then its Scroll event.</summary>
    Private Shared Sub MoveScaleBar(ByVal value As Integer)
        MakerApp.Form.ScaleBar.Value = value
        ' Setting Value does not raise Scroll, so the protected OnScroll is invoked to run the
        ' form's Scroll handler as a drag would.
        GetType(ScrollBar).GetMethod("OnScroll", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(MakerApp.Form.ScaleBar, {New ScrollEventArgs(ScrollEventType.ThumbPosition, value)})
    End Sub

    Private Shared Function Temp(ByVal name As String) As String
        Return Path.Combine(Path.GetTempPath(), name)
    End Function

    <Fact>
    Public Sub SavedMonsterLoadsBackTheSame()
        MakerApp.Run(Sub()
                         MakerApp.Fresh()
                         Dim parts() As things = BuildMonster()
                         MakerApp.Form.TextBox1.Text = "Gob" : MakerApp.Form.TextBox2.Text = "Ann"
                         ' The other entries stay "none", as the check after loading expects.
                         Anis(1) = "0:1:no sound" & vbCrLf : Anis(3) = "0:1:blip.wav" & vbCrLf
                         ' The label follows the bar: 8 gives "Scale: 2" at startup and 10 gives
                         ' "Scale: 2.5".
                         MoveScaleBar(10)
                         Dim where = parts.Select(Function(p) p.A.GetPosition).ToList()
                         Dim spark As TV_3DVECTOR = Particles.Values.Last.emesh.GetPosition
                         ' Taken before writing the file, as the text that loading, undo/redo and
                         ' a cancelled export must reproduce.
                         Dim saved As String = SaveString()
                         Dim file As String = Temp("h4-monster.png")
                         SaveObject(file)
                         ' Name, author and scale are reset so that only the load can restore
                         ' them.
                         MakerApp.Form.TextBox1.Text = "" : MakerApp.Form.TextBox2.Text = "" : Setscale(1)

                         Open(file)
                         Assert.Single(History) ' the loaded creation is the first step
                         ' Every part's mesh comes back at scale 1 even though the bar returns to
                         ' 10.
                         Assert.All(Objects.Values, Sub(p) Assert.Equal(New TV_3DVECTOR(1, 1, 1), p.A.GetScale))
                         Assert.Equal(saved, SaveString())
                         Assert.Equal(where, Objects.Values.Select(Function(p) p.A.GetPosition))
                         ' Keys follow drop order: 1 body, 2 arm, 3 head. So the arm's parent is
                         ' the body and the emitter's parent 2 is the arm.
                         Assert.Same(Objects(1), Objects(2).MyParent)
                         Assert.Equal(1.5, Objects(3).bonescale(1).y, 3)
                         Assert.Equal(2, Particles(1).Parent)
                         Assert.Equal(spark, Particles(1).emesh.GetPosition)
                         Assert.Equal({"none", "0:1:no sound" & vbCrLf, "none", "0:1:blip.wav" & vbCrLf, "none", "none"}, Anis)
                         Assert.Equal(10, MakerApp.Form.ScaleBar.Value)
                         Assert.Equal("Scale: 2.5", MakerApp.Form.LabelScale.Text)

                         ' MakeChange with history on adds a step; undoing and redoing it must
                         ' leave the same saved text.
                         dohistory = True : MakeChange()
                         Undo() : Redo()
                         Assert.Equal(saved, SaveString())
                         ' Export shows exactly one dialog, and cancelling it leaves the creation
                         ' untouched.
                         Assert.Equal(1, Answer(DialogResult.Cancel, Sub() MakerApp.Form.Export.PerformClick()))
                         Assert.Equal(saved, SaveString())
                     End Sub)
    End Sub

    <Fact>
    Public Sub AMonsterSavedWithoutItsScaleFieldLoads()
        MakerApp.Run(Sub()
                         MakerApp.Fresh()
                         PartTests.DropPart("Body.tva", 0.5, 0.5)
                         Dim file As String = Temp("h4-six.png")
                         SaveObject(file)
                         ' ISO-8859-1 maps each byte to one character, so reading and rewriting
                         ' keeps all other bytes as they were.
                         Dim latin As Text.Encoding = Text.Encoding.GetEncoding("iso-8859-1")
                         Dim data As String = IO.File.ReadAllText(file, latin)
                         Dim tail As String = "~,~" & vbCrLf & Loader.MonsterScale & vbCrLf
                         Assert.EndsWith(tail, data)
                         ' Drops the scale line to make a file that lacks the scale field.
                         IO.File.WriteAllText(file, data.Replace(tail, "~," & vbCrLf), latin)
                         Open(file)
                         Assert.Single(Objects)
                         Assert.Single(History)
                     End Sub)
    End Sub

    ''' <summary>Save, Save Image, Export.X and the animation's Export, each into a folder that is
    ''' not there: one message, the error, and no success.</summary>
    <Fact>
    Public Sub AFailedWriteIsShownAndNotCalledASuccess()
        ' Runs outside a single Run because WriteTo must be called from outside it.
        Dim f As MakerDisplay = MakerApp.Form
        ' The folder does not exist, so every write fails.
        Dim bad As String = "/nonexistent/h4-fail"
        MakerApp.Run(Sub()
                         MakerApp.Fresh()
                         PartTests.DropPart("Body.tva", 0.5, 0.5)
                     End Sub)
        Dim said As New List(Of List(Of String))
        ' Save, Save Image and Export .X in turn.
        said.Add(WriteTo(bad & ".png", Sub() f.ToolStripButton1.PerformClick()))
        said.Add(WriteTo(bad & ".png", Sub() f.ToolStripButton5.PerformClick()))
        said.Add(WriteTo(bad & ".x", Sub() f.Export.PerformClick()))
        MakerApp.Run(Sub()
                         MakerApp.Fresh()
                         Assert.Equal(0, PartTests.DropPart("Body.tva", 0.5, 0.5).Position.y, 1) ' on the ground, as no baked mesh is left
                     End Sub)
        MakerApp.Run(Sub()
                         ' Button23 is the animation's Export. Button7 on TabPage1 is pressed
                         ' before it and Button17 after, then the view returns to Parts with other
                         ' timers stopped.
                         f.TabControl1.SelectedTab = f.TabPage1
                         f.Button7.PerformClick()
                     End Sub)
        said.Add(WriteTo(bad & ".mpa", Sub() f.Button23.PerformClick()))
        MakerApp.Run(Sub()
                         f.Button17.PerformClick()
                         f.TabControl1.SelectedTab = f.Parts
                         f.stopothertimers()
                     End Sub)
        ' Each write must show exactly one message, and it must not be "Successful Export".
        Assert.All(said, Sub(texts) Assert.NotEqual("Successful Export", Assert.Single(texts)))
    End Sub

    <Fact>
    Public Sub BlockKeepsItsScaleAndItemItsMountSlot()
        MakerApp.Run(Sub()
                         MakerApp.Fresh()
                         PartTests.DropPart("Body.tva", 0.5, 0.5)
                         Dim file As String = Temp("h4-stuff.png")
                         ' A Block keeps its scale: the bar reads 6 after reopening although
                         ' Setscale(1) ran in between.
                         Loader.FileType = "Block" : MoveScaleBar(6)
                         Dim saved As String = SaveString()
                         SaveObject(file)
                         Setscale(1)
                         Open(file)
                         Assert.Equal(saved, SaveString())
                         Assert.Equal(6, MakerApp.Form.ScaleBar.Value)
                         Dim slots() As RadioButton = {MakerApp.Form.RadioButton1, MakerApp.Form.RadioButton2, MakerApp.Form.RadioButton3}
                         For slot As Integer = 0 To 2
                             Loader.FileType = "Item"
                             slots(slot).Checked = True
                             SaveObject(file)
                             ' (slot + 1) Mod 3 checks another slot (0→1, 1→2, 2→0), so only the
                             ' load can bring back the saved one.
                             slots((slot + 1) Mod 3).Checked = True
                             Open(file)
                             Assert.True(slots(slot).Checked)
                         Next
                     End Sub)
    End Sub

    <Fact>
    Public Sub ImportAddsItsPartsUnderNewKeysAndLeavesThoseThereInPlace()
        MakerApp.Run(Sub()
                         MakerApp.Fresh()
                         BuildMonster()
                         Dim file As String = Temp("h4-import.png")
                         SaveObject(file)
                         MakerApp.Fresh()
                         PartTests.DropPart("Head.tva", 0.5, 0.5)
                         Dim arm As things = PartTests.DropPart("Arm.tva", 0.5, 0.5)
                         Dim spark As New Emit
                         spark.ConnectTo(arm)
                         selectparticle(spark.Index)
                         ' Moved 10 in x so the check after the import shows the existing emitter
                         ' kept its own place.
                         controlmovement("x", 10)
                         Dim armAt As TV_3DVECTOR = arm.A.GetPosition, sparkAt As TV_3DVECTOR = spark.emesh.GetPosition
                         Dim steps As Integer = History.Count
                         ' The import must add one history step. Its body, arm and head take keys
                         ' 3, 4 and 5 after the existing 1 and 2, the arm keeps the body as
                         ' parent, the body keeps its texture, and the emitter becomes key 2 on
                         ' the arm.
                         Loader.Import(file)
                         Assert.Equal(steps + 1, History.Count)
                         Assert.Equal({1, 2, 3, 4, 5}, Objects.Keys)
                         Assert.Equal(armAt, arm.A.GetPosition)
                         Assert.Equal(sparkAt, spark.emesh.GetPosition)
                         Assert.Same(Objects(3), Objects(4).MyParent)
                         Assert.Equal("N9\Stone.dds", TextureFactory.GetTextureInfo(Objects(3).Texture).Name)
                         Assert.Equal(4, Particles(2).Parent)
                     End Sub)
    End Sub

    <Fact>
    Public Sub NewClearsTheCreation()
        MakerApp.Run(Sub()
                         MakerApp.Fresh()
                         BuildMonster()
                         selectobject(1)
                         ' Set so New must reset the sound entry and the lock.
                         Anis(1) = "0:1:no sound" : setlock(True)
                         ' New asks once for confirmation, answered OK.
                         Assert.Equal(1, Answer(DialogResult.OK, Sub() MakerApp.Form.ToolStripButton2.PerformClick()))
                         Assert.Empty(Objects)
                         Assert.Empty(Particles)
                         Assert.All(Anis, Sub(a) Assert.Equal("none", a))
                         Assert.False(islocked)
                         Dim head As things = PartTests.DropPart("Head.tva", 0.3, 0.7)
                         ' Numbering restarts at 1 after New.
                         Assert.Equal(1, head.index)
                         ' Clicking the new part must select it, and moving it must still work.
                         MakerApp.PointAt(0.3, 0.7) : PickTests.Click()
                         Assert.Equal(head.index, msphere.connectid)
                         Dim y As Single = head.A.GetPosition.y
                         controlmovement("y", 10)
                         Assert.Equal(y + 10, head.A.GetPosition.y, 2)
                     End Sub)
    End Sub
End Class
