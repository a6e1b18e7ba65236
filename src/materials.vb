' Sets up and draws a second viewport that shows a rotating box with the selected material,
' renders the main scene each frame, and keeps a set of clicked part keys that are drawn with
' bounding boxes. creatematview must run before RenderMaterials, because it assigns mainviewport,
' matview, matcam and matsphere. RenderMaterials and MatInput share matselection under its own
' lock, and RenderMaterials also holds the Objects lock for the whole frame.
Imports MTV3D65

Module materials
    Public mainviewport As TVViewport
    Public matview As TVViewport
    Public camerafactory As TVCameraFactory
    Public matcam As TVCamera
    Public matsphere As TVMesh
    Public blanktexture As Integer
    Public seltexture As Integer
    Public matselection As New List(Of Integer)
    Public everyothermat As Boolean
    Public Sub creatematview()
        mainviewport = Engine.GetViewport
        ' The preview viewport renders into the MatDisplay control's window handle, and
        ' auto-resize is turned off.
        matview = Engine.CreateViewport(MakerDisplay.MatDisplay.Handle, "matdisplay")
        camerafactory = New TVCameraFactory
        matcam = camerafactory.CreateCamera

        matcam.SetViewFrustum(50, 500)

        matview.SetCamera(matcam)
        matview.SetAutoResize(False)

        matsphere = Scene.CreateMeshBuilder("matsphere")
        matsphere.CreateBox(1.5, 1.5, 1.5)
        matsphere.SetCullMode(CONST_TV_CULLING.TV_BACK_CULL)


        matsphere.Enable(False)
        matsphere.SetMaterial(mat)
        ' The blank texture is loaded once and also becomes the initial selected texture.
        blanktexture = TextureFactory.LoadTexture(My.Application.Info.DirectoryPath + "\DDS\N8\Blank.dds", "N8\Blank.dds", -1, -1, &HFFFAFFAC, True)
        matsphere.SetTexture(blanktexture)
        seltexture = blanktexture
        matsphere.SetShader(meshshader)

        ' Places the preview camera off to the side of the box and aims it at the box.
        matcam.SetPosition(2.5, 1, 0)
        matcam.LookAtMesh(matsphere)
        Dim ddsDir As System.IO.DirectoryInfo

        Dim ddsFolders() As System.IO.DirectoryInfo
        Dim directorycount As Integer
        ddsDir = New System.IO.DirectoryInfo(AppPath & "\DDS\")
        ddsFolders = ddsDir.GetDirectories
        directorycount = ddsDir.GetDirectories.Length
        Dim i As Object
        ' The loop runs 1 to count and reads ddsFolders(i - 1). Each DDS subfolder becomes one entry
        ' in ComboBox2.
        For i = 1 To directorycount
            MakerDisplay.ComboBox2.Items.Add(ddsFolders(i - 1).Name)

        Next

        MakerDisplay.ComboBox2.SelectedItem = "N8"

        ' The colour swatches start from the selected material's diffuse and emissive colours.
        MakerDisplay.DiffuseMatSel.BackColor = Color.FromArgb(MFact.GetDiffuse(selmat).GetIntColor)
        MakerDisplay.EmmisiveMatSel.BackColor = Color.FromArgb(MFact.GetEmissive(selmat).GetIntColor)
    End Sub
    Public Sub RenderMaterials()
        SyncLock monsterstuff.Objects
            Engine.Clear()
            atmosphere.SkySphere_Render()


            If ShowGround = True Then
                monsterstuff.groundobject.Render()
            End If

            ' Every part is drawn once, whether or not it is selected.
            For Each part As KeyValuePair(Of Integer, things) In monsterstuff.Objects

                part.Value.A.Render()
            Next
            SyncLock matselection
                ' Selected parts are drawn a second time with the bounding box switched on and
                ' then off, so only that extra draw shows it. Keys that are no longer in Objects
                ' are skipped.
                For Each y As Integer In matselection
                    If monsterstuff.Objects.ContainsKey(y) Then
                        monsterstuff.Objects(y).A.ShowBoundingBox(True)
                        monsterstuff.Objects(y).A.Render()
                        monsterstuff.Objects(y).A.ShowBoundingBox(False)
                    End If
                Next
            End SyncLock
            SyncLock Effectparticles.Particles

                For Each emitter As KeyValuePair(Of Integer, Emit) In Effectparticles.Particles
                    emitter.Value.Render()
                Next
                ' Emitters render first, then partie is updated and rendered, and then each
                ' emitter's scale is reset.
                partie.Update()
                partie.Render()
                For Each emitter As KeyValuePair(Of Integer, Emit) In Effectparticles.Particles
                    emitter.Value.resetscale()
                Next
            End SyncLock

            Engine.RenderToScreen()
            tlapse = Engine.AccurateTimeElapsed
            ' The preview box turns a little on each axis every frame and is rendered into
            ' matview. The main viewport, its camera and that camera's frustum are restored
            ' afterwards, so the next main render is unaffected.
            If onscreen = False Then
                matsphere.RotateY(0.2, True)
                matsphere.RotateX(0.4, True)
                matsphere.RotateZ(0.3, True)

                Engine.SetViewport(matview)
                Engine.Clear()
                matsphere.Render()

                Engine.RenderToOtherHWND(MakerDisplay.MatDisplay.Handle)
                Engine.Clear()
                Engine.SetViewport(mainviewport)
                mainviewport.SetCamera(Camera)
                Camera.SetViewFrustum(15.0, 30000)
            End If
        End SyncLock

    End Sub
    Public Sub MatInput()
        If globalclickup = True Then
            If CollisionResult.IsCollision And CollisionResult.GetCollisionObjectType = CONST_TV_OBJECT_TYPE.TV_OBJECT_ACTOR Then
                Dim k As Integer
                SyncLock matselection
                    ' The actor's name is parsed as the part key, and each click toggles it:
                    ' clicking part 3 twice adds it and then removes it.
                    k = Val(CollisionResult.GetCollisionActor.GetName)
                    If matselection.Contains(k) Then
                        matselection.Remove(k)
                    Else
                        matselection.Add(k)
                    End If
                End SyncLock
            End If

        End If

    End Sub
End Module
