' Keeps an undo/redo history of whole-scene snapshots, rebuilds the scene from one, and sets up a
' walkaround view. History maps a step number to a SaveString text, hist is the current step and
' histmin the oldest kept key. MakeChange stores a step only after dohistory has been set, and it
' clears the flag again. Undo and Redo move hist by one and rebuild the scene through ClearMonster
' followed by LoadfromString. ClearHistory resets all four fields, so the next recorded step is
' key 1.
Imports System
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports MTV3D65

Module Egads
    Public History As New System.Collections.Generic.SortedList(Of Integer, String)
    Public hist As Integer = 0
    Public histmin As Integer = 1
    Public dohistory As Boolean
    Public walkmesh As TVMesh

    ''' <summary>
    ''' Enlarges the ground tenfold and attaches every object whose Parent is 0 to one shared box
    ''' mesh. The box is built on first use, kept disabled and reused on later calls, and
    ''' EndWalkaround only restores the ground scale.
    ''' </summary>
    Public Sub StartWalkaround()
        groundobject.SetScale(10, 10, 10)
        If walkmesh Is Nothing Then
            walkmesh = Scene.CreateMeshBuilder()
            walkmesh.CreateBox(1, 1, 1)
            walkmesh.Enable(False)
        End If

        SyncLock Objects
            Dim pair As KeyValuePair(Of Integer, things)
            For Each pair In Objects
                If pair.Value.Parent = 0 Then
                    pair.Value.A.AttachTo(CONST_TV_NODETYPE.TV_NODE_MESH, walkmesh.GetIndex(), 1, True)
                End If
            Next
        End SyncLock
    End Sub

    Public Sub EndWalkaround()
        groundobject.SetScale(1, 1, 1)
    End Sub

    Public Sub WalkingInput()
    End Sub

    Public Sub ClearHistory()
        History.Clear()
        hist = 0
        histmin = 1
        dohistory = False
    End Sub

    ''' <summary>
    ''' A call without dohistory set does nothing, and each armed call stores exactly one step. For
    ''' example, with keys 1 to 3 and hist at 1 after two undos, the next change overwrites key 2
    ''' and drops key 3.
    ''' </summary>
    Public Sub MakeChange()
        If dohistory = True Then
            dohistory = False
            hist += 1
            ' Writing at hist + 1 overwrites a stale redo entry at that key, and the redo keys
            ' above it are dropped, since a new change ends what could be redone.
            If History.ContainsKey(hist) Then
                History(hist) = SaveString()
            Else
                History.Add(hist, SaveString())
            End If
            While History.Keys(History.Count - 1) > hist
                History.RemoveAt(History.Count - 1)
            End While
            ' Trimming starts once the list passes 20 entries, and it removes the oldest key,
            ' histmin.
            If History.Count > 20 Then
                ' With keys 1 to 21 present, key 1 is removed and histmin becomes 2, so 20 steps
                ' stay.
                History.Remove(histmin)
                histmin += 1
            End If
        End If
    End Sub

    Public Sub Undo()
        ' The step below hist must exist, so the first recorded snapshot is the earliest state
        ' Undo can reach. Selection is reset to 0 before the scene is cleared, and the lock state
        ' read beforehand is reapplied after the reload. The tool strip and tabs are disabled only
        ' while this runs.
        If History.ContainsKey(hist - 1) Then
            MakerDisplay.ToolStrip1.Enabled = False
            MakerDisplay.TabControl1.Enabled = False
            selectobject(0)
            selectbone(0)
            hist -= 1
            Dim Lock As Boolean
            Lock = islocked
            ClearMonster()
            LoadfromString(History(hist))
            setlock(Lock)
            MakerDisplay.ToolStrip1.Enabled = True
            MakerDisplay.TabControl1.Enabled = True
        End If
    End Sub

    Public Sub Redo()
        ' Mirrors Undo one step forward, but leaves the tool strip and tabs enabled throughout.
        If History.ContainsKey(hist + 1) Then
            selectobject(0)
            selectbone(0)
            Dim Lock As Boolean
            Lock = islocked
            hist += 1
            ClearMonster()
            LoadfromString(History(hist))
            setlock(Lock)
        End If
    End Sub

    ''' <summary>
    ''' Only lines after the first line starting with StartData are collected, and that line itself
    ''' is left out. A line starting with SoundData also starts a separate sound text. The collected
    ''' text is split on "~" into name, creator, file type and type-specific fields, so it needs at
    ''' least three fields, and a Monster needs at least seven. For example,
    ''' "Box~Ann~Block~&lt;parts&gt;" loads field 3 and fills both text boxes.
    ''' </summary>
    Public Sub LoadfromString(ByVal str As String)
        Dim data As String = ""
        Dim Dosave As Boolean
        Dim dosavesound As Boolean
        Dim sounddata As String = ""
        Dim reader As System.IO.StringReader

        Dim stringbreak() As String

        reader = New System.IO.StringReader(str)
        Dim txt As String

        While reader.Peek >= 0
            txt = reader.ReadLine
            If Dosave = False Then
                If txt.StartsWith("StartData") Then
                    Dosave = True
                    dosavesound = False
                End If
            Else
                data = data & txt & vbCrLf
            End If
            If dosavesound = False Then
                If txt.StartsWith("SoundData") Then
                    dosavesound = True
                End If
            Else
                sounddata = sounddata & txt & vbCrLf
            End If
        End While
        reader.Close()

        stringbreak = data.Split("~")
        ObjectName = stringbreak(0)
        Creator = stringbreak(1)
        FileType = stringbreak(2)
        MakerDisplay.TextBox1.Text = ObjectName
        MakerDisplay.TextBox2.Text = Creator
        Select Case FileType
            Case "Monster"
                LoadObject(stringbreak(3))
                storeAnimations(stringbreak(4))
                MonsterScale = stringbreak(6).Trim()
                If Val(MonsterScale) = vbNullString Then
                    MonsterScale = 1
                End If

            Case "Stuff", "Block"
                LoadObject(stringbreak(3))
            Case "Hat", "Sword", "Shield", "Item"
                LoadObject(stringbreak(3))
        End Select
    End Sub

End Module
