Imports MTV3D65
Imports System.IO
Imports System.Text
Module Loader
    'Use Tv_Artist to create the creatures
    Public LoadedPic As Integer
    Public FileType As String = "Monster"
    Public Creator, ObjectName, FileName, MonsterScale As String

    Public Anis() As String
    Public oldtype As String = "none"
    Public ishat, bald As Boolean
    Public bitguyhat As TVMesh ' Make a mesh without using editor
    Public bitguysword As TVMesh
    Public Sub PNGLoader(ByVal file As String)
        Try
            'Go do the texture comp

            Dim startd As Boolean
            Dim spart As Boolean
            LoadedPic = TextureFactory.LoadTexture(file)
            FileName = file
            Dim startdata As String = ""
            Dim Sfile As String = ""
            If System.IO.File.Exists(FileName) = True Then
                Dim windows1252 As Encoding = Encoding.GetEncoding("windows-1252")
                Dim fs As New FileStream(FileName, FileMode.Open)
                Dim sr As New StreamReader(fs, windows1252)
                While sr.Peek() >= 0
                    Dim lines As String = sr.ReadLine
                    If startd = False Then
                        ' The same file was just loaded as a texture. Its design text starts after
                        ' a line beginning with StartData, and that marker line itself is not
                        ' kept.
                        If lines.StartsWith("StartData") Then
                            startd = True
                            spart = False
                        End If
                    Else
                        startdata &= lines & vbNewLine
                    End If
                    ' startdata keeps collecting after SoundData, so the sound lines also land in
                    ' the last "~" field. Reaching StartData stops sound collection until another
                    ' SoundData line appears.
                    If spart = False Then
                        If lines.StartsWith("SoundData") Then
                            spart = True
                        End If
                    Else
                        Sfile &= lines & vbNewLine
                    End If
                End While

                sr.Close()
            End If

            ' The fields are 0 name, 1 creator, 2 type and 3 object text. Monster adds animations
            ' in 4, Stuff and Block keep the scale in 5, and hats keep a slot number in 5. With no
            ' StartData line the split yields one field, so filedata(1) throws into the handler
            ' below.
            Dim filedata() As String = startdata.Split("~"c)
            'filedata(0) Object Name, filedata(1) Creator

            'filedata(2) filetype
            ObjectName = filedata(0)
            Creator = filedata(1)
            FileType = filedata(2)
            MakerDisplay.TextBox1.Text = ObjectName
            MakerDisplay.TextBox2.Text = Creator

            Select Case FileType
                Case "Monster" ' This is a monsterobject
                    'filedata(3) object file
                    LoadObject(filedata(3))

                    'filedata(4) animation file
                    storeAnimations(filedata(4))


                    LoadSound(Sfile)

                    ' So set the moster scale
                    If filedata.Length > 6 Then
                        MonsterScale = filedata(6)
                    End If
                    ' Val gives 0 for empty or non-numeric text, so such a scale falls back to
                    ' "1".
                    If Val(MonsterScale) = 0 Then
                        MonsterScale = "1"
                    End If

                Case "Stuff", "Block"
                    LoadObject(filedata(3))
                    MonsterScale = filedata(5)
                    If Val(MonsterScale) = 0 Then
                        MonsterScale = "1"
                    End If

                Case Else ' So a hat thing 
                    LoadObject(filedata(3))
                    ' Only a record of exactly six fields carries a slot, in field 5. A value other
                    ' than 0, 1 or 2 leaves the radio buttons as they were.
                    If filedata.Length = 6 Then

                        Select Case Val(filedata(5))
                            Case 0
                                MakerDisplay.RadioButton1.Checked = True
                            Case 1
                                MakerDisplay.RadioButton2.Checked = True
                            Case 2
                                MakerDisplay.RadioButton3.Checked = True
                        End Select

                    Else
                        MakerDisplay.RadioButton1.Checked = True
                    End If

            End Select

            ' Hats never set MonsterScale, so here it still holds what the previous load left. If
            ' that reads as 0, the model gets scale 1.
            Dim theScale As Single = Val(MonsterScale)
            If theScale = 0 Then theScale = 1
            MakerDisplay.LabelScale.Text = "Scale: " & theScale
            ' The bar works in quarter steps, so a scale of 1.5 puts it at 6.
            MakerDisplay.ScaleBar.Value = theScale * 4
            Setscale(theScale)
            dohistory = True : MakeChange()


        Catch ex As Exception
            ' Any failure lands here, possibly after LoadObject has already added parts to the
            ' scene.
            MsgBox("loadfail")
        End Try
    End Sub
    Public Sub Import(ByVal file As String)
        Dim startd As Boolean
        Dim spart As Boolean
        Dim startdata As String = ""
        Dim Sfile As String = ""
        If System.IO.File.Exists(file) = True Then
            Dim windows1252 As Encoding = Encoding.GetEncoding("windows-1252")
            Dim fs As New FileStream(file, FileMode.Open)
            Dim sr As New StreamReader(fs, windows1252)
            While sr.Peek() >= 0
                Dim lines As String = sr.ReadLine
                If startd = False Then
                    If lines.StartsWith("StartData") Then
                        startd = True
                        spart = False
                    End If
                Else
                    startdata &= lines & vbNewLine
                End If
                If spart = False Then
                    If lines.StartsWith("SoundData") Then
                        spart = True
                    End If
                Else
                    Sfile &= lines & vbNewLine
                End If
            End While

            sr.Close()
        End If

        Dim filedata() As String = startdata.Split("~"c)
        ' Only the object text is used. There is no handler here, so a missing file leaves
        ' startdata empty and filedata(3) throws to the caller.
        ImportObject(filedata(3))

    End Sub

    Public Sub LoadObject(ByVal filestr As String)
        ' The table stays locked for the whole rebuild, so code that locks the same table, such as
        ' ClearOut, waits until parts and emitters are connected.
        SyncLock monsterstuff.Objects


            Dim dofile As StringReader = New StringReader(filestr)


            Dim filetype As String

            'What Type of file? Or skip it...
            dofile.ReadLine()
            ' The first line was skipped; this one is the part count, and Val turns a bad count
            ' into 0 parts.
            Dim objectcount As Integer = Fix(Val(dofile.ReadLine))
            Dim objectc As Integer
            Dim partKey, parentKey As Integer
            Dim tmp As String
            Dim pos As TV_3DVECTOR
            Dim quat As TV_3DQUATERNION
            Dim sca As TV_3DVECTOR
            ' Each part record is a fixed run of lines: key, parent, actor file, colours, texture,
            ' position, rotation, scale, bone count and bones. Reads must stay in this order.
            For objectc = 1 To objectcount
                'Get the stuff and parent #
                'Import it, set it and connect it.
                partKey = Fix(Val(dofile.ReadLine()))
                parentKey = Fix(Val(dofile.ReadLine))
                Dim astuff As New things(partKey)
                tmp = dofile.ReadLine
                astuff.ActorCreate(AppPath & "\TVA\" & tmp)
                astuff.filename = tmp
                'get the materials
                Dim mats() As String
                Dim make, teamstr, ddsstring As String
                teamstr = dofile.ReadLine
                ddsstring = dofile.ReadLine
                Dim alight As Integer
                seltexture = TextureFactory.LoadTexture(AppPath & "\DDS\" & ddsstring, ddsstring)
                ' A texture that did not register under its name falls back to blanktexture.
                If TextureFactory.TextureExists(ddsstring) Then
                    astuff.Texture = seltexture
                Else
                    astuff.Texture = blanktexture
                End If

                alight = MFact.CreateLightMaterial(1, 1, 1)
                'teamstring has the color stuff now and the team
                Dim slice() As String = teamstr.Split("/"c)
                If slice.Length = 3 Then
                    Select Case slice(2)
                        Case "True"
                            astuff.isskin = True
                        Case "Team"
                            astuff.isteam = True
                        Case Else
                            astuff.isskin = False
                    End Select
                End If
                mats = slice(0).Split(":"c)
                ' Colours go through CSng, which follows the current culture, while positions use
                ' Val, which always reads "." as the decimal point.
                MFact.SetDiffuse(alight, CSng(mats(0)), (mats(1)), (mats(2)), (mats(3)))
                MFact.SetSpecular(alight, 0, 0, 0)
                mats = slice(1).Split(":"c)
                MFact.SetEmissive(alight, CSng(mats(0)), CSng(mats(1)), CSng(mats(2)), CSng(mats(3)))
                astuff.myMaterial = alight
                'get position
                make = dofile.ReadLine
                mats = make.Split(":"c)
                pos = New TV_3DVECTOR(Val(mats(0)), Val(mats(1)), Val(mats(2)))
                astuff.Position = pos

                'get quaternion
                tmp = dofile.ReadLine
                Dim quatFields() As String = tmp.Split(":"c)
                quat = New TV_3DQUATERNION(Val(quatFields(0)), Val(quatFields(1)), Val(quatFields(2)), Val(quatFields(3)))
                ' Saved components are rounded text, so normalizing restores unit length before
                ' the rotation is applied.
                tvMath.TVQuaternionNormalize(quat, quat)
                astuff.Quaternion = quat

                'get scale
                make = dofile.ReadLine
                mats = make.Split(":"c)
                sca = New TV_3DVECTOR(Val(mats(0)), Val(mats(1)), Val(mats(2)))
                astuff.A.SetScale(sca.x, sca.y, sca.z)
                Dim bonecount As Integer = Val(dofile.ReadLine)
                Dim boneindex As Integer
                Dim name As String
                If bonecount >= 1 Then
                    For boneindex = 1 To bonecount
                        name = dofile.ReadLine
                        ' Bones are matched by name on the loaded actor, so ids follow the actor
                        ' file rather than the order in the save.
                        Dim bid As Integer = astuff.A.GetBoneID(name)
                        make = dofile.ReadLine
                        mats = make.Split(":"c)
                        pos = New TV_3DVECTOR(Val(mats(0)), Val(mats(1)), Val(mats(2)))
                        astuff(bid) = pos

                        'get quaternion
                        tmp = dofile.ReadLine
                        quatFields = tmp.Split(":"c)
                        quat = New TV_3DQUATERNION(Val(quatFields(0)), Val(quatFields(1)), Val(quatFields(2)), Val(quatFields(3)))
                        tvMath.TVQuaternionNormalize(quat, quat)
                        astuff.bonequat(bid) = quat

                        'get scale
                        make = dofile.ReadLine
                        mats = make.Split(":"c)
                        sca = New TV_3DVECTOR(Val(mats(0)), Val(mats(1)), Val(mats(2)))
                        astuff.bonescale(bid) = sca
                    Next
                End If


                ' The base is stored before the parent is set, and the connect pass below calls
                ' restoreBase to return to it after attaching.
                astuff.setbase()
                astuff.Parent = parentKey
                Base()
            Next 'stuff
            ' Assigning the line to an Integer throws on a blank or non-numeric line, unlike the
            ' Val reads around it.
            objectc = dofile.ReadLine
            'Now the emitter part
            'Since readname is just teh part id, read it too.
            Dim parent As Integer
            Dim partid As Integer
            Dim emit As Emit
            ' The upper bound is evaluated once before the first pass, so using objectc as both
            ' counter and limit still runs once per emitter.
            For objectc = 1 To objectc
                Dim mats() As String
                Dim make As String
                parent = Val(dofile.ReadLine)
                emit = New Emit(dofile.ReadLine)


                'get position
                make = dofile.ReadLine
                mats = make.Split(":"c)
                pos = New TV_3DVECTOR(Val(mats(0)), Val(mats(1)), Val(mats(2)))
                emit.Position = pos

                'get quaternion
                tmp = dofile.ReadLine
                Dim quatFields() As String = tmp.Split(":"c)
                quat = New TV_3DQUATERNION(Val(quatFields(0)), Val(quatFields(1)), Val(quatFields(2)), Val(quatFields(3)))
                tvMath.TVQuaternionNormalize(quat, quat)
                emit.Quaternion = quat

                'get scale
                make = dofile.ReadLine
                ' This line must still be read so the next emitter record starts at its parent
                ' line.
                mats = make.Split(":"c)
                sca = New TV_3DVECTOR(Val(mats(0)), Val(mats(1)), Val(mats(2)))


                'So what is the place where the object is to arrive
                'AND arm A Sorry

                emit.SetBase()
                emit.Parent = parent
            Next
            
            ' Parents are linked only after every part exists, because a child's record can come
            ' before its parent's. A parent key not found in the table leaves the part unattached.
            For Each obj As KeyValuePair(Of Integer, things) In monsterstuff.Objects
                If obj.Value.Parent <> 0 And monsterstuff.Objects.ContainsKey(obj.Value.Parent) Then
                    obj.Value.ConnectTo(monsterstuff.Objects(obj.Value.Parent))
                    obj.Value.restoreBase()
                End If
                Base()
            Next

            ' Every emitter in the table is reattached and restored, not just the ones read from
            ' this text. An emitter whose parent key is missing is still restored, but stays
            ' unattached.
            For Each particle As KeyValuePair(Of Integer, Emit) In Effectparticles.Particles
                If monsterstuff.Objects.ContainsKey(particle.Value.Parent) Then
                    particle.Value.ConnectTo(monsterstuff.Objects(particle.Value.Parent))
                End If
                particle.Value.RestoreBase()
                particle.Value.emesh.Update()
                Base()
            Next

            dofile.Close()
        End SyncLock
        dohistory = False



    End Sub
    Public Sub ImportObject(ByVal filestr As String)
        ' This is taken before the lock and added to every imported key, so imported parts get
        ' keys after the existing count instead of reusing the file's own numbers.
        Dim keyOffset As Integer = monsterstuff.wobjectcount
        Dim oldParticleCount As Integer = Effectparticles.ParticleCount
        SyncLock monsterstuff.Objects


            Dim dofile As StringReader = New StringReader(filestr)


            Dim filetype As String

            'What Type of file? Or skip it...
            dofile.ReadLine()
            Dim objectcount As Integer = Fix(Val(dofile.ReadLine))
            Dim objectc As Integer
            Dim partKey, parentKey As Integer
            Dim tmp As String
            Dim pos As TV_3DVECTOR
            Dim quat As TV_3DQUATERNION
            Dim sca As TV_3DVECTOR
            For objectc = 1 To objectcount
                'Get the stuff and parent #
                'Import it, set it and connect it.
                ' VB's + with a string and a number adds numerically, so an id line "3" with
                ' keyOffset 12 gives key 15. A non-numeric id line throws here instead of reading
                ' as 0.
                partKey = Fix(Val(dofile.ReadLine() + keyOffset))
                parentKey = Fix(Val(dofile.ReadLine))
                ' Parent 0 marks a root part and must stay 0. Other parents get the same offset as
                ' the keys, so file parent 1 becomes 13 when keyOffset is 12.
                If parentKey <> 0 Then
                    parentKey = parentKey + keyOffset
                End If

                Dim astuff As New things(partKey)
                tmp = dofile.ReadLine
                astuff.ActorCreate(AppPath & "\TVA\" & tmp)
                astuff.filename = tmp
                'get the materials
                Dim mats() As String
                Dim make, teamstr, ddsstring As String
                teamstr = dofile.ReadLine
                ddsstring = dofile.ReadLine
                Dim alight As Integer
                seltexture = TextureFactory.LoadTexture(AppPath & "\DDS\" & ddsstring, ddsstring, -1, -1)
                If TextureFactory.TextureExists(ddsstring) Then
                    astuff.Texture = seltexture
                Else
                    astuff.Texture = blanktexture
                End If

                alight = MFact.CreateLightMaterial(1, 1, 1)
                'teamstring has the color stuff now and the team
                Dim slice() As String = teamstr.Split("/"c)
                If slice.Length = 3 Then
                    Select Case slice(2)
                        Case "True"
                            astuff.isskin = True
                        Case "Team"
                            astuff.isteam = True
                        Case Else
                            astuff.isskin = False
                    End Select
                End If
                mats = slice(0).Split(":"c)
                MFact.SetDiffuse(alight, CSng(mats(0)), (mats(1)), (mats(2)), (mats(3)))
                mats = slice(1).Split(":"c)
                MFact.SetEmissive(alight, CSng(mats(0)), CSng(mats(1)), CSng(mats(2)), CSng(mats(3)))
                astuff.myMaterial = alight
                'get position
                make = dofile.ReadLine
                mats = make.Split(":"c)
                pos = New TV_3DVECTOR(Val(mats(0)), Val(mats(1)), Val(mats(2)))
                astuff.Position = pos

                'get quaternion
                tmp = dofile.ReadLine
                Dim quatFields() As String = tmp.Split(":"c)
                quat = New TV_3DQUATERNION(Val(quatFields(0)), Val(quatFields(1)), Val(quatFields(2)), Val(quatFields(3)))
                astuff.Quaternion = quat

                'get scale
                make = dofile.ReadLine
                mats = make.Split(":"c)
                sca = New TV_3DVECTOR(Val(mats(0)), Val(mats(1)), Val(mats(2)))
                astuff.A.SetScale(sca.x, sca.y, sca.z)
                Dim bonecount As Integer = Val(dofile.ReadLine)
                Dim boneindex As Integer
                Dim name As String
                If bonecount >= 1 Then
                    For boneindex = 1 To bonecount
                        name = dofile.ReadLine
                        Dim bid As Integer = astuff.A.GetBoneID(name)
                        make = dofile.ReadLine
                        mats = make.Split(":"c)
                        pos = New TV_3DVECTOR(Val(mats(0)), Val(mats(1)), Val(mats(2)))
                        astuff(bid) = pos

                        'get quaternion
                        tmp = dofile.ReadLine
                        quatFields = tmp.Split(":"c)
                        quat = New TV_3DQUATERNION(Val(quatFields(0)), Val(quatFields(1)), Val(quatFields(2)), Val(quatFields(3)))
                        astuff.bonequat(bid) = quat

                        'get scale
                        make = dofile.ReadLine
                        mats = make.Split(":"c)
                        sca = New TV_3DVECTOR(Val(mats(0)), Val(mats(1)), Val(mats(2)))
                        astuff.bonescale(bid) = sca
                    Next
                End If


                astuff.setbase()
                astuff.Parent = parentKey
                Base()
            Next 'stuff
            objectc = dofile.ReadLine
            'Now the emitter part
            'Since readname is just teh part id, read it too.
            Dim parent As Integer
            Dim partid As Integer
            Dim emit As Emit
            For objectc = 1 To objectc
                Dim mats() As String
                Dim make As String
                parent = Val(dofile.ReadLine)
                If parent <> 0 Then parent = parent + keyOffset
                emit = New Emit(dofile.ReadLine)


                'get position
                make = dofile.ReadLine
                mats = make.Split(":"c)
                pos = New TV_3DVECTOR(Val(mats(0)), Val(mats(1)), Val(mats(2)))
                emit.Position = pos

                'get quaternion
                tmp = dofile.ReadLine
                Dim quatFields() As String = tmp.Split(":"c)
                quat = New TV_3DQUATERNION(Val(quatFields(0)), Val(quatFields(1)), Val(quatFields(2)), Val(quatFields(3)))
                emit.Quaternion = quat

                'get scale
                make = dofile.ReadLine
                mats = make.Split(":"c)
                sca = New TV_3DVECTOR(Val(mats(0)), Val(mats(1)), Val(mats(2)))


                'So what is the place where the object is to arrive
                'AND arm A Sorry

                emit.SetBase()
                emit.Parent = parent
            Next

            ' Only the parts and emitters read here are attached and put back at their base; the
            ' ones already there stay where they are.
            For Each obj As KeyValuePair(Of Integer, things) In monsterstuff.Objects
                If obj.Key > keyOffset And obj.Value.Parent <> 0 And monsterstuff.Objects.ContainsKey(obj.Value.Parent) Then
                    obj.Value.ConnectTo(monsterstuff.Objects(obj.Value.Parent))
                    obj.Value.restoreBase()
                End If
            Next

            For Each particle As KeyValuePair(Of Integer, Emit) In Effectparticles.Particles
                If particle.Key <= oldParticleCount Then Continue For
                If monsterstuff.Objects.ContainsKey(particle.Value.Parent) Then
                    particle.Value.ConnectTo(monsterstuff.Objects(particle.Value.Parent))
                End If
                particle.Value.RestoreBase()
                particle.Value.emesh.Update()
            Next

            dofile.Close()
        End SyncLock
        dohistory = True
        MakeChange()
    End Sub
    Public Sub ClearOut()
        SyncLock monsterstuff.Objects
            ' Keys are copied into a list first, so the table is not being enumerated while
            ' destroy runs.
            Dim keys As New List(Of Integer)
            'add the objects to the list
            For Each obj As KeyValuePair(Of Integer, things) In monsterstuff.Objects
                ' Only parts with no children get destroy called, and the table is then cleared
                ' for all of them.
                If obj.Value.Children.Count = 0 Then
                    keys.Add(obj.Key)
                End If
            Next
            'remove
            For Each p As Integer In keys
                monsterstuff.Objects(p).destroy()
            Next

            monsterstuff.Objects.Clear()

            'do the particles
            keys.Clear()
            For Each obj As KeyValuePair(Of Integer, Emit) In Effectparticles.Particles
                keys.Add(obj.Key)
            Next
            'destroy
            For Each p As Integer In keys
                ' Particles are destroyed here but not removed from Effectparticles.Particles.
                Effectparticles.Particles(p).Destroy()
            Next

        End SyncLock
    End Sub
    Public Sub storeAnimations(ByVal animation As String)

        ' Each slot is saved as its text, a line break, "!" and a line break, after the line break
        ' that ends the "~" line. So every piece carries one line break on each side, and the text
        ' after the last "!" is no slot.
        Anis = animation.Split("!"c)
        ReDim Preserve Anis(Anis.Length - 2)
        For i As Integer = 0 To Anis.Length - 1
            Anis(i) = Anis(i).Substring(2, Anis(i).Length - 4)
        Next
        Global.Maker.Animation.checkanimationdata()

    End Sub
    Public Sub LoadSound(ByVal Soundstr As String)
        ' Sfile is empty when the file had no SoundData line. Empty text does not start with
        ' "none", so it still goes to stringtosound.
        If Soundstr.StartsWith("none") = False Then 'It has at least a name
            Sound.stringtosound(Soundstr)
        Else
            Sound.Soundset = False
        End If
    End Sub
    Public Sub SetFileTypeStuff()
        oldtype = FileType
        Select Case FileType
            Case "Monster", "Block", "Stuff"
                ' With the ground switched off, the ground object is left as it is. Types other
                ' than Monster, Block and Stuff always hide it.
                If ShowGround = True Then
                    groundobject.Enable(True)
                End If
            Case Else
                groundobject.Enable(False)
        End Select
    End Sub
    Public Sub IntHatGuy()
        ' Both preview figures start hidden and share the same material, mats.
        bitguyhat = Scene.CreateMeshBuilder
        With bitguyhat
            .LoadTVM(AppPath & "/data/8bithatguy.tvm")
            .Enable(False)
            .SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
            .SetMaterial(mats)
        End With
        bitguysword = Scene.CreateMeshBuilder
        With bitguysword
            .LoadTVM(AppPath & "/data/8bitswordguy.tvm")
            .Enable(False)
            .SetLightingMode(CONST_TV_LIGHTINGMODE.TV_LIGHTING_MANAGED)
            .SetMaterial(mats)
        End With
    End Sub
End Module
