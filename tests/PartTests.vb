<Collection("Maker")>
Public Class PartTests
    ''' <summary>Picks a part from the list and drops it where the pointer is, as the
    ''' PartPlaceTimer does, with the button held on the last step.</summary>
    Friend Shared Function DropPart(ByVal file As String, ByVal x As Single, ByVal y As Single) As things
        MakerApp.Form.PartsList.SelectedItem = file
        MakerApp.Form.PartPlaceTimer.Stop()
        Dim part As things = Objects(wobjectcount)
        MakerApp.PointAt(x, y)
        newmonsterpartinput()
        Input.button1 = True
        newmonsterpartinput()
        Input.button1 = False
        MakerApp.Form.Timer1.Stop()
        Return part
    End Function

    <Fact>
    Public Sub AddedPartStandsOnTheGroundAndASecondAttachesToIt()
        MakerApp.Run(Sub()
                         MakerApp.Fresh()
                         Dim body As things = DropPart("Body.tva", 0.5, 0.5)
                         Assert.True(Objects.ContainsKey(body.index))
                         Assert.Equal(0, body.Position.y, 1)
                         Dim up As TV_3DVECTOR = body.A.GetWorldPosition(TVcore.globals.Vector3(0, 1, 0))
                         Assert.Equal(1, up.y - body.A.GetPosition.y, 3)
                         Dim arm As things = DropPart("Arm.tva", 0.5, 0.5)
                         Assert.Equal(body.index, arm.Parent)
                         Dim before As TV_3DVECTOR = arm.A.GetPosition
                         selectobject(body.index)
                         controlmovement("y", 10)
                         Assert.Equal(before.y + 10, arm.A.GetPosition.y, 2)
                     End Sub)
    End Sub
End Class
