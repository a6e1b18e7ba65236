Imports System.Text.RegularExpressions

<Collection("Maker")>
Public Class ExportTests
    <Fact>
    Public Sub ExportWritesAMeshPerPartAndLeavesThePartsWhereTheyWere()
        MakerApp.Run(Sub()
                         MakerApp.Fresh()
                         PartTests.DropPart("Body.tva", 0.5, 0.5)
                         PartTests.DropPart("Arm.tva", 0.5, 0.5)
                         Dim head As things = PartTests.DropPart("Head.tva", 0.4, 0.6)
                         ' MakeChange records the three dropped parts as a history point, before
                         ' the head is moved and turned.
                         MakeChange()
                         selectobject(head.index)
                         controlmovement("x", 10)
                         Dim moved As TV_3DVECTOR = head.A.GetPosition
                         ControlRotation("csy", 30)
                         Dim where = Objects.Values.Select(Function(p) p.A.GetPosition).ToList()
                         Dim turned As TV_3DQUATERNION = head.A.GetQuaternion
                         Dim lo, hi As TV_3DVECTOR
                         head.A.GetBoundingBox(lo, hi)
                         ' Cancelling the export dialog must leave every part's position and the
                         ' head's turn untouched.
                         Assert.Equal(1, SaveLoadTests.Answer(DialogResult.Cancel, Sub() MakerApp.Form.Export.PerformClick()))
                         Assert.Equal(where, Objects.Values.Select(Function(p) p.A.GetPosition))
                         Assert.Equal(turned.y, Objects(3).A.GetQuaternion.y, 3)

                         Dim file As String = Path.Combine(Path.GetTempPath(), "h4-export.x")
                         ExportMesh(file) ' as Export_Click does once its dialog is confirmed
                         Dim x As String = IO.File.ReadAllText(file)
                         Assert.StartsWith("xof 0303txt 0032", x)
                         ' Each part's mesh block is matched by 24 vertex lines followed by a face
                         ' count of 12, so one block per part gives 3.
                         Dim meshes As MatchCollection = Regex.Matches(x, "Mesh (\w+) {\s+24;\s+((?:[-\d.]+;[-\d.]+;[-\d.]+;[,;]\s+){24})12;")
                         Assert.Equal(3, meshes.Count)
                         ' The third block belongs to the head. Its vertices are parsed as x;y;z
                         ' triples.
                         Dim v = Regex.Matches(meshes(2).Groups(2).Value, "([-\d.]+);([-\d.]+);([-\d.]+);").Cast(Of Match).Select(Function(m) New TV_3DVECTOR(CSng(m.Groups(1).Value), CSng(m.Groups(2).Value), CSng(m.Groups(3).Value))).ToList()
                         ' The vertex extremes match the head's bounding box taken before the
                         ' export, so the mesh is written where the head stands.
                         Assert.Equal(lo.x, v.Min(Function(p) p.x), 2)
                         Assert.Equal(hi.z, v.Max(Function(p) p.z), 2)
                         ' Undo brings back the moved position with no turn. The export therefore
                         ' added no history step, and the turn was the last step.
                         Undo()
                         Assert.Equal(moved, Objects(3).A.GetPosition)
                         Assert.Equal(1, Objects(3).Quaternion.w, 3)
                     End Sub)
    End Sub

    <Fact>
    Public Sub SaveImageWritesAPictureOfTheView()
        MakerApp.Run(Sub()
                         MakerApp.Fresh()
                         Dim file As String = Path.Combine(Path.GetTempPath(), "h4-view.png")
                         ' The file is deleted first so that one left by an earlier run cannot
                         ' pass the size check.
                         IO.File.Delete(file)
                         ' ToolStripButton5 once its dialog is confirmed
                         TakePicture()
                         Engine.Screenshot(file, CONST_TV_IMAGEFORMAT.TV_IMAGE_PNG)
                         Using pic As New Drawing.Bitmap(file)
                             ' The saved picture has the same size as the view's client area.
                             Assert.Equal(MakerApp.Form.Display.ClientSize, pic.Size)
                         End Using
                     End Sub)
    End Sub
End Class
