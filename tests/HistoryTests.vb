<Collection("Maker")>
Public Class HistoryTests
    <Theory>
    <InlineData("Monster")>
    <InlineData("Block")>
    <InlineData("Item")>
    Public Sub ThreeUndosWalkBackAndThreeRedosWalkForward(ByVal type As String)
        MakerApp.Run(Sub()
                         MakerApp.Fresh()
                         Loader.FileType = type
                         Dim body As things = PartTests.DropPart("Body.tva", 0.5, 0.5)
                         MakeChange() ' as releasing the click that dropped it does
                         selectobject(body.index)
                         Dim xs As New List(Of Single) From {body.Position.x}
                         For i As Integer = 1 To 3
                             controlmovement("x", 10)
                             xs.Add(Objects(1).Position.x)
                         Next
                         For i As Integer = 2 To 0 Step -1
                             Undo()
                             Assert.Equal(xs(i), Objects(1).Position.x)
                         Next
                         For i As Integer = 1 To 3
                             Redo()
                             Assert.Equal(xs(i), Objects(1).Position.x)
                         Next
                     End Sub)
    End Sub
End Class
