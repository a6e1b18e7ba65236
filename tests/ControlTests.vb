''' <summary>
''' Drives the Parts tab by calling PerformClick on the shared MakerDisplay inside MakerApp.Run,
''' then reads the part back through its actor, bonescale and bonequat. Each test starts from
''' MakerApp.Fresh and drops Body.tva through PartTests.DropPart, so the scene holds a known part at
''' a known spot. The step buttons read TextBox11 when they are pressed, while the set buttons read
''' the number boxes for position, angle and scale. The last test changes shared settings and the
''' config file, then puts both back.
''' </summary>
<Collection("Maker")>
Public Class ControlTests
    <Fact>
    Public Sub PartsTabButtonsMoveRotateScaleAndMirrorBySnapSteps()
        MakerApp.Run(Sub()
                         MakerApp.Fresh()
                         Dim f As MakerDisplay = MakerApp.Form
                         Dim body As things = PartTests.DropPart("Body.tva", 0.5, 0.5)
                         selectobject(body.index)
                         f.TextBox11.Text = "10"
                         ' The step box is read when the button is pressed, so this press moves y
                         ' by 10 even though the box is changed to 5 on the next line.
                         f.ButtonMoveYpos.PerformClick()
                         f.TextBox11.Text = "5"
                         ' The body stands at y 0 after DropPart, so one step of 10 gives exactly
                         ' 10.
                         Assert.Equal(10, body.A.GetPosition.y, 2)
                         Dim at As TV_3DVECTOR = body.A.GetPosition
                         ' Only x may change. It moves by the new step of 5, and z is checked
                         ' against the saved pose.
                         f.ButtonMoveXpos.PerformClick()
                         Assert.Equal(at.x + 5, body.A.GetPosition.x, 2)
                         Assert.Equal(at.z, body.A.GetPosition.z, 2)
                         ' One press of Button45 turns the part 15 degrees about y.
                         f.Button45.PerformClick()
                         Assert.Equal(15, body.A.GetRotation.y, 1)
                         f.Button57.PerformClick()
                         ' Button57 scales bone 2 rather than the actor, so its x goes from 1 to
                         ' 1.05.
                         Assert.Equal(1.05, body.bonescale(2).x, 3)
                         f.Button58.PerformClick()
                         ' A y of -10 is the earlier 10 mirrored; a single step of 5 downward
                         ' would have given 5 instead.
                         Assert.Equal(-10, body.A.GetPosition.y, 2)
                     End Sub)
    End Sub

    ''' <summary>Reselecting a bone makes its moved pose the base; the next press must still take
    ''' one step from where the bone is.</summary>
    <Fact>
    Public Sub BoneButtonsStepFromTheBonesCurrentPose()
        MakerApp.Run(Sub()
                         MakerApp.Fresh()
                         Dim f As MakerDisplay = MakerApp.Form
                         Dim body As things = PartTests.DropPart("Body.tva", 0.5, 0.5)
                         selectobject(body.index) : selectbone(1)
                         Dim start As Single = body.A.GetBonePosition(1).y
                         f.ButtonMoveYpos.PerformClick()
                         selectobject(body.index) : selectbone(1)
                         f.ButtonMoveYpos.PerformClick()
                         ' Two single steps land at start + 10, so reselecting the bone between
                         ' presses neither drops a step nor adds an extra one.
                         Assert.Equal(start + 10, body.A.GetBonePosition(1).y, 2)
                         Dim at As TV_3DVECTOR = body.A.GetBonePosition(1)
                         selectobject(body.index) : selectbone(1)
                         f.ButtonMoveXpos.PerformClick()
                         ' positionsnap is read here instead of a fixed number, so this check
                         ' holds for whatever step is current.
                         Assert.Equal(at.x + positionsnap, body.A.GetBonePosition(1).x, 2)
                         Assert.Equal(at.z, body.A.GetBonePosition(1).z, 2)
                         f.Button45.PerformClick()
                         f.Button45.PerformClick()
                         ' A quaternion's w is the cosine of half its angle. Two presses of 15
                         ' degrees make 30, so w should be cos 15°, about 0.966.
                         Assert.Equal(Math.Cos(15 * Math.PI / 180), body.bonequat(1).w, 3)
                     End Sub)
    End Sub

    <Fact>
    Public Sub NumberBoxesSetPoseAndScaleAndDetachLeavesThePartInPlace()
        MakerApp.Run(Sub()
                         MakerApp.Fresh()
                         Dim f As MakerDisplay = MakerApp.Form
                         Dim body As things = PartTests.DropPart("Body.tva", 0.5, 0.5)
                         Dim arm As things = PartTests.DropPart("Arm.tva", 0.5, 0.5)
                         selectobject(body.index)
                         ' TextBox3, 4 and 5 hold x, y and z. Only z is checked, at 20.
                         f.TextBox3.Text = "10" : f.TextBox4.Text = "0" : f.TextBox5.Text = "20"
                         f.Button13.PerformClick()
                         Assert.Equal(20, body.A.GetPosition.z, 2)
                         ' TextBox27 holds the y angle, and 90 comes back as a y rotation of 90.
                         f.TextBox27.Text = "90" : f.TextBox28.Text = "0" : f.TextBox26.Text = "0"
                         f.ButtonSetRotation.PerformClick()
                         Assert.Equal(90, body.A.GetRotation.y, 1)
                         ' Button64 clears the rotation; a w of 1 is the identity quaternion.
                         f.Button64.PerformClick()
                         Assert.Equal(1, body.Quaternion.w, 3)
                         ' TextBox9, 8 and 6 scale bone 2. Its y comes back as 3, from TextBox8.
                         f.TextBox9.Text = "2" : f.TextBox8.Text = "3" : f.TextBox6.Text = "4"
                         f.Button14.PerformClick()
                         Assert.Equal(3, body.bonescale(2).y, 3)
                         selectobject(arm.index)
                         ' The arm was dropped on the body and is its child. Its rotation is
                         ' cleared before its position is saved.
                         f.Button64.PerformClick()
                         Dim spot As TV_3DVECTOR = arm.A.GetPosition
                         ' Button5 detaches the arm; a Parent of 0 means it has none.
                         f.Button5.PerformClick()
                         Assert.Equal(0, arm.Parent)
                         ' Only y may move, by one step. Unchanged x and z show that detaching
                         ' kept the arm where it stood.
                         f.ButtonMoveYpos.PerformClick()
                         Assert.Equal(spot.x, arm.A.GetPosition.x, 2)
                         Assert.Equal(spot.y + 5, arm.A.GetPosition.y, 2)
                         Assert.Equal(spot.z, arm.A.GetPosition.z, 2)
                     End Sub)
    End Sub

    <Fact>
    Public Sub AnimationDataLocksEditingUntilUnlocked()
        MakerApp.Run(Sub()
                         MakerApp.Fresh()
                         Dim f As MakerDisplay = MakerApp.Form
                         Dim body As things = PartTests.DropPart("Body.tva", 0.5, 0.5)
                         selectobject(body.index)
                         ' With no animation data, the editor stays unlocked.
                         checkanimationdata()
                         Assert.False(islocked)
                         ' A single line in Anis(1) is enough to lock editing and disable the
                         ' parts list.
                         Loader.Anis(1) = "0:1:" & vbCrLf
                         checkanimationdata()
                         Assert.True(islocked)
                         Assert.False(f.PartsList.Enabled)
                         ' While the editor is locked, both the step button and the set button are
                         ' ignored, so y stays at 0.
                         f.ButtonMoveYpos.PerformClick()
                         f.TextBox3.Text = "10" : f.TextBox4.Text = "10" : f.TextBox5.Text = "10"
                         f.Button13.PerformClick()
                         Assert.Equal(0, body.A.GetPosition.y, 2)
                         ' setlock(False) restores the list and the buttons, and one press then
                         ' moves y by 5.
                         setlock(False)
                         Assert.True(f.PartsList.Enabled)
                         f.ButtonMoveYpos.PerformClick()
                         Assert.Equal(5, body.A.GetPosition.y, 2)
                     End Sub)
    End Sub

    ''' <summary>The window's OK ends in a message box, so its steps (take the boxes, write the
    ''' file) are taken here; the file is then read back as start-up does.</summary>
    <Fact>
    Public Sub ConfigWindowShowsTheSettingsAndTheyAreWrittenAndReadBack()
        MakerApp.Run(Sub()
                         ' The three shared settings are kept as Objects so they can be assigned
                         ' back at the end.
                         Dim before() As Object = {Loader.Creator, showFPS, DebugEnable}
                         Loader.Creator = "Ann" : showFPS = True : DebugEnable = False
                         Dim w As ConfigurationWindow = Maker.My.MyProject.Forms.ConfigurationWindow
                         w.Show()
                         ' When shown, the window fills its boxes from the current settings.
                         Assert.Equal({"Ann", "True", "False"}, {w.TextBoxAuthor.Text, CStr(w.CheckBoxFPS.Checked), CStr(w.CheckDebugMode.Checked)})
                         w.TextBoxAuthor.Text = "Bo" : w.CheckBoxFPS.Checked = False : w.CheckDebugMode.Checked = True
                         Loader.Creator = w.TextBoxAuthor.Text : showFPS = w.CheckBoxFPS.Checked : DebugEnable = w.CheckDebugMode.Checked
                         WriteConfigFile(TVcore.AppPath & configFile)
                         w.Close()
                         ' Clearing the settings first proves that the values checked below come
                         ' from the file.
                         Loader.Creator = "" : showFPS = True : DebugEnable = False
                         LoadConfigFile(TVcore.AppPath & configFile)
                         ' UpdateConfigSettings puts the loaded author into the main form's
                         ' TextBox2.
                         UpdateConfigSettings()
                         Assert.Equal({"Bo", "False", "True"}, {MakerApp.Form.TextBox2.Text, CStr(showFPS), CStr(DebugEnable)})
                         ' The saved settings are restored and the file is rewritten, so later
                         ' tests start from them.
                         Loader.Creator = before(0) : showFPS = before(1) : DebugEnable = before(2)
                         WriteConfigFile(TVcore.AppPath & configFile)
                         UpdateConfigSettings()
                     End Sub)
    End Sub
End Class

