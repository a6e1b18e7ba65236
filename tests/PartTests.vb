''' <summary>
''' Places parts the way the placement timers would, by calling the input routines directly with the
''' pointer and button state set. It then checks where parts stand, what they attach to, and how
''' picking, gizmo drags, the Delete key and hold-to-slide change them. DropPart and HoldAndSlide
''' stop the timers around their steps, so nothing moves between MakerApp.Run calls. Keys must be
''' pressed outside Run through MakerApp.Key, so tests that need Shift, Ctrl or Delete are split
''' into several Run calls and release the key in a Finally.
''' </summary>
<Collection("Maker")>
Public Class PartTests
    ''' <summary>Picks a part from the list and drops it where the pointer is, as the
    ''' PartPlaceTimer does, with the button held on the last step.</summary>
    Friend Shared Function DropPart(ByVal file As String, ByVal x As Single, ByVal y As Single) As things
        ' Once the item is selected, the part to be placed is found at key wobjectcount, before
        ' any placing step runs.
        MakerApp.Form.PartsList.SelectedItem = file
        ' The timer is stopped so that only the two calls below step the placement.
        MakerApp.Form.PartPlaceTimer.Stop()
        Dim part As things = Objects(wobjectcount)
        MakerApp.PointAt(x, y)
        ' The first pass, with the button up, moves the part under the pointer. The second, with
        ' the button held, places it.
        newmonsterpartinput()
        Input.button1 = True
        newmonsterpartinput()
        Input.button1 = False
        ' Timer1 is stopped so that no tick changes the scene between Run calls.
        MakerApp.Form.Timer1.Stop()
        Return part
    End Function

    <Fact>
    Public Sub AddedPartStandsOnTheGroundAndASecondAttachesToIt()
        MakerApp.Run(Sub()
                         MakerApp.Fresh()
                         Dim body As things = DropPart("Body.tva", 0.5, 0.5)
                         Assert.True(Objects.ContainsKey(body.index))
                         ' A dropped part stands on the ground, at y 0.
                         Assert.Equal(0, body.Position.y, 1)
                         Dim up As TV_3DVECTOR = body.A.GetWorldPosition(TVcore.globals.Vector3(0, 1, 0))
                         ' A unit step up in the body's own space is also a unit step up in the
                         ' world, so the body stands upright and unscaled along y.
                         Assert.Equal(1, up.y - body.A.GetPosition.y, 3)
                         Dim arm As things = DropPart("Arm.tva", 0.5, 0.5)
                         ' Dropped onto the body, the arm attaches to it.
                         Assert.Equal(body.index, arm.Parent)
                         Dim before As TV_3DVECTOR = arm.A.GetPosition
                         selectobject(body.index)
                         controlmovement("y", 10)
                         ' Moving the parent up by 10 carries the child up by 10.
                         Assert.Equal(before.y + 10, arm.A.GetPosition.y, 2)
                     End Sub)
    End Sub

    <Fact>
    Public Sub AttachingToATurnedPartKeepsThePartWhereItStands()
        MakerApp.Run(Sub()
                         MakerApp.Fresh()
                         Dim body As things = DropPart("Body.tva", 0.5, 0.5)
                         ' The head is dropped away from the body before it is attached.
                         Dim head As things = DropPart("Head.tva", 0.25, 0.8)
                         selectobject(body.index)
                         ControlRotation("csy", 90)
                         Dim stood As TV_3DVECTOR = head.MyCog.GlobalPosition
                         ' ConnectTo must keep the head's centre of gravity where it stands in the
                         ' world, despite the body's 90-degree turn.
                         head.ConnectTo(body)
                         ' Values are rounded to 2 places because Assert.Equal compares arrays
                         ' exactly.
                         Dim r = Function(v As TV_3DVECTOR) {Math.Round(v.x, 2), Math.Round(v.y, 2), Math.Round(v.z, 2)}
                         Assert.Equal(r(stood), r(head.MyCog.GlobalPosition))
                     End Sub)
    End Sub
End Class

<Collection("Maker")>
Public Class PickTests
    ''' <summary>
    ''' globalclickup marks a release for a single ClickonMonsterSphereCheck pass, and is then
    ''' cleared so later passes see none.
    ''' </summary>
    Friend Shared Sub Click()
        Input.globalclickup = True
        ClickonMonsterSphereCheck()
        Input.globalclickup = False
    End Sub

    ''' <summary>Presses where the pointer is, moves it dx pixels and releases, as the timer
    ''' frames of a gizmo drag do.</summary>
    Private Shared Sub Drag(ByVal dx As Integer)
        ' The press pass picks the handle, the pass after the dx move drags it, and the release
        ' click ends the drag.
        Input.button1 = True
        ClickonMonsterSphereCheck()
        Input.tmpMouseX += dx
        ClickonMonsterSphereCheck()
        Input.button1 = False
        Click()
    End Sub

    <Fact>
    Public Sub ClickingSelectsAPartThenOneOfItsBoneHandles()
        MakerApp.Run(Sub()
                         MakerApp.Fresh()
                         Dim body As things = PartTests.DropPart("Body.tva", 0.5, 0.5)
                         ' selectobject(0) clears the selection, so the click itself has to select
                         ' the body.
                         selectobject(0)
                         MakerApp.PointAt(0.5, 0.5)
                         Click()
                         Assert.Equal(body.index, selectedobject)
                         ' The position boxes are filled on selection, and TextBox4 shows y.
                         Assert.Equal(CStr(body.A.GetPosition.y), MakerApp.Form.TextBox4.Text)
                         Base()
                         ' Aim looks for the handle named br:, then the part index, then :1 for
                         ' bone 1.
                         Assert.True(MakerApp.Aim("br:" & body.index & ":1"))
                         Click()
                         Assert.Equal(1, msphere.conboneid)
                         ' The gizmo sphere moves to the chosen bone.
                         Assert.Equal(body.A.GetBonePosition(1).y, msphere.x.GetAbsolutePosition.y, 2)
                     End Sub)
    End Sub

    <Fact>
    Public Sub DraggingTheGizmoMovesTurnsAndWithShiftScales()
        MakerApp.Run(Sub()
                         MakerApp.Fresh()
                         Dim body As things = PartTests.DropPart("Body.tva", 0.5, 0.5)
                         Base()
                         Dim start As TV_3DVECTOR = body.Position
                         Assert.True(MakerApp.Aim("x"))
                         Dim handle As TVMesh = TVcore.CollisionResult.GetCollisionMesh ' its arrow runs along its own z
                         ' The handle's local z axis, taken into world space, lies mostly along x.
                         ' The handle named x therefore points along world x.
                         Dim along As TV_3DVECTOR = TVcore.tvMath.VSubtract(handle.GetWorldPosition(New TV_3DVECTOR(0, 0, 1)), handle.GetWorldPosition(New TV_3DVECTOR(0, 0, 0)))
                         Assert.True(Math.Abs(along.x) > Math.Abs(along.z))
                         Assert.True(MakerApp.Aim("z"))
                         ' A 200-pixel drag on the z handle changes z and leaves x exactly as it
                         ' was.
                         Drag(200)
                         Assert.NotEqual(start.z, body.Position.z)
                         Assert.Equal(start.x, body.Position.x)
                         Base()
                         Assert.True(MakerApp.Aim("csy"))
                         Drag(60)
                         ' A 60-pixel drag on the csy ring turns the part 60 degrees about y, one
                         ' degree per pixel.
                         Assert.Equal(60, body.A.GetRotation.y, 1)
                         Base()
                         Assert.True(MakerApp.Aim("x"))
                     End Sub)
        ' Shift is held on the real keyboard, outside Run, so the UI thread takes the key message
        ' before the next drag.
        MakerApp.Key("keydown", "shift")
        Try
            MakerApp.Run(Sub()
                             Dim body As things = Objects(selectedobject)
                             Dim aim As Integer = Input.tmpMouseX
                             Drag(200)
                             ' With Shift held, the drag scales bone 1 along x only, and the
                             ' actor's own scale stays 1 on every axis.
                             Assert.True(body.bonescale(1).x > 1)
                             Assert.Equal(1, body.bonescale(1).z)
                             Dim s As TV_3DVECTOR = body.A.GetScale
                             Assert.Equal({1.0F, 1.0F, 1.0F}, {s.x, s.y, s.z})
                             Dim scaled As Single = body.bonescale(1).x
                             ' The pointer is put back on the handle, since the last drag left it
                             ' 200 pixels away. A locked editor must then ignore the same drag.
                             setlock(True)
                             Input.tmpMouseX = aim
                             Drag(200)
                             setlock(False)
                             Assert.Equal(scaled, body.bonescale(1).x)
                         End Sub)
        Finally
            ' Shift is released even when an assertion fails, so later tests do not run with it
            ' held.
            MakerApp.Key("keyup", "shift")
        End Try
    End Sub

    <Fact>
    Public Sub DeleteKeyRemovesTheSelectedPart()
        MakerApp.Run(Sub()
                         MakerApp.Fresh()
                         PartTests.DropPart("Body.tva", 0.5, 0.5)
                         ' One input pass runs before the key goes down, one while it is down, and
                         ' one after it is up. Only then must the scene be empty.
                         monsterinput()
                     End Sub)
        MakerApp.Key("keydown", "Delete")
        MakerApp.Run(Sub() monsterinput())
        MakerApp.Key("keyup", "Delete")
        MakerApp.Run(Sub()
                         monsterinput()
                         ' A count of zero shows the selected body was removed.
                         Assert.Equal(0, Objects.Count)
                     End Sub)
    End Sub

    ''' <summary>Holds the button on the part for 51 frames, then slides what was picked up over
    ''' (overX, overY) when given, to (x, y), and releases there; returns the part that slid.</summary>
    Private Shared Function HoldAndSlide(ByVal part As things, ByVal x As Single, ByVal y As Single, Optional ByVal overX As Single = -1, Optional ByVal overY As Single = -1) As things
        ' Nothing is selected, so the hold has to pick the part itself.
        selectobject(0)
        Assert.True(MakerApp.Aim(part.A.GetName))
        Input.button1 = True
        ' Holding for 51 passes (0 to 50) starts OtherPartPlaceTimer, which marks the part as
        ' picked up.
        For i As Integer = 0 To 50
            ClickonMonsterSphereCheck()
        Next
        Input.button1 = False
        Assert.True(MakerApp.Form.OtherPartPlaceTimer.Enabled)
        ' The timer is stopped so the slide is stepped only by the calls below.
        MakerApp.Form.OtherPartPlaceTimer.Stop()
        If overX >= 0 Then
            MakerApp.PointAt(overX, overY)
            monsterpartslide()
        End If
        MakerApp.PointAt(x, y)
        ' The release pass drops whatever was picked up at (x, y).
        Input.globalclickup = True
        monsterpartslide()
        Input.globalclickup = False
        MakerApp.Form.Timer1.Stop()
        ' With Ctrl held, this is the copy rather than the part that was held.
        Return Objects(selectedobject)
    End Function

    <Fact>
    Public Sub HoldingAPartPicksItUpToSlideOntoAnotherAndCtrlSlidesACopy()
        ' The parts are declared outside both lambdas, so the second Run still sees them.
        Dim body, head As things
        MakerApp.Run(Sub()
                         MakerApp.Fresh()
                         body = PartTests.DropPart("Body.tva", 0.5, 0.5)
                         head = PartTests.DropPart("Head.tva", 0.25, 0.8)
                         Assert.Same(head, HoldAndSlide(head, 0.5, 0.5))
                         Assert.Equal(body.index, head.Parent)
                     End Sub)
        ' Holding Ctrl during the hold and release slides a copy instead of the head.
        MakerApp.Key("keydown", "ctrl")
        Try
            MakerApp.Run(Sub()
                             Dim copy As things = HoldAndSlide(head, 0.8, 0.8)
                             Assert.NotSame(head, copy)
                             Assert.Equal("Head.tva", copy.filename)
                             ' The copy released at (0.8, 0.8) gets no parent, and the original
                             ' head stays on the body.
                             Assert.Equal(0, copy.Parent)
                             Assert.Equal(body.index, head.Parent)
                         End Sub)
        Finally
            MakerApp.Key("keyup", "ctrl")
        End Try
    End Sub

    <Fact>
    Public Sub APartReleasedOverNothingIsPutBackWhereItStood()
        MakerApp.Run(Sub()
                         MakerApp.Fresh()
                         PartTests.DropPart("Body.tva", 0.5, 0.5)
                         Dim head As things = PartTests.DropPart("Head.tva", 0.5, 0.5)
                         selectobject(head.index)
                         ControlRotation("csy", 30)
                         Dim stood As TV_3DVECTOR = head.A.GetPosition, turned As TV_3DQUATERNION = head.A.GetQuaternion
                         MakerApp.Form.CheckBox9.Checked = False ' Show Ground off: nothing lies beyond the parts
                         ' The head passes over the body at (0.5, 0.48), then is released near the
                         ' corner, where nothing can be hit.
                         HoldAndSlide(head, 0.02, 0.02, 0.5, 0.48)
                         MakerApp.Form.CheckBox9.Checked = True
                         ' Released over nothing, the head has no parent, and its position and
                         ' turn are put back to 3 places.
                         Assert.Equal(0, head.Parent)
                         Dim r = Function(v As Single()) v.Select(Function(c) Math.Round(c, 3))
                         Assert.Equal(r({stood.x, stood.y, stood.z}), r({head.Position.x, head.Position.y, head.Position.z}))
                         Assert.Equal(r({turned.x, turned.y, turned.z, turned.w}), r({head.Quaternion.x, head.Quaternion.y, head.Quaternion.z, head.Quaternion.w}))
                         controlmovement("y", 10)
                         ' Moved 10 on y, it ends exactly 10 from where it stood, so it now moves
                         ' on its own.
                         Assert.Equal(10, TVcore.tvMath.GetDistanceVec3D(stood, head.A.GetPosition), 2)
                     End Sub)
    End Sub
End Class
