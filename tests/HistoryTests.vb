''' <summary>
''' Each test builds history by moving a dropped part with controlmovement, then walks back and
''' forth with Undo and Redo, comparing against positions saved along the way. History is keyed by
''' the counter hist, so the steps left can be counted by checking for hist - 1. The same walk is
''' repeated for each file type, after a new branch, past the history's size, and for animation
''' text.
''' </summary>
<Collection("Maker")>
Public Class HistoryTests
    <Theory>
    <InlineData("Monster")>
    <InlineData("Block")>
    <InlineData("Item")>
    Public Sub ThreeUndosWalkBackAndThreeRedosWalkForward(ByVal type As String)
        MakerApp.Run(Sub()
                         MakerApp.Fresh()
                         ' The file type is set after Fresh, because Fresh always resets it to
                         ' Monster.
                         Loader.FileType = type
                         Dim body As things = PartTests.DropPart("Body.tva", 0.5, 0.5)
                         MakeChange() ' as releasing the click that dropped it does
                         selectobject(body.index)
                         ' xs(0) is the dropped pose, and xs(i) is the pose after i moves of 10.
                         Dim xs As New List(Of Single) From {body.Position.x}
                         For i As Integer = 1 To 3
                             controlmovement("x", 10)
                             xs.Add(Objects(1).Position.x)
                         Next
                         ' Undoing from xs(3) visits xs(2), xs(1) and xs(0) in turn.
                         For i As Integer = 2 To 0 Step -1
                             Undo()
                             Assert.Equal(xs(i), Objects(1).Position.x)
                         Next
                         ' Redo walks forward through xs(1), xs(2) and xs(3) again.
                         For i As Integer = 1 To 3
                             Redo()
                             Assert.Equal(xs(i), Objects(1).Position.x)
                         Next
                     End Sub)
    End Sub

    <Fact>
    Public Sub ANewChangeAfterUndoEndsTheRedoSteps()
        MakerApp.Run(Sub()
                         MakerApp.Fresh()
                         PartTests.DropPart("Body.tva", 0.5, 0.5)
                         MakeChange()
                         selectobject(1)
                         Dim xs As New List(Of Single) From {Objects(1).Position.x}
                         For i As Integer = 1 To 3
                             controlmovement("x", 10)
                             xs.Add(Objects(1).Position.x)
                         Next
                         ' Two undos go back to xs(1), and the y move then starts a new branch.
                         Undo() : Undo()
                         selectobject(1)
                         controlmovement("y", 10)
                         Dim now As TV_3DVECTOR = Objects(1).Position
                         ' With the redo steps gone, Redo leaves the part where it is.
                         Redo()
                         Assert.Equal(now, Objects(1).Position)
                         ' The first undo takes back only the y move. The next one returns to the
                         ' dropped pose xs(0).
                         Undo()
                         Assert.Equal(xs(1), Objects(1).Position.x)
                         Assert.Equal(now.y - 10, Objects(1).Position.y, 3)
                         Undo()
                         Assert.Equal(xs(0), Objects(1).Position.x)
                     End Sub)
    End Sub

    <Fact>
    Public Sub PastTwentyStepsTheOldestIsDropped()
        MakerApp.Run(Sub()
                         MakerApp.Fresh()
                         PartTests.DropPart("Body.tva", 0.5, 0.5)
                         selectobject(1)
                         ' Twenty-five moves are more than the history keeps.
                         For i As Integer = 1 To 25
                             controlmovement("y", 10)
                         Next
                         Dim undone As Integer = 0
                         ' Undo is possible while an entry sits just below hist. Nineteen undos
                         ' mean 20 states are kept: the current one and 19 older ones.
                         While History.ContainsKey(hist - 1)
                             Undo() : undone += 1
                         End While
                         Assert.Equal(19, undone)
                     End Sub)
    End Sub

    <Fact>
    Public Sub DeletingActionBCanBeUndone()
        MakerApp.Run(Sub()
                         MakerApp.Fresh()
                         PartTests.DropPart("Body.tva", 0.5, 0.5)
                         ' Animation B's text is set, then recorded with dohistory on.
                         Anis(2) = "0:1:no sound" & vbCrLf
                         dohistory = True : MakeChange()
                         MakerApp.Form.TabControl1.SelectedTab = MakerApp.Form.TabPage1
                         ' After a Yes, Button31 on TabPage1 deletes the animation, and its slot
                         ' then reads none.
                         Assert.Equal(1, SaveLoadTests.Answer(DialogResult.Yes, Sub() MakerApp.Form.Button31.PerformClick()))
                         Assert.Equal("none", Anis(2))
                         Undo()
                         ' Undo restores the text exactly, including its line end.
                         Assert.Equal("0:1:no sound" & vbCrLf, Anis(2))
                         ' The tab is set back to Parts and the timers are stopped, since tab
                         ' changes can start timers that would run between tests.
                         MakerApp.Form.TabControl1.SelectedTab = MakerApp.Form.Parts
                         MakerApp.Form.stopothertimers()
                     End Sub)
    End Sub
End Class
