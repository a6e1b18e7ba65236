' Saves a creation as one file: a 32 by 32 PNG thumbnail of the current scene, with a text record
' of its parts, bones, particle emitters and a type-specific trailer appended after the image
' data. SaveObject pairs with SaveString and NewSaveObj with NewSaveString; the two pairs differ
' in text layout and in how the thumbnail camera is set. Both render while holding the lock on
' monsterstuff.Objects, and both depend on the image being written before the text stream opens in
' Append mode. ExportMesh instead converts every part with TurnToMesh, writes their meshes as one
' X file and calls MushMesh on each part afterwards.
Imports System.IO

Module savenload
    Public SaveSurface As MTV3D65.TVRenderSurface
    Sub SaveObject(ByVal savename As String)

        MakerDisplay.stopothertimers()
        MakerDisplay.Timer1.Start()
        MakerDisplay.TabControl1.SelectedTab = MakerDisplay.Parts

        ' The previous surface is destroyed before a new one replaces it, so repeated saves keep
        ' only one render surface alive.
        If SaveSurface IsNot Nothing Then SaveSurface.Destroy()
        SaveSurface = TVcore.Scene.CreateAlphaRenderSurface(32, 32)
        ' Holding the lock on the parts dictionary stops other code that locks it from changing
        ' the parts while MonsterLoop and Base update the scene and the surface renders it.
        SyncLock monsterstuff.Objects
            TVcore.MonsterLoop()
            TVcore.Base()
            ' A fully transparent background on an alpha surface leaves the pixels around the
            ' model transparent in the PNG.
            SaveSurface.SetBackgroundColor(TVcore.globals.RGBA(0.0, 0.0, 0.0, 0.0))
            ' Copying the scene camera's matrix makes the thumbnail show the current view.
            SaveSurface.GetCamera().SetMatrix(TVcore.Camera.GetMatrix())
            SaveSurface.StartRender(False)
            TVcore.Scene.RenderAllActors()
            TVcore.Scene.RenderAllParticleSystems()
            SaveSurface.EndRender()
        End SyncLock
        ' The image is written first; the FileStream below opens the same file with Append, so the
        ' text lands after the PNG data and the order of these two steps matters.
        SaveSurface.SaveTexture(savename, MTV3D65.CONST_TV_IMAGEFORMAT.TV_IMAGE_PNG) 'save out image

        Dim saveText As String

        saveText = SaveString()

        Dim oFile As New FileStream(savename, FileMode.Append, FileAccess.Write, FileShare.Inheritable)
        ' The text goes out as single-byte windows-1252, and closing the writer also flushes and
        ' closes the stream.
        Dim oWrite As StreamWriter = New StreamWriter(oFile, System.Text.Encoding.GetEncoding("windows-1252"))

        oWrite.Write(saveText)
        oWrite.Close()

        MakerDisplay.StatusLabel.Text = "Your Creation Saved! :D"

    End Sub

    ''' <summary>
    ''' Builds the text block: a line break and "StartData", then "name~creator~type~", the total
    ''' part count, one record per part, the particle count with one record per emitter, a "~" line
    ''' and the trailer. Parts are written in two passes, but the count line covers all of them.
    ''' </summary>
    Function SaveString() As String
        Dim saveText As String
        saveText = vbCrLf + "StartData" + vbCrLf

        ' Copies the two text boxes into Loader as a side effect, so Loader keeps them after the
        ' save.
        Loader.ObjectName = MakerDisplay.TextBox1.Text
        Loader.Creator = MakerDisplay.TextBox2.Text

        saveText = saveText + Loader.ObjectName + "~" + Loader.Creator + "~" + Loader.FileType + "~" + vbCrLf

        saveText = saveText + monsterstuff.Objects.Count.ToString + vbCrLf

        Dim monsterfile As Boolean

        ' monsterfile is passed to every savemat call, so the material text depends on whether the
        ' type is exactly "Monster".
        If Loader.FileType = "Monster" Then
            monsterfile = True
        End If

        Dim laterParts As New List(Of things)

        Dim pos As MTV3D65.TV_3DVECTOR
        Dim quat As MTV3D65.TV_3DQUATERNION
        Dim sca As MTV3D65.TV_3DVECTOR
        Dim bonecount, namedBoneCount As Integer
        Dim textureName As String
        Dim boneName As String
        Dim texInfo As MTV3D65.TV_TEXTURE

        For Each temp As KeyValuePair(Of Integer, things) In monsterstuff.Objects

            Dim alph As Single
            ' Opacity is read from material 0 only.
            alph = TVcore.MFact.GetOpacity(temp.Value.A.GetMaterial(0))

            Dim isParticleTexture As Boolean
            isParticleTexture = False

            texInfo = TVcore.TextureFactory.GetTextureInfo(temp.Value.Texture)
            textureName = texInfo.Name

            If textureName.Contains("particles\") Then
                isParticleTexture = True
            End If
            ' Only parts with opacity exactly 1.0 and a texture path without "particles\" are
            ' written in this pass; an opacity of 0.5, or a texture under particles\, defers the
            ' part to laterParts, which is written after all others in dictionary order.
            If alph = 1.0 And isParticleTexture = False Then
                ' Record layout: index, parent, model filename, material text, texture name, then
                ' position x:y:z, rotation x:y:z:w and scale x:y:z, then the bone count and one
                ' block per counted bone.
                saveText = saveText + temp.Value.index.ToString + vbCrLf
                saveText = saveText + temp.Value.Parent.ToString + vbCrLf

                saveText = saveText + temp.Value.filename + vbCrLf

                saveText = saveText + temp.Value.savemat(monsterfile) + vbCrLf

                texInfo = TVcore.TextureFactory.GetTextureInfo(temp.Value.Texture)

                saveText = saveText + texInfo.Name + vbCrLf

                pos = Animation.ptrim(temp.Value.Position)
                quat = Animation.qtrim(temp.Value.Quaternion)
                ' Trimming comes first, then normalising in place, so the stored rotation has unit
                ' length.
                TVcore.tvMath.TVQuaternionNormalize(quat, quat)

                sca = Animation.ptrim(temp.Value.A.GetScale) ' get object scale

                ' Str puts a space before non-negative numbers and always uses a period, so
                ' position (1.5, -2, 0) is written as " 1.5:-2: 0" whatever the system locale.
                saveText = saveText + Str(pos.x) + ":" + Str(pos.y) + ":" + Str(pos.z) + vbCrLf
                saveText = saveText + Str(quat.x) + ":" + Str(quat.y) + ":" + Str(quat.z) + ":" + Str(quat.w) + vbCrLf
                saveText = saveText + Str(sca.x) + ":" + Str(sca.y) + ":" + Str(sca.z) + vbCrLf

                ' Bones run from 1 to GetBoneCount - 1, skipping index 0; with 4 bones, indexes 1
                ' to 3 are checked, and with 1 or none both loops do nothing and the count is 0.
                bonecount = temp.Value.A.GetBoneCount - 1 ' must be better way?
                namedBoneCount = 0
                ' This pass only counts bones whose names start with "Bone", so the count line can
                ' be written before their blocks.
                For boneIndex As Integer = 1 To bonecount
                    boneName = temp.Value.A.GetBoneName(boneIndex)
                    If boneName.StartsWith("Bone") Then namedBoneCount = namedBoneCount + 1

                Next
                saveText = saveText + Str(namedBoneCount) + vbCrLf

                For boneIndex As Integer = 1 To bonecount

                    boneName = temp.Value.A.GetBoneName(boneIndex)
                    If boneName.StartsWith("Bone") Then
                        ' Each counted bone adds its name and its own position, rotation and scale
                        ' lines in the same colon format.
                        saveText = saveText + boneName + vbCrLf

                        pos = Animation.ptrim(temp.Value.boneposition(boneIndex))
                        quat = Animation.qtrim(temp.Value.bonequat(boneIndex))
                        TVcore.tvMath.TVQuaternionNormalize(quat, quat)

                        sca = Animation.ptrim(temp.Value.bonescale(boneIndex)) ' get object scale

                        saveText = saveText + Str(pos.x) + ":" + Str(pos.y) + ":" + Str(pos.z) + vbCrLf
                        saveText = saveText + Str(quat.x) + ":" + Str(quat.y) + ":" + Str(quat.z) + ":" + Str(quat.w) + vbCrLf
                        saveText = saveText + Str(sca.x) + ":" + Str(sca.y) + ":" + Str(sca.z) + vbCrLf

                    End If
                Next

            Else

                laterParts.Add(temp.Value)

            End If
        Next

        ' Deferred parts use exactly the same record layout, so nothing in the text marks where
        ' the second pass begins.
        For Each temp As things In laterParts

            saveText = saveText + temp.index.ToString + vbCrLf
            saveText = saveText + temp.Parent.ToString + vbCrLf

            saveText = saveText + temp.filename + vbCrLf
            saveText = saveText + temp.savemat(monsterfile) + vbCrLf

            texInfo = TVcore.TextureFactory.GetTextureInfo(temp.Texture)
            textureName = texInfo.Name
            saveText = saveText + textureName + vbCrLf

            pos = Animation.ptrim(temp.Position)
            quat = Animation.qtrim(temp.Quaternion)
            TVcore.tvMath.TVQuaternionNormalize(quat, quat)

            sca = Animation.ptrim(temp.A.GetScale) ' get object scale

            saveText = saveText + Str(pos.x) + ":" + Str(pos.y) + ":" + Str(pos.z) + vbCrLf
            saveText = saveText + Str(quat.x) + ":" + Str(quat.y) + ":" + Str(quat.z) + ":" + Str(quat.w) + vbCrLf
            saveText = saveText + Str(sca.x) + ":" + Str(sca.y) + ":" + Str(sca.z) + vbCrLf

            bonecount = temp.A.GetBoneCount - 1 ' must be better way?
            namedBoneCount = 0
            For boneIndex As Integer = 1 To bonecount
                boneName = temp.A.GetBoneName(boneIndex)
                If boneName.StartsWith("Bone") Then namedBoneCount = namedBoneCount + 1

            Next
            saveText = saveText + Str(namedBoneCount) + vbCrLf

            For boneIndex As Integer = 1 To bonecount

                boneName = temp.A.GetBoneName(boneIndex)
                If boneName.StartsWith("Bone") Then
                    saveText = saveText + boneName + vbCrLf

                    pos = Animation.ptrim(temp.boneposition(boneIndex))
                    quat = Animation.qtrim(temp.bonequat(boneIndex))
                    TVcore.tvMath.TVQuaternionNormalize(quat, quat)

                    sca = Animation.ptrim(temp.bonescale(boneIndex)) ' get object scale

                    saveText = saveText + Str(pos.x) + ":" + Str(pos.y) + ":" + Str(pos.z) + vbCrLf
                    saveText = saveText + Str(quat.x) + ":" + Str(quat.y) + ":" + Str(quat.z) + ":" + Str(quat.w) + vbCrLf
                    saveText = saveText + Str(sca.x) + ":" + Str(sca.y) + ":" + Str(sca.z) + vbCrLf

                End If
            Next
        Next

        ' Each emitter record is its parent, the emitter's own text, position, rotation and a
        ' scale line.
        saveText = saveText + Effectparticles.Particles.Count.ToString + vbCrLf

        For Each particle As KeyValuePair(Of Integer, Emit) In Effectparticles.Particles

            saveText = saveText + CStr(particle.Value.Parent) + vbCrLf


            saveText = saveText + particle.Value.saveemmiter + vbCrLf

            pos = Animation.ptrim(particle.Value.Position)
            quat = Animation.qtrim(particle.Value.Quaternion)
            TVcore.tvMath.TVQuaternionNormalize(quat, quat)

            sca = Animation.ptrim(particle.Value.emesh.GetScale) ' get object scale

            saveText = saveText + Str(pos.x) + ":" + Str(pos.y) + ":" + Str(pos.z) + vbCrLf
            saveText = saveText + Str(quat.x) + ":" + Str(quat.y) + ":" + Str(quat.z) + ":" + Str(quat.w) + vbCrLf
            ' The scale line is always the text " 1: 1: 1", since Str(1) returns " 1".
            saveText = saveText + Str(1) + ":" + Str(1) + ":" + Str(1) + vbCrLf
        Next

        ' A lone "~" line closes the geometry section; what follows depends on Loader.FileType.
        saveText = saveText + "~" + vbCrLf

        Dim buildtex As String
        buildtex = ""

        ' For "Monster", each animation name is followed by a "!" line, then "~,~" and
        ' MonsterScale; "Stuff" and "Block" write "~" and MonsterScale on one line; any other type
        ' writes "~" plus the digit of the first checked radio button among 1 to 3, or nothing
        ' after "~" if none is checked, with no final line break.
        If Loader.FileType = "Monster" Then ' monster cuff clip

            For Each anime As String In Loader.Anis

                saveText = saveText + anime + vbCrLf + "!" + vbCrLf

            Next

            saveText = saveText + "~,~" + vbCrLf

            saveText = saveText + Loader.MonsterScale + vbCrLf
        ElseIf Loader.FileType = "Stuff" OrElse Loader.FileType = "Block" Then

            saveText = saveText + "~" + Loader.MonsterScale + vbCrLf

        Else

            Dim slotDigit As String
            slotDigit = ""
            If MakerDisplay.RadioButton1.Checked Then
                slotDigit = "0"
            ElseIf MakerDisplay.RadioButton2.Checked Then
                slotDigit = "1"
            ElseIf MakerDisplay.RadioButton3.Checked Then
                slotDigit = "2"
            End If

            saveText = saveText + "~" + slotDigit

        End If

        Return saveText

    End Function
    ''' <summary>
    ''' The index array is sized to the part count, so an empty dictionary gives a zero-length
    ''' array; indexes follow the dictionary's enumeration order.
    ''' </summary>
    Sub ExportMesh(ByVal filename As String)

        Dim meshjoin(monsterstuff.Objects.Count - 1) As Integer

        Dim i As Integer = 0

        For Each part As KeyValuePair(Of Integer, things) In monsterstuff.Objects

            part.Value.TurnToMesh()

            meshjoin(i) = part.Value.mesh.GetIndex()

            i = i + 1

        Next

        Dim DirectExport As New DirectExport()

        ' The meshes are restored even when the write fails, so none is left in the scene.
        Try
            DirectExport.SaveMeshGroupToX(meshjoin, filename, 0)
        Finally
            For Each part As KeyValuePair(Of Integer, things) In monsterstuff.Objects

                part.Value.MushMesh()


            Next
        End Try

    End Sub

    ''' <summary>
    ''' Same steps as SaveObject, except the surface is given the scene camera object itself rather
    ''' than a copy of its matrix, and the text comes from NewSaveString.
    ''' </summary>
    Sub NewSaveObj(ByVal savename As String)


        MakerDisplay.stopothertimers()
        MakerDisplay.Timer1.Start()
        MakerDisplay.TabControl1.SelectedTab = MakerDisplay.Parts


        If SaveSurface IsNot Nothing Then SaveSurface.Destroy()
        SaveSurface = TVcore.Scene.CreateAlphaRenderSurface(32, 32)
        SyncLock monsterstuff.Objects
            TVcore.MonsterLoop()
            TVcore.Base()
            SaveSurface.SetBackgroundColor((TVcore.globals.RGBA(0.0, 0.0, 0.0, 0.0)))
            SaveSurface.SetNewCamera(TVcore.Camera)
            SaveSurface.StartRender(False)
            TVcore.Scene.RenderAllActors()
            TVcore.Scene.RenderAllParticleSystems()
            SaveSurface.EndRender()
        End SyncLock
        SaveSurface.SaveTexture(savename, MTV3D65.CONST_TV_IMAGEFORMAT.TV_IMAGE_PNG) 'save out image


        Dim saveText As String

        saveText = NewSaveString()


        Dim oFile As New FileStream(savename, FileMode.Append, FileAccess.Write, FileShare.Inheritable)
        Dim oWrite As StreamWriter = New StreamWriter(oFile, System.Text.Encoding.GetEncoding("windows-1252"))

        oWrite.Write(saveText)
        oWrite.Close()


        MakerDisplay.StatusLabel.Text = "Your Creation Saved! :D"

    End Sub
    ''' <summary>
    ''' Builds the second layout: a line break and "BEGIN!", the total part count, then per part
    ''' only filename, material text, texture name, position, rotation and scale, with no index,
    ''' parent, name line or bone list. Parts use the same opaque-first split as SaveString, and
    ''' savemat always receives False.
    ''' </summary>
    Public Function NewSaveString() As String

        Dim saveText As String

        saveText = vbCrLf + "BEGIN!" + vbCrLf

        saveText = saveText + monsterstuff.Objects.Count.ToString + vbCrLf

        Dim laterParts As New List(Of things)

        Dim pos As MTV3D65.TV_3DVECTOR
        Dim quat As MTV3D65.TV_3DQUATERNION
        Dim sca As MTV3D65.TV_3DVECTOR
        Dim boneid As Integer
        Dim textureName As String
        Dim texInfo As MTV3D65.TV_TEXTURE

        For Each temp As KeyValuePair(Of Integer, things) In monsterstuff.Objects

            Dim alph As Single
            alph = TVcore.MFact.GetOpacity(temp.Value.A.GetMaterial(0))

            Dim isParticleTexture As Boolean
            isParticleTexture = False

            texInfo = TVcore.TextureFactory.GetTextureInfo(temp.Value.Texture)
            textureName = texInfo.Name

            If textureName.Contains("particles\") Then
                isParticleTexture = True
            End If
            If alph = 1.0 And isParticleTexture = False Then

                saveText = saveText + temp.Value.filename + vbCrLf
                saveText = saveText + temp.Value.savemat(False) + vbCrLf

                texInfo = TVcore.TextureFactory.GetTextureInfo(temp.Value.Texture)
                textureName = texInfo.Name

                saveText = saveText + textureName + vbCrLf

                pos = Animation.ptrim(temp.Value.Position)
                quat = Animation.qtrim(temp.Value.Quaternion)
                TVcore.tvMath.TVQuaternionNormalize(quat, quat)

                ' Position and rotation come from the part, but the scale comes from the bone
                ' named "Bone02".
                boneid = temp.Value.A.GetBoneID("Bone02")

                sca = Animation.ptrim(temp.Value.bonescale(boneid)) ' get object scale

                saveText = saveText + Str(pos.x) + ":" + Str(pos.y) + ":" + Str(pos.z) + vbCrLf
                saveText = saveText + Str(quat.x) + ":" + Str(quat.y) + ":" + Str(quat.z) + ":" + Str(quat.w) + vbCrLf
                saveText = saveText + Str(sca.x) + ":" + Str(sca.y) + ":" + Str(sca.z) + vbCrLf

            Else

                laterParts.Add(temp.Value)

            End If
        Next


        For Each temp As things In laterParts

            saveText = saveText + temp.filename + vbCrLf
            saveText = saveText + temp.savemat(False) + vbCrLf

            texInfo = TVcore.TextureFactory.GetTextureInfo(temp.Texture)
            textureName = texInfo.Name
            saveText = saveText + textureName + vbCrLf

            pos = Animation.ptrim(temp.Position)
            quat = Animation.qtrim(temp.Quaternion)
            TVcore.tvMath.TVQuaternionNormalize(quat, quat)

            boneid = temp.A.GetBoneID("Bone02")

            sca = Animation.ptrim(temp.bonescale(boneid)) ' get object scale

            saveText = saveText + Str(pos.x) + ":" + Str(pos.y) + ":" + Str(pos.z) + vbCrLf
            saveText = saveText + Str(quat.x) + ":" + Str(quat.y) + ":" + Str(quat.z) + ":" + Str(quat.w) + vbCrLf
            saveText = saveText + Str(sca.x) + ":" + Str(sca.y) + ":" + Str(sca.z) + vbCrLf


        Next


        saveText = saveText + Effectparticles.Particles.Count.ToString + vbCrLf


        ' Emitter records hold only the emitter text, position and rotation, with no parent or
        ' scale line.
        For Each particle As KeyValuePair(Of Integer, Emit) In Effectparticles.Particles

            saveText = saveText + particle.Value.saveemmiter + vbCrLf

            pos = Animation.ptrim(particle.Value.Position)
            quat = Animation.qtrim(particle.Value.Quaternion)
            TVcore.tvMath.TVQuaternionNormalize(quat, quat)

            saveText = saveText + Str(pos.x) + ":" + Str(pos.y) + ":" + Str(pos.z) + vbCrLf
            saveText = saveText + Str(quat.x) + ":" + Str(quat.y) + ":" + Str(quat.z) + ":" + Str(quat.w) + vbCrLf

        Next


        saveText = saveText + "~" + vbCrLf


        Dim buildtex As String
        buildtex = ""

        ' The trailer matches SaveString for "Monster"; "Stuff" writes "~" and MonsterScale, "Hat"
        ' writes "~" and bald.ToString with no final line break, and every other type, "Block"
        ' included, writes nothing after the "~" line.
        If Loader.FileType = "Monster" Then ' monster cuff clip

            For Each anime As String In Loader.Anis

                saveText = saveText + anime + vbCrLf + "!" + vbCrLf

            Next

            saveText = saveText + "~,~" + vbCrLf

            saveText = saveText + Loader.MonsterScale + vbCrLf
        ElseIf Loader.FileType = "Stuff" Then

            saveText = saveText + "~" + Loader.MonsterScale + vbCrLf

        ElseIf Loader.FileType = "Hat" Then


            saveText = saveText + "~" + Loader.bald.ToString

        End If


        Return saveText

    End Function


End Module
