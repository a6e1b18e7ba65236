<Collection("Maker")>
Public Class ViewTests
    ''' <summary>Zoom buttons and wheel bring the camera nearer, pan and Home raise the focus, a
    ''' preset looks from the top, and a right drag turns the view by a fraction of a degree per
    ''' pointer unit.</summary>
    <Fact>
    Public Sub ZoomPanPresetAndRightDragMoveTheCamera()
        MakerApp.Run(Sub()
                         MakerApp.Fresh()
                         Dim f As MakerDisplay = MakerApp.Form
                         PartTests.DropPart("Body.tva", 0.5, 0.5)
                         f.TabControl1.SelectedTab = f.TabPage3 : f.stopothertimers()
                         TVcore.tlapse = 100 : MoveTheCamera()
                         Dim far As Single = Distance()
                         f.Button2.PerformClick() : MoveTheCamera()
                         Dim near As Single = Distance()
                         Assert.InRange(near, 1, far - 1)
                         Input.wheel = Input.wheelold + 120 : Zoomer() : MoveTheCamera()
                         Assert.InRange(Distance(), 1, near - 1)
                         f.Button3.PerformClick() : Input.keydown(CONST_TV_KEY.TV_KEY_HOME) = True : MoveTheCamera()
                         Assert.Equal(30 + 15, camerafocusnode.GetPosition.y, 1)
                         f.Button8.PerformClick() : MoveTheCamera()
                         Dim eye As TV_3DVECTOR = Camera.GetPosition
                         Assert.InRange(eye.y - 45, Distance() * 0.99, Distance())
                         Input.button2 = True : Input.mousex = 10
                         MoveTheCamera() : MoveTheCamera() : MoveTheCamera()
                         Input.button2 = False : Input.mousex = 0
                         Assert.Equal(91, Input.rotate, 2)
                         f.TabControl1.SelectedTab = f.Parts : f.stopothertimers()
                     End Sub)
    End Sub

    Private Shared Function Distance() As Single
        Return TVcore.tvMath.GetDistanceVec3D(Camera.GetPosition, camerafocusnode.GetPosition)
    End Function

    ''' <summary>An avatar scale button sizes the avatar against the creation and is saved with a
    ''' Monster; an Item instead saves its mount slot and is previewed on the figure.</summary>
    <Fact>
    Public Sub AvatarScaleTypeAndMountGoToTheViewAndTheSave()
        MakerApp.Run(Sub()
                         MakerApp.Fresh()
                         Dim f As MakerDisplay = MakerApp.Form
                         f.TabControl1.SelectedTab = f.TabPage3 : f.stopothertimers()
                         f.Button68.PerformClick()
                         Assert.Equal(0.5, avamesh.GetScale.x, 3)
                         Assert.EndsWith("~,~" & vbCrLf & "2" & vbCrLf, SaveString())
                         f.ComboBox1.SelectedItem = "Item"
                         f.RadioButton2.Checked = True
                         f.CheckBox11.Checked = False
                         Dim title As String = f.Text
                         f.Text = ""
                         Base()
                         Assert.Equal("", f.Text)
                         f.Text = title
                         Assert.EndsWith("~1", SaveString())
                         f.ComboBox1.SelectedItem = "Monster"
                         f.RadioButton1.Checked = True : f.CheckBox11.Checked = True
                         f.Button67.PerformClick()
                         f.TabControl1.SelectedTab = f.Parts : f.stopothertimers()
                     End Sub)
    End Sub
End Class
