' Event handlers for the maker form's editing tools: material and texture picking for parts,
' particle emitter settings, nudge, rotate, scale and mirror buttons, saving and opening creation
' files, and the animation editor. The material handlers edit the shared selmat and seltexture and
' show them on matsphere. SetMaterial_Click then copies them to every part whose key is in
' matselection. Edits to shared collections hold SyncLock on matselection, Monsterstuff.Objects or
' Particles, and edits meant for MakeChange set dohistory to True first. Entering an animation
' hides the editing UI and lets AnimateTimer or PlaybackTimer run in place of the other timers;
' leaving restores the UI, restarts Timer1 and puts frame 0 back to a copy of BaseFrame.
Option Explicit On

Imports MTV3D65
Imports System.Threading
Imports System.IO

Partial Public Class MakerDisplay
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the color dialog preset to the swatch's current color and applies the result to
    ''' selmat's diffuse color. The dialog result is not checked, so Cancel leaves the preset color
    ''' in CDd and that same color is applied again.
    ''' </summary>
    Private Sub DiffuseMatSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DiffuseMatSel.Click
        Dim clrValue As Color
        CDd.Color = DiffuseMatSel.BackColor

        CDd.ShowDialog()

        clrValue = CDd.Color()
        DiffuseMatSel.BackColor = clrValue
        ' Each channel is a Byte divided by the Integer 255, which VB's / operator evaluates as
        ' Double, so the values are fractions from 0 to 1: R=128 gives about 0.502 and A=255 gives
        ' 1.
        MFact.SetDiffuse(selmat, clrValue.R / 255, clrValue.G / 255, clrValue.B / 255, clrValue.A / 255)
    End Sub

    ''' <summary>
    ''' Same flow as the diffuse swatch, using CDe and writing selmat's emissive color.
    ''' </summary>
    Private Sub EmmisiveMatSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EmmisiveMatSel.Click
        Dim clrValue As Color
        CDe.Color = EmmisiveMatSel.BackColor

        CDe.ShowDialog()

        clrValue = CDe.Color
        EmmisiveMatSel.BackColor = clrValue
        MFact.SetEmissive(selmat, clrValue.R / 255, clrValue.G / 255, clrValue.B / 255, clrValue.A / 255)
    End Sub

    ''' <summary>
    ''' Lists the .dds files in the DDS subfolder named by the chosen folder entry, under the
    ''' application directory. Only file names are stored; MaterialTextures_SelectedIndexChanged
    ''' rebuilds the full path from the folder and the name.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        ' Clearing first keeps files from the previous folder out of the list; the texture handler
        ' ignores the index -1 that an empty list has.
        MaterialTextures.Items.Clear()
        ' If the named folder does not exist, GetFiles throws DirectoryNotFoundException, and
        ' nothing in this handler catches it.
        Dim info As New DirectoryInfo(My.Application.Info.DirectoryPath & "\DDS\" & ComboBox2.SelectedItem.ToString)
        Dim fi As FileInfo() = info.GetFiles("*.dds")
        For Each fil In fi
            MaterialTextures.Items.Add(fil.Name)
        Next
        ' Selecting index 0 runs MaterialTextures_SelectedIndexChanged, which loads the first
        ' texture onto the preview sphere. A folder with no .dds files leaves the list empty.
        If MaterialTextures.Items.Count > 0 Then MaterialTextures.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Loads the chosen file as a texture and puts it on the preview sphere only; no part changes
    ''' until SetMaterial_Click runs.
    ''' </summary>
    Private Sub MaterialTextures_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaterialTextures.SelectedIndexChanged
        If MaterialTextures.SelectedIndex <> -1 Then
            Dim NewTexture As String
            Dim NewTexName As String
            ' With folder Rock and file moss.dds, NewTexName becomes Rock\moss.dds and the load
            ' path becomes the app directory plus \DDS\Rock\moss.dds.
            NewTexture = "\" & MaterialTextures.SelectedItem.ToString
            NewTexName = (ComboBox2.SelectedItem.ToString & NewTexture)
            seltexture = TextureFactory.LoadTexture(My.Application.Info.DirectoryPath & "\DDS\" & NewTexName, NewTexName)
            ' The texture's name is stored as folder\file, relative to DDS; Button16_Click splits
            ' that name on the backslash to select the folder again.
            TextureFactory.SetTextureName(seltexture, NewTexName)
            matsphere.SetTexture(seltexture)
        End If
    End Sub

    ''' <summary>
    ''' Applies the preview texture, the shared selmat, and the skin and team check boxes to every
    ''' part in matselection. Nothing happens unless a texture is selected in the list.
    ''' </summary>
    Private Sub SetMaterial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetMaterial.Click
        If MaterialTextures.SelectedIndices.Count > 0 Then
            ' The texture is read back from matsphere, so parts get whatever the preview shows,
            ' including a texture put there by Button16_Click rather than by the list.
            seltexture = matsphere.GetTexture()

            ' matselection is locked before Monsterstuff.Objects; Button16_Click takes the two
            ' locks in the same order.
            SyncLock matselection
                SyncLock Monsterstuff.Objects
                    For Each i As Integer In matselection
                        ' Keys in matselection that are not in Objects are skipped instead of
                        ' raising KeyNotFoundException.
                        If Monsterstuff.Objects.ContainsKey(i) Then
                            Monsterstuff.Objects.Item(i).Texture = seltexture
                            ' Every selected part receives the same selmat value.
                            Monsterstuff.Objects.Item(i).myMaterial = selmat
                            Monsterstuff.Objects.Item(i).isskin = CheckBoxSkin.Checked
                            Monsterstuff.Objects.Item(i).isteam = CheckBox3.Checked
                        End If
                    Next
                End SyncLock
            End SyncLock
            onscreen = True
            ' dohistory is set to True on the same line just before MakeChange, the pairing used
            ' after each edit in this file.
            dohistory = True : MakeChange()
        End If
    End Sub

    ''' <summary>
    ''' Loads the first selected part's texture, material, opacity, colors and flags into the
    ''' material tools. Only matselection(0) is read, so when several parts are selected the
    ''' earliest key in the list wins.
    ''' </summary>
    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click 'Grab Material
        SyncLock matselection
            If matselection.Count > 0 Then
                Dim selectedpart As Integer = matselection(0)
                SyncLock monsterstuff.Objects
                    If Monsterstuff.Objects.ContainsKey(selectedpart) Then
                        ' The name is expected in the folder\file form given in
                        ' MaterialTextures_SelectedIndexChanged, so element 0 of the split is the
                        ' folder; for Rock\moss.dds that is Rock.
                        Dim textureName As String = TextureFactory.GetTextureInfo(Monsterstuff.Objects(selectedpart).Texture).Name
                        Dim textureFolderAndFile() As String = textureName.Split("\")
                        ' Assigning the folder name refills the texture list and selects its first
                        ' file, and that handler puts a new texture on matsphere, so the part's
                        ' texture is put on after it.
                        ComboBox2.SelectedItem = textureFolderAndFile(0)
                        seltexture = Monsterstuff.Objects(selectedpart).Texture
                        matsphere.SetTexture(seltexture)

                        ' Duplicate gives the tools a separate material, so later color and
                        ' opacity edits to selmat act on the copy instead of the part's own
                        ' material.
                        selmat = MFact.Duplicate(Monsterstuff.Objects(selectedpart).myMaterial)
                        matsphere.SetMaterial(selmat)

                        ' Opacity in tenths: 0.5 becomes 5 after VB rounds to the nearest integer.
                        ' The bar's ValueChanged handler then updates NumericUpDown1 and the
                        ' status label, and a value outside the bar's range throws.
                        HScrollBar1.Value = MFact.GetOpacity(selmat) * 10

                        ' Color.FromArgb(Integer) reads the value as packed alpha, red, green and
                        ' blue bytes, so GetIntColor's result is unpacked into a swatch color.
                        DiffuseMatSel.BackColor = System.Drawing.Color.FromArgb(MFact.GetDiffuse(selmat).GetIntColor)
                        EmmisiveMatSel.BackColor = System.Drawing.Color.FromArgb(MFact.GetEmissive(selmat).GetIntColor)

                        CheckBoxSkin.Checked = Monsterstuff.Objects(selectedpart).isskin
                        CheckBox3.Checked = Monsterstuff.Objects(selectedpart).isteam
                    End If
                End SyncLock
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' All four particle swatches share ParticleColorDialog, so each opens on the last color picked
    ''' on any of them; only OK changes the swatch.
    ''' </summary>
    Private Sub PictureBox7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox7.Click
        If ParticleColorDialog.ShowDialog() = DialogResult.OK Then
            PictureBox7.BackColor = ParticleColorDialog.Color
        End If
    End Sub

    Private Sub PictureBox8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox8.Click
        If ParticleColorDialog.ShowDialog() = DialogResult.OK Then
            PictureBox8.BackColor = ParticleColorDialog.Color
        End If
    End Sub

    Private Sub PictureBox9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox9.Click
        If ParticleColorDialog.ShowDialog() = DialogResult.OK Then
            PictureBox9.BackColor = ParticleColorDialog.Color
        End If
    End Sub

    Private Sub PictureBox10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox10.Click
        If ParticleColorDialog.ShowDialog() = DialogResult.OK Then
            PictureBox10.BackColor = ParticleColorDialog.Color
        End If
    End Sub

    ''' <summary>
    ''' Particle tab loop: general input, then particle input, then the camera move, and Base last,
    ''' so input read this tick affects this tick's camera and Base call.
    ''' </summary>
    Private Sub ParticleTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParticleTimer.Tick
        AllInput()
        ParticleInput()
        MoveTheCamera()
        Base()
    End Sub

    ''' <summary>
    ''' Same order as ParticleTimer_Tick, with SlideParticle in place of ParticleInput.
    ''' </summary>
    Private Sub ParticleSlideTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParticleSlideTimer.Tick
        AllInput()
        SlideParticle()
        MoveTheCamera()
        Base()
    End Sub

    ''' <summary>
    ''' Keeps NumericUpDown1 equal to the bar and shows the value in tenths: 7 shows as 0.7, with a
    ''' period because the load handler fixes the culture to en-US. A bar value outside
    ''' NumericUpDown1's range throws ArgumentOutOfRangeException.
    ''' </summary>
    Private Sub HScrollBar1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HScrollBar1.ValueChanged
        NumericUpDown1.Value = HScrollBar1.Value
        StatusLabel.Text = HScrollBar1.Value / 10.0F
    End Sub

    Private Sub Button27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button27.Click 'Test Emitter
        Dim newEmitter As New Emit
    End Sub

    Private Sub particles_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ParticlesTab.Leave

    End Sub

    ''' <summary>
    ''' Pushes the emitter settings into the selected particle under the Particles lock. MakeChange
    ''' runs even when selectedparticle is not a key in Particles.
    ''' </summary>
    Private Sub Button28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button28.Click 'apply emit
        SyncLock Particles
            If Particles.ContainsKey(selectedparticle) Then
                Particles.Item(selectedparticle).ApplyEmit()
            End If
            dohistory = True : MakeChange()
        End SyncLock
    End Sub

    ''' <summary>
    ''' The opposite direction of Button28_Click: GetEmit is called on the selected particle, and no
    ''' MakeChange call follows.
    ''' </summary>
    Private Sub Button29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button29.Click 'Grab emit settings
        SyncLock Particles
            If Particles.ContainsKey(selectedparticle) Then
                Particles.Item(selectedparticle).GetEmit()
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' A new SaveFileDialog is built each time; because SaveFileDialog1 is a WithEvents field,
    ''' assigning it moves the Handles SaveFileDialog1.FileOk hookup to the new dialog. Creations
    ''' are saved under a .png filter, the same format ToolStripButton4_Click reads with PNGLoader.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click 'Save File Button
        SaveFileDialog1 = New SaveFileDialog
        SaveFileDialog1.RestoreDirectory = True
        SaveFileDialog1.Filter = "Maker Files (*.png)|*.png"

        ' The starting folder follows Loader.FileType; any type other than Monster, Stuff or Block
        ' leaves InitialDirectory unset.
        Select Case Loader.FileType
            Case "Monster"
                SaveFileDialog1.InitialDirectory = AppPath & "\Creations\Monsters\"
            Case "Stuff", "Block"
                SaveFileDialog1.InitialDirectory = AppPath & "\Creations\Stuff\"
        End Select

        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Try
                ' Exceptions from SaveObject are shown in a message box and the form keeps
                ' running.
                SaveObject(SaveFileDialog1.FileName)
            Catch Ex As Exception
                MsgBox(Ex.Message)
            Finally
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Moves by one positionsnap step along +z; the five handlers below make the same call with the
    ''' other axes and signs.
    ''' </summary>
    Private Sub ButtonMoveZpos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMoveZpos.Click
        ControlMovement("z", positionsnap)
    End Sub

    Private Sub ButtonMoveZneg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMoveZneg.Click
        ControlMovement("z", -positionsnap)
    End Sub

    Private Sub ButtonMoveXpos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMoveXpos.Click
        ControlMovement("x", positionsnap)
    End Sub

    Private Sub ButtonMoveXneg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMoveXneg.Click
        ControlMovement("x", -positionsnap)
    End Sub

    Private Sub ButtonMoveYpos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMoveYpos.Click
        ControlMovement("y", positionsnap)
    End Sub

    Private Sub ButtonMoveYneg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMoveYneg.Click
        ControlMovement("y", -positionsnap)
    End Sub

    ''' <summary>
    ''' Rotation buttons pass an axis code and plus or minus RotationSnap to ControlRotation.
    ''' </summary>
    Private Sub Button48_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button48.Click 'CSZ+
        ControlRotation("csz", RotationSnap)
    End Sub

    Private Sub Button47_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button47.Click 'CSZ-
        ControlRotation("csz", -RotationSnap)
    End Sub

    Private Sub Button46_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button46.Click
        ControlRotation("csx", -RotationSnap)
    End Sub

    Private Sub Button49_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button49.Click
        ControlRotation("csx", RotationSnap)
    End Sub

    Private Sub Button45_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button45.Click 'csy+
        ControlRotation("csy", RotationSnap)
    End Sub

    Private Sub Button44_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button44.Click 'csy-
        ControlRotation("csy", -RotationSnap)
    End Sub

    ''' <summary>
    ''' Scale buttons pass an axis or "all" with plus or minus ScaleSnap; VB names are not
    ''' case-sensitive, so controlscale and ControlScale call the same method.
    ''' </summary>
    Private Sub Button54_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button54.Click
        controlscale("x", ScaleSnap)
    End Sub

    Private Sub Button53_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button53.Click
        controlscale("x", -ScaleSnap)
    End Sub

    Private Sub Button52_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button52.Click
        controlscale("z", ScaleSnap)
    End Sub

    Private Sub Button51_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button51.Click
        controlscale("y", ScaleSnap)
    End Sub

    Private Sub Button55_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button55.Click
        controlscale("z", -ScaleSnap)
    End Sub

    Private Sub Button50_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button50.Click
        controlscale("y", -ScaleSnap)
    End Sub

    Private Sub Button57_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button57.Click
        ControlScale("all", ScaleSnap)
    End Sub

    Private Sub Button56_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button56.Click
        ControlScale("all", -ScaleSnap)
    End Sub

    ''' <summary>
    ''' Mirror buttons pass only an axis to ControlMirror, with no step size.
    ''' </summary>
    Private Sub Button60_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button60.Click
        ControlMirror("z")
    End Sub

    Private Sub Button59_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button59.Click
        ControlMirror("x")
    End Sub

    Private Sub Button58_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button58.Click
        controlmirror("y")
    End Sub

    ''' <summary>
    ''' Adds 10 to FocusHeight; Button4_Click subtracts 10, so one click of each returns it to where
    ''' it was.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        FocusHeight += 10
    End Sub

    Private Sub SaveFileDialog1_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SaveFileDialog1.FileOk

    End Sub

    ''' <summary>
    ''' Passes every message to the base form unchanged.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Opens a creation only after a file is chosen, so cancelling leaves the current one
    ''' untouched. The current monster and history are cleared and a new one started before
    ''' PNGLoader fills it, and then updatetriangles runs on the loaded parts.
    ''' </summary>
    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        SyncLock Monsterstuff.Objects

            OpenFileDialog1 = New OpenFileDialog
            OpenFileDialog1.Filter = "Maker Files (*.png)|*.png"
            OpenFileDialog1.InitialDirectory = AppPath & "\Creations"
            If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                Try
                    monsterstuff.ClearMonster() : ClearHistory()
                    startnewmonster()
                    PNGLoader(OpenFileDialog1.FileName)
                    updatetriangles()
                    ' FileType is normalized after loading: Monster stays, Stuff and Block both
                    ' become Block, and anything else becomes Item, so ComboBox1 gets one of those
                    ' three values.
                    Select Case Loader.FileType
                        Case "Monster"

                        Case "Stuff", "Block"
                            Loader.FileType = "Block"

                        Case Else
                            Loader.FileType = "Item"
                    End Select

                    ' When this changes the selection, ComboBox1_SelectedIndexChanged runs and
                    ' writes FileType back and, once startup is done, calls SetFileTypeStuff.
                    ComboBox1.SelectedItem = Loader.FileType

                    endParticles()

                Catch Ex As Exception
                    ' A failure in any step is shown in a message box, and whatever steps ran
                    ' before it stay done.
                    MsgBox(Ex.Message)
                Finally

                End Try
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Startup order: record the app path and fix the culture, then run start, sound setup and
    ''' startnewmonster before Timer1 begins, so every step is done before the first tick. The
    ''' culture is set to en-US with user overrides off, so numbers are parsed and shown with a
    ''' period whatever the machine's settings are.
    ''' </summary>
    Private Sub MakerDisplay_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load 'form loader
        appPath = My.Application.Info.DirectoryPath
        ' intialize the DotNet Thread object for the current thread (represents "UI" 
        ' thread) such that it will use the UI computer's regional settings (e.g. when 
        ' parsing Double values that the user enters into a dialog box).
        Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US", False)

        Call start()

        SoundInitialization()

        startnewmonster()

        Timer1.Start()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click 'idle
        SelectandstartAni(WorkingAni.idle)
    End Sub

    ''' <summary>
    ''' slot indexes Anis. The buttons pass 0 for idle, 1 for walk and 2 to 5 for the attacks. Other
    ''' timers are stopped and the editing tools are hidden while the animation panel is shown.
    ''' </summary>
    Public Sub SelectandstartAni(ByVal slot As Integer)
        ' selectobject(0) runs and the slot is stored in CurrentAnimation before anything else;
        ' Button25_Click later saves back into Anis at that index.
        selectobject(0)
        CurrentAnimation = slot
        stopothertimers()

        Panel1.Visible = True
        ToolStrip1.Visible = False
        TabControl1.Visible = False

        StartAnimation()
        AnimateTimer.Start()

        ' LoadAnimation gets the stored text for the slot, the same text Button25_Click writes and
        ' the delete buttons replace with "none".
        LoadAnimation(Anis(slot))
    End Sub

    ''' <summary>
    ''' Playback loop: advance the playback, read input, move the camera, then draw with
    ''' PlaybackRender in place of Base.
    ''' </summary>
    Private Sub PlaybackTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PlaybackTimer.Tick
        PlaybackUpdate()

        AllInput()

        MoveTheCamera()

        PlaybackRender()

    End Sub

    ''' <summary>
    ''' Animation editor loop, the same steps as the particle loops with AnimationInput, run while
    ''' holding the Objects lock for the whole tick.
    ''' </summary>
    Private Sub AnimateTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnimateTimer.Tick 'Animation Tool Loop
        SyncLock Monsterstuff.Objects
            AllInput()

            MoveTheCamera()

            AnimationInput()

            Base()

        End SyncLock
    End Sub

    ''' <summary>
    ''' Leaves the animator without saving: ends playback if it is running, stops both animation
    ''' timers, restores the editing UI and restarts Timer1. Button25_Click does the same after
    ''' storing the animation.
    ''' </summary>
    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click 'Leave Animator
        Button24.Text = "PLAY" ' this resets the button back to its default settings.
        ' Endplayback is only called while PlaybackTimer is enabled, so it does not run when
        ' playback was never started.
        If PlaybackTimer.Enabled Then
            Endplayback()
        End If
        PlaybackTimer.Stop()
        AnimateTimer.Stop()
        Panel1.Visible = False
        ToolStrip1.Visible = True
        TabControl1.Visible = True
        Timer1.Start()
        CurrentFrame = 0
        checkanimationdata()
        ' Frame 0 is replaced with a copy of BaseFrame and getFrame(0) shows it, so the editor
        ' returns to the base frame.
        Frames(0) = BaseFrame.Dupe(0)
        getFrame(0)
    End Sub

    ''' <summary>
    ''' Writes SaveAnimation's text to a .mpa file. Unlike Button25_Click, this leaves Anis
    ''' unchanged.
    ''' </summary>
    Private Sub Button23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button23.Click 'Save Animation
        SaveFileDialog1.RestoreDirectory = True
        SaveFileDialog1.Filter = "Monster Planet Animation (*.mpa)|*.mpa"

        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Try
                File.WriteAllText(SaveFileDialog1.FileName, SaveAnimation())

            Catch Ex As Exception
                MsgBox(Ex.Message)
            Finally
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reads the whole .mpa file as text and hands it to LoadAnimation, the same text form
    ''' SaveAnimation produces.
    ''' </summary>
    Private Sub Button22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button22.Click 'Load Animation
        SyncLock Monsterstuff.Objects

            OpenFileDialog1.Filter = "Monster Planet Animation (*.mpa)|*.mpa"
            OpenFileDialog1.RestoreDirectory = True
            If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                Try
                    'reads in all the savefile data and distributes it to the appropriate variables
                    Dim myData As String, myReader As StreamReader
                    myReader = New StreamReader(OpenFileDialog1.FileName)
                    myData = myReader.ReadToEnd
                    myReader.Close()
                    LoadAnimation(myData)
                Catch Ex As Exception
                    MsgBox(Ex.Message)
                Finally

                End Try
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Toggles between playback and editing so that only one of PlaybackTimer and AnimateTimer runs
    ''' at a time; the button text names the next action.
    ''' </summary>
    Private Sub Button24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button24.Click 'Playback
        If PlaybackTimer.Enabled Then
            Endplayback()
            PlaybackTimer.Stop()
            AnimateTimer.Start()
            Button24.Text = "PLAY"
        Else
            StartPlayback()
            PlaybackTimer.Start()
            AnimateTimer.Stop()
            Button24.Text = "STOP"
        End If
    End Sub

    ''' <summary>
    ''' Copyframe holds a duplicate, so later edits to the current frame do not change the copy.
    ''' </summary>
    Private Sub Button21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button21.Click 'Copy Frame
        Copyframe = Frames(CurrentFrame).Dupe(CurrentFrame)
    End Sub

    Private Sub Button20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button20.Click 'Paste Frame
        ' Each paste duplicates again with the target index, so one copy can be pasted to several
        ' frames without them sharing data; getFrame then shows the pasted frame.
        Frames(CurrentFrame) = Copyframe.Dupe(CurrentFrame)
        getFrame(CurrentFrame)
    End Sub

    Private Sub Button19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button19.Click 'Reset Frame
        ' Resets the frame to a copy of BaseFrame and redraws it through getFrame.
        Frames(CurrentFrame) = BaseFrame.Dupe(CurrentFrame)
        getFrame(CurrentFrame)
    End Sub

    ''' <summary>
    ''' Each animation button passes its WorkingAni member to SelectandstartAni, which loads the
    ''' text stored in Anis at that index.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click 'WALK 
        SelectandstartAni(WorkingAni.walk)
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click 'Action B
        SelectandstartAni(WorkingAni.b)
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click 'Action A
        SelectandstartAni(WorkingAni.a)
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click 'Trick
        SelectandstartAni(WorkingAni.trick)
    End Sub

    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click 'Death
        SelectandstartAni(WorkingAni.die)
    End Sub

    Private Sub ToolStripButton2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        Dim mresult As MsgBoxResult
        ' Only OK clears anything; Cancel leaves the creation as it was.
        mresult = MsgBox("Anything Unsaved will be gone forever... " & vbCrLf & _
                         "        :(", MsgBoxStyle.OkCancel, "Hey Listen!")
        If mresult = MsgBoxResult.Ok Then
            ' Clears the monster, resets the name box and bald, rechecks the animation data and
            ' unlocks editing.
            monsterstuff.ClearMonster() : TextBox1.Text = "New Thingy" : bald = False
            checkanimationdata()
            setlock(False)
        End If
    End Sub


    ''' <summary>
    ''' Only unlocks, and only after Yes; when the creation is already unlocked the click does
    ''' nothing, as the hover text says.
    ''' </summary>
    Private Sub lockbutton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lockbutton.Click
        If islocked = True Then
            Dim myresult As MsgBoxResult
            myresult = MsgBox("This Creation is Locked because it contains Animation Information," & vbCrLf & _
                              "If you unlock it and change something, its going to muck up the animation..." & vbCrLf & _
                              "you still want to unlock?", MsgBoxStyle.YesNo, "Uh oh, you sure?")
            If myresult = MsgBoxResult.Yes Then
                setlock(False)
            End If
        End If

    End Sub

    Private Sub lockbutton_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles lockbutton.MouseHover
        If islocked = True Then
            helplabel.Text = "This will make the creation editable again :O"
        Else
            helplabel.Text = "This doesnt do anything while in editable mode :P"
        End If
    End Sub

    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call intrecorder()
        dohistory = True : MakeChange()
    End Sub

    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call PlaySound()
    End Sub
    Private Sub Undo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Undo.Click
        ' Undo and redo go through Egads.
        Egads.Undo()
    End Sub

    ''' <summary>
    ''' Stores the edited animation in its slot and writes a copy to temp-&lt;slot&gt;.mpa, then
    ''' leaves the animator the same way Button17_Click does. The path is relative, so the file
    ''' lands in the process's current directory, e.g. temp-1.mpa for the walk slot.
    ''' </summary>
    Private Sub Button25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button25.Click 'Animation Save Continue
        Button24.Text = "PLAY" ' this resets the button back to its default settings.
        If PlaybackTimer.Enabled Then
            Endplayback()
        End If
        PlaybackTimer.Stop()
        AnimateTimer.Stop()
        Dim d As String = SaveAnimation()
        Anis(CurrentAnimation) = d
        ' The same string d goes to both Anis and the file, so the temp copy matches what is kept
        ' in memory.
        File.WriteAllText("temp-" & CurrentAnimation.ToString & ".mpa", d)

        Panel1.Visible = False
        ToolStrip1.Visible = True
        TabControl1.Visible = True
        Timer1.Start()
        CurrentFrame = 0
        checkanimationdata()
        Frames(0) = BaseFrame.Dupe(0)
        getFrame(0)
    End Sub

    Private Sub TrackBar4_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar4.Scroll
        ' Sets only the current frame's Speed from the track bar.
        Frames(CurrentFrame).Speed = TrackBar4.Value
    End Sub

    Private Sub TrackBar3_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar3.Scroll
        ' Scrubbing works only in edit mode; during playback AnimateTimer is stopped, so the bar
        ' leaves CurrentFrame alone.
        If AnimateTimer.Enabled Then
            CurrentFrame = TrackBar3.Value
            getFrame(CurrentFrame)
        End If
    End Sub

    Private Sub Button26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button26.Click
        Dim rez As MsgBoxResult
        ' Each delete button marks its slot with the text "none" after Yes; checkanimationdata and
        ' MakeChange run whichever answer is given.
        rez = MsgBox("Delete Idle Animation?", MsgBoxStyle.YesNo, "Hey, Listen!")
        If rez = MsgBoxResult.Yes Then
            Anis(WorkingAni.idle) = "none"
        End If
        checkanimationdata()
        dohistory = True : MakeChange()
    End Sub

    Private Sub Button30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button30.Click
        Dim rez As MsgBoxResult
        rez = MsgBox("Delete Walk Animation?", MsgBoxStyle.YesNo, "Hey, Listen!")
        If rez = MsgBoxResult.Yes Then
            Anis(WorkingAni.walk) = "none"
        End If
        checkanimationdata()
        dohistory = True : MakeChange()
    End Sub

    Private Sub Button31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button31.Click
        Dim rez As MsgBoxResult
        rez = MsgBox("Delete B Animation?", MsgBoxStyle.YesNo, "Hey, Listen!")
        If rez = MsgBoxResult.Yes Then
            Anis(WorkingAni.b) = "none"
        End If
        checkanimationdata()
        dohistory = True : MakeChange()
    End Sub

    Private Sub Button34_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button34.Click
        Dim rez As MsgBoxResult
        rez = MsgBox("Delete A Animation?", MsgBoxStyle.YesNo, "Hey, Listen!")
        If rez = MsgBoxResult.Yes Then
            Anis(WorkingAni.a) = "none"
        End If
        checkanimationdata()
        dohistory = True : MakeChange()
    End Sub

    Private Sub Button33_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button33.Click
        Dim rez As MsgBoxResult
        rez = MsgBox("Delete Trick Animation?", MsgBoxStyle.YesNo, "Hey, Listen!")
        If rez = MsgBoxResult.Yes Then
            Anis(WorkingAni.trick) = "none"
        End If
        checkanimationdata()
        dohistory = True : MakeChange()
    End Sub

    Private Sub Button32_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button32.Click
        Dim rez As MsgBoxResult
        rez = MsgBox("Delete Death Animation?", MsgBoxStyle.YesNo, "Hey, Listen!")
        If rez = MsgBoxResult.Yes Then
            Anis(WorkingAni.die) = "none"
        End If
        checkanimationdata()
        dohistory = True : MakeChange()
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' ShowAvatar follows the check box directly.
        ShowAvatar = CheckBox1.Checked
    End Sub

    Private Sub MakerDisplay_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub Display_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Display.Paint

        If startedup = True Then

        End If
    End Sub

    ''' <summary>
    ''' Adds every part key to matselection, skipping keys already there, so no key is listed twice.
    ''' </summary>
    Private Sub Button37_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button37.Click
        SyncLock monsterstuff.Objects
            For Each part In monsterstuff.Objects
                SyncLock matselection
                    If Not matselection.Contains(part.Key) Then
                        matselection.Add(part.Key)
                    End If
                End SyncLock
            Next
        End SyncLock
    End Sub

    ''' <summary>
    ''' Removes each part key from matselection and then clears the list, so keys that are no longer
    ''' in Objects are dropped too.
    ''' </summary>
    Private Sub Button35_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button35.Click
        SyncLock monsterstuff.objects
            For Each part In Monsterstuff.Objects
                SyncLock matselection
                    If matselection.Contains(part.Key) Then
                        matselection.Remove(part.Key)
                    End If
                End SyncLock
            Next
            matselection.Clear()
        End SyncLock
    End Sub

    Private Sub Button18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button18.Click
        SmoothAni()
    End Sub

    Private Sub Button61_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button61.Click
        smoothcurrentframe()
    End Sub

    Private Sub Button62_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button62.Click

    End Sub

    Private Sub WalkAroundTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WalkAroundTimer.Tick

    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' Loader.FileType always follows the combo, but SetFileTypeStuff only runs once startedup
        ' is True, so a selection made before startup only records the type.
        Loader.FileType = ComboBox1.SelectedItem
        If startedup = True Then
            SetFileTypeStuff()
        End If

    End Sub

    Private Sub redo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles redo.Click
        Egads.Redo()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Each zoom click moves autocamzoomplus by a fifth of zzoom, so the step grows with zzoom:
        ' with zzoom 50 the step is 10. Button2_Click subtracts it and Button1_Click adds it.
        autocamzoomplus = autocamzoomplus - (zzoom * 0.2)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        autocamzoomplus = autocamzoomplus + (zzoom * 0.2)
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        FocusHeight -= 10
    End Sub

    Private Sub Button38_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button38.Click 'reset part
        ResetSelectedPart()
    End Sub

    Private Sub Button63_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button63.Click

    End Sub
End Class
