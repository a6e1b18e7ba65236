' Event handlers for the maker form. They import a creation, export a mesh or a PNG screenshot,
' switch render options, and edit the part or bone that msphere is connected to. While
' Animation.islocked is False, the position, rotation and scale buttons act on
' Objects(msphere.connectid); a conboneid of 0 targets the whole part, and any other value targets
' that bone. Snap and scale controls write shared settings that other code reads. The tab Enter
' handlers call stopothertimers and then start Timer1, but only after startup has finished and
' only if Timer1 is not already running.
Imports System.Math
Imports MTV3D65

Partial Public Class MakerDisplay
    Inherits System.Windows.Forms.Form

    Private Sub ToolStripButton3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        ' The import holds the Objects lock, which RenderMaterials also takes, so the render pass
        ' never walks the part list while parts are being replaced.
        SyncLock monsterstuff.Objects
            OpenFileDialog1 = New OpenFileDialog()
            OpenFileDialog1.Filter = "Maker Files (*.png)|*.png"
            OpenFileDialog1.InitialDirectory = AppPath & "\Creations"
            If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                Try

                    Loader.Import(OpenFileDialog1.FileName)
                    updatetriangles()
                    ' Normalises the type to one of three ComboBox1 entries: "Monster" stays as
                    ' is, "Stuff" and "Block" become "Block", and anything else, including an
                    ' empty type, becomes "Item".
                    Select Case Loader.FileType
                        Case "Monster"
                        Case "Stuff", "Block"
                            Loader.FileType = "Block"
                        Case Else
                            Loader.FileType = "Item"
                    End Select
                    ComboBox1.SelectedItem = Loader.FileType
                    endParticles()
                Catch Ex As Exception
                    ' A failed import is reported, and the lock is released as the SyncLock block
                    ' exits.
                    MsgBox(Ex.Message)
                Finally
                End Try
            End If
        End SyncLock


    End Sub

    Private Sub control_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Timer1 starts only after startup and only if it is idle, and stopothertimers runs before
        ' it, so entering several controls in a row does not restart it.
        If Timer1.Enabled = False Then
            If startedup Then
                stopothertimers()
                Timer1.Start()
            End If
        End If
    End Sub
    Private Sub TabPage3_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage3.Enter
        If Timer1.Enabled = False Then
            If startedup Then
                stopothertimers()
                Timer1.Start()
            End If
        End If
    End Sub
    Private Sub Parts_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Parts.Click

    End Sub

    Private Sub TabPage1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage1.Enter
        If Timer1.Enabled = False Then
            If startedup Then
                stopothertimers()
                Timer1.Start()
            End If
        End If
    End Sub

    Private Sub TabPage2_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Timer1.Enabled = False Then
            If startedup Then
                stopothertimers()
                Timer1.Start()
            End If
        End If
    End Sub

    Private Sub CheckBox8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox8.CheckedChanged
        ' Unchecking passes the same eight-sample type, but with antialiasing turned off.
        Engine.SetAntialiasing(CheckBox8.Checked, CONST_TV_MULTISAMPLE_TYPE.TV_MULTISAMPLE_8_SAMPLES)
    End Sub

    Private Sub Export_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Export.Click
        ' The export moves every part to the origin, so the creation is reloaded from this
        ' snapshot afterwards, whether the dialog is confirmed or cancelled.
        Dim before As String = SaveString()
        ' The lock state is captured before the export and reapplied by setlock after the creation
        ' is rebuilt from the snapshot.
        Dim Lock As Boolean = islocked
        SaveFileDialog1 = New SaveFileDialog
        SaveFileDialog1.RestoreDirectory = True
        SaveFileDialog1.Filter = "X Files (*.x)|*.x"
        SaveFileDialog1.InitialDirectory = AppPath & "\Creations\Exports\"

        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            Try
                ExportMesh(SaveFileDialog1.FileName)
                MsgBox("Successful Export")
            Catch Ex As Exception
                MsgBox(Ex.Message)
            Finally
            End Try
        End If
        ' The rebuild happens on every path: after a success, after a cancel, and after an export
        ' error, since the Catch swallows the exception.
        ClearMonster()
        LoadfromString(before)
        setlock(Lock)
    End Sub

    Private Sub ToolStripButton5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click

        SaveFileDialog1 = New SaveFileDialog
        SaveFileDialog1.RestoreDirectory = True
        SaveFileDialog1.Filter = "X Files (*.png)|*.png"
        SaveFileDialog1.InitialDirectory = AppPath & "\Creations\Exports\"

        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            Try
                ' TakePicture is called before Engine.Screenshot writes the PNG to the chosen
                ' path.
                TakePicture()
                Engine.Screenshot(SaveFileDialog1.FileName, CONST_TV_IMAGEFORMAT.TV_IMAGE_PNG)
                MsgBox("Successful Export")
            Catch Ex As Exception
                MessageBox.Show("Cannot read file from disk. Original error: " & Ex.Message)
            Finally
            End Try
        End If
    End Sub

    Private Sub CheckBox9_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBox9.CheckedChanged
        ShowGround = CheckBox9.Checked
        ' The flag is stored even when the ground mesh does not exist yet, and RenderMaterials
        ' reads ShowGround when it draws.
        If groundobject IsNot Nothing Then
            groundobject.Enable(ShowGround)
        End If
    End Sub

    Private Sub Button66_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button66.Click
        ' Cycles 1, 2, 3, 1, and so on; starting from 0 or 3, the next click selects sky 1.
        currentsky += 1
        If currentsky > 3 Then currentsky = 1
        Select Case currentsky
            Case 1
                atmosphere.SkySphere_SetTexture(sky1)

            Case 2
                atmosphere.SkySphere_SetTexture(sky2)
            Case 3
                atmosphere.SkySphere_SetTexture(sky3)
        End Select
    End Sub

    Private Sub Label12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
        ' The chosen sound name is stored on the frame currently being edited.
        Frames(currentframe).soundtomake = ComboBox3.SelectedItem
    End Sub

    Private Sub Button13_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click

        ' Val reads only the leading number, so "2.5abc" gives 2.5 and empty or non-numeric text
        ' gives 0.
        Dim vec As TV_3DVECTOR
        vec = _
        globals.Vector3(CSng(Val(TextBox3.Text)), CSng(Val(TextBox4.Text)), CSng(Val(TextBox5.Text)))
        If Animation.islocked = False Then
            ' With a bone selected, the bone is first reset to its base position before MoveBone
            ' applies vec, so repeated clicks do not add up.
            If msphere.conboneid = 0 Then
                Objects(msphere.connectid).Position = vec
            Else
                Objects(msphere.connectid).boneposition(msphere.conboneid) = Objects(msphere.connectid).basebonepos(msphere.conboneid)
                Objects(msphere.connectid).MoveBone(msphere.conboneid, vec)

            End If

        End If



    End Sub


    Private Sub Button64_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button64.Click
        If Animation.islocked = False Then
            If msphere.conboneid = 0 Then
                ' (0, 0, 0, 1) is the identity quaternion, so this clears the rotation of the part
                ' or bone.
                Objects(msphere.connectid).Quaternion = globals.Quaternion(0, 0, 0, 1)
            Else
                Objects(msphere.connectid).bonequat(msphere.conboneid) = globals.Quaternion(0, 0, 0, 1)
            End If
        End If

    End Sub

    Private Sub Button14_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        Dim vec As TV_3DVECTOR
        vec = _
        globals.Vector3(CSng(Val(TextBox9.Text)), CSng(Val(TextBox8.Text)), CSng(Val(TextBox6.Text)))
        If Animation.islocked = False Then


            ' With no bone selected, every bone key in bonecube gets the same scale; vec takes x,
            ' y and z from TextBox9, TextBox8 and TextBox6.
            If msphere.conboneid = 0 Then
                For Each bo In Objects(msphere.connectid).bonecube
                    Objects(msphere.connectid).bonescale(bo.Key) = vec
                Next
            Else
                Objects(msphere.connectid).bonescale(msphere.conboneid) = vec

            End If


        End If


    End Sub

    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        ' ScaleBar stores four times the scale: 0.25, 0.5, 1, 2 and 4 map to 1, 2, 4, 8 and 16,
        ' and ScaleBar_Scroll divides by 4 again.
        Setscale(0.25)
        ScaleBar.Value = 1
        LabelScale.Text = "Scale: .25"
    End Sub


    Private Sub Button65_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button65.Click
        Setscale(0.5)
        ScaleBar.Value = 2
        LabelScale.Text = "Scale: .5"
    End Sub

    Private Sub Button67_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button67.Click
        Setscale(1)
        ScaleBar.Value = 4
        LabelScale.Text = "Scale: 1"
    End Sub

    Private Sub Button68_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button68.Click
        Setscale(2)
        ScaleBar.Value = 8
        LabelScale.Text = "Scale: 2"
    End Sub

    Private Sub Button69_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button69.Click
        Setscale(4)
        ScaleBar.Value = 16
        LabelScale.Text = "Scale: 4"
    End Sub

    Private Sub TextBox11_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged

        ' Snap values update on every keystroke, and partial or empty text yields 0.
        positionsnap = CSng(Val(TextBox11.Text))
    End Sub

    Private Sub TextBox30_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox30.TextChanged
        RotationSnap = CSng(Val(TextBox30.Text))
    End Sub


    Private Sub TextBox29_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox29.TextChanged
        ScaleSnap = CSng(Val(TextBox29.Text))
    End Sub

    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        autocam = CheckBox2.Checked
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Acts on selectedobject rather than on msphere.connectid.
        Objects(selectedobject).Disconnect()


    End Sub
    Private Sub Materials_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Materials.Click


    End Sub

    Private Sub ButtonSetRotation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSetRotation.Click
        If Animation.islocked = False Then
            Dim quatrot As TV_3DQUATERNION
            ' Yaw comes from TextBox27, pitch from TextBox28 and roll from TextBox26. The result
            ' always goes to the part itself, even when a bone is selected.
            tvMath.TVQuaternionRotationYawPitchRoll(quatrot, CSng(Val(TextBox27.Text)), CSng(Val(TextBox28.Text)), CSng(Val(TextBox26.Text)))
            Objects(msphere.connectid).Quaternion = quatrot
        End If
    End Sub

    Private Sub ToolStripButton6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton6.Click
        ConfigurationWindow.Show()
    End Sub

    Private Sub NumericUpDown1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumericUpDown1.ValueChanged
        If startedup Then
            Dim newOpacity As Single
            ' Each step of the up-down is a tenth of opacity, so 7 gives 0.7. The scrollbar is
            ' then set to the same integer value.
            newOpacity = (Convert.ToInt32(NumericUpDown1.Value) * 0.1)

            MFact.SetOpacity(selmat, newOpacity)
            HScrollBar1.Value = CInt(NumericUpDown1.Value)
        End If

    End Sub


    Private Sub ScaleBar_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles ScaleBar.Scroll

        ' For example, bar value 6 gives scale 1.5 and the label "Scale: 1.5".
        Setscale((ScaleBar.Value / 4))
        LabelScale.Text = "Scale: " & CStr(ScaleBar.Value / 4)
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        rotate = 90
        rotate2 = 89
    End Sub

    Private Sub Button36_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button36.Click
        rotate = 180

        rotate2 = 0

    End Sub


End Class
