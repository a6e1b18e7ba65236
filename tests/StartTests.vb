''' <summary>
''' Checks the state right after startup: the parts list holds exactly the three part files, the
''' sound box holds three entries including "no sound", the config file exists, and the start scale
''' is "2".
''' </summary>
<Collection("Maker")>
Public Class StartTests
    <Fact>
    Public Sub StartFillsTheListsAndWritesTheConfig()
        MakerApp.Run(Sub()
                         Dim f As MakerDisplay = MakerApp.Form
                         Assert.Equal({"Arm.tva", "Body.tva", "Head.tva"}, f.PartsList.Items.Cast(Of Object).Select(Function(o) o.ToString).OrderBy(Function(s) s))
                         Assert.Contains("no sound", f.ComboBox3.Items.Cast(Of Object).Select(Function(o) o.ToString))
                         Assert.Equal(3, f.ComboBox3.Items.Count)
                         ' Backslashes become forward slashes so the path works on a file system
                         ' that separates with "/".
                         Assert.True(File.Exists((TVcore.AppPath + configFile).Replace("\"c, "/"c)))
                         Assert.Equal("2", MakerApp.StartScale) ' the bar starts at 8 and the label at "Scale: 2"
                     End Sub)
    End Sub
End Class
