''' <summary>
''' Tests the Materials tab by stepping its click handling by hand. MaterialTimer is stopped, and a
''' click is made from Collide plus one MatInput pass with globalclickup set; then the tab's buttons
''' are pressed. The chosen settings are read back either from the part's texture, material and
''' flags, or from the tab's controls after a Get.
''' </summary>
<Collection("Maker")>
Public Class MaterialTests
    ''' <summary>A click on the view in the Materials tab, as MaterialTimer steps it.</summary>
    Private Shared Sub ClickAt(ByVal x As Single, ByVal y As Single)
        MakerApp.PointAt(x, y)
        ' Collide picks what lies under the pointer before MatInput handles the release.
        Collide()
        Input.globalclickup = True
        MatInput()
        ' The flag is cleared again so later steps see no pending release.
        Input.globalclickup = False
    End Sub

    <Fact>
    Public Sub SetGivesTheClickedPartTheChosenMaterialAndGetReadsItBack()
        MakerApp.Run(Sub()
                         Dim f As MakerDisplay = MakerApp.Form
                         MakerApp.Fresh()
                         Dim body As things = PartTests.DropPart("Body.tva", 0.5, 0.5)
                         Dim arm As things = PartTests.DropPart("Arm.tva", 0.5, 0.5)
                         f.TabControl1.SelectedTab = f.Materials
                         ' The timer is stopped right after the tab is chosen, so only the test
                         ' steps MatInput.
                         f.MaterialTimer.Stop()
                         f.ComboBox2.SelectedItem = "N8"
                         f.MaterialTextures.SelectedItem = "Grey.dds"
                         MFact.SetDiffuse(selmat, 1, 0, 0, 1)   ' as the diffuse colour picker leaves it
                         ' An opacity of 5 comes back as 0.5 below.
                         f.NumericUpDown1.Value = 5
                         f.CheckBox3.Checked = True
                         ' Both parts lie at the centre. The arm is picked there, and the body
                         ' keeps its default material.
                         ClickAt(0.5, 0.5)
                         f.SetMaterial.PerformClick()
                         Assert.Equal("N8\Grey.dds", TextureFactory.GetTextureInfo(arm.Texture).Name)
                         Assert.Equal(0.5, MFact.GetOpacity(arm.myMaterial), 3)
                         Assert.Equal(0, MFact.GetDiffuse(arm.myMaterial).g, 3)
                         Assert.True(arm.isteam)
                         Assert.Equal(1, MFact.GetOpacity(body.myMaterial), 3)
                         Assert.False(body.isteam)

                         ' The controls are changed first, so Get has to overwrite each of them
                         ' with the arm's values.
                         f.ComboBox2.SelectedItem = "N9"
                         f.NumericUpDown1.Value = 10
                         f.CheckBox3.Checked = False
                         f.Button16.PerformClick()
                         Assert.Equal("N8", f.ComboBox2.SelectedItem)
                         Assert.Equal(arm.Texture, matsphere.GetTexture())
                         Assert.Equal(5, f.HScrollBar1.Value)
                         Assert.Equal(0, f.DiffuseMatSel.BackColor.G)
                         Assert.True(f.CheckBox3.Checked)
                     End Sub)
    End Sub

    <Fact>
    Public Sub ASecondClickDeselectsSelectAllListsEachPartOnceAndSetSkipsDeletedParts()
        MakerApp.Run(Sub()
                         Dim f As MakerDisplay = MakerApp.Form
                         MakerApp.Fresh()
                         Dim body As things = PartTests.DropPart("Body.tva", 0.5, 0.5)
                         Dim arm As things = PartTests.DropPart("Arm.tva", 0.5, 0.5)
                         f.TabControl1.SelectedTab = f.Materials
                         f.MaterialTimer.Stop()
                         f.Button35.PerformClick()
                         ClickAt(0.5, 0.5)
                         ' A second click on the same part removes it from the selection again.
                         ClickAt(0.5, 0.5)
                         Assert.Empty(matselection)
                         ClickAt(0.5, 0.5)
                         ' Select all lists the body and the arm once each, even though the arm
                         ' was already selected.
                         f.Button37.PerformClick()
                         Assert.Equal(2, matselection.Count)
                         ' The arm is destroyed while it is selected. Set must pass over it and
                         ' still reach the body.
                         arm.destroy()
                         f.CheckBoxSkin.Checked = True
                         f.SetMaterial.PerformClick()
                         Assert.True(body.isskin)
                         ' Button35 empties the selection.
                         f.Button35.PerformClick()
                         Assert.Empty(matselection)
                     End Sub)
    End Sub
End Class
