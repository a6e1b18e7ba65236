' Reads and writes a plain text settings file of "Key: value" lines in Windows-1252, holding the
' author name, the frame counter switch and the debug switch. If the file is missing, loading
' writes a new one from the current defaults instead. UpdateConfigSettings then pushes the values
' to the form and the engine.
Imports System.IO

Module config
    Public showFPS As Boolean = False
    Public configFile As String = "\makerconfig.txt"
    Public DebugEnable As Boolean = True

    Public Sub LoadConfigFile(ByVal file As String)

        Loader.FileName = file

        Dim thisline As String = ""
        If IO.File.Exists(Loader.FileName) Then

            Dim cp1252 As System.Text.Encoding = System.Text.Encoding.GetEncoding("windows-1252")
            Using sr As StreamReader = New StreamReader(New FileStream(Loader.FileName, IO.FileMode.Open), cp1252)
            Do While sr.Peek() >= 0
                thisline = sr.ReadLine()
                If thisline.Contains(":") Then
                    ' The key is the text before the first colon and the value only the next
                    ' piece, so a value containing a colon is cut there; unknown keys are ignored.
                    Dim tmp() As String = thisline.Split(":")
                    tmp(1) = tmp(1).Trim(" ")

                    If tmp(0) = "Author" Then
                        Loader.Creator = tmp(1)
                    ElseIf tmp(0) = "ShowFPS" Then
                        showFPS = CBool(tmp(1))
                    ElseIf tmp(0) = "Debug" Then
                        DebugEnable = CBool(tmp(1))
                    End If
                End If
            Loop
            End Using
        Else

            WriteConfigFile(TVcore.AppPath + configFile)

        End If
    End Sub
    Public Sub WriteConfigFile(ByVal file As String)
        Dim contents As String = ""
        contents = contents & "Author: " & Loader.Creator & vbCrLf
        ' Booleans are written as True or False, which CBool reads back on load.
        contents = contents & "ShowFPS: " & showFPS & vbCrLf
        contents = contents & "Debug: " & DebugEnable
        IO.File.WriteAllText(file, contents, System.Text.Encoding.GetEncoding("windows-1252"))
    End Sub

    Public Sub UpdateConfigSettings()
        ' relating to text box within maker display form.
        MakerDisplay.TextBox2.Text = Loader.Creator
        TVcore.Engine.DisplayFPS(showFPS)
        If TVcore.startedup Then
            Loader.SetFileTypeStuff()
        End If
    End Sub

End Module
