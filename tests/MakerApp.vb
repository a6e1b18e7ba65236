Imports System.Threading

''' <summary>
''' Starts the program once for all tests, as Maker.exe does: MakerDisplay's default instance is
''' shown on its own UI thread, which runs MakerDisplay_Load. The timers are then stopped, so each
''' test steps the routines the handlers call, on that thread, through Run.
''' </summary>
Public Class MakerApp
    Implements IDisposable
    Public Shared Form As MakerDisplay
    Public Shared StartScale As String

    Public Sub New()
        If Form IsNot Nothing Then Return
        Dim ready As New ManualResetEvent(False)
        Dim ui As New Thread(Sub()
                                 Form = Maker.My.MyProject.Forms.MakerDisplay
                                 AddHandler Form.Shown, Sub() ready.Set()
                                 Application.Run(Form)
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.IsBackground = True
        ui.Start()
        ready.WaitOne()
        Run(Sub() Form.stopothertimers())
        StartScale = Loader.MonsterScale
    End Sub

    Public Shared Sub Run(ByVal action As Action)
        Form.Invoke(action)
    End Sub

    ''' <summary>
    ''' An empty Monster with no history, nothing selected, the editor unlocked, the pointer over
    ''' the view and the camera looking at the origin from its starting angle.
    ''' </summary>
    Public Shared Sub Fresh()
        Form.stopothertimers()
        ClearMonster()
        ClearHistory()
        Loader.FileType = "Monster"
        setlock(False)
        TVcore.onscreen = True
        Input.button1 = False
        Input.rotate = 45 : Input.rotate2 = 45 : TVcore.autocamzoomplus = 0 : TVcore.FocusHeight = 0
        TVcore.camerafocusnode.SetPosition(0, 0, 0)
        MoveTheCamera()
    End Sub

    ''' <summary>Points at pixel (x, y) of the view, as a fraction of its size.</summary>
    Public Shared Sub PointAt(ByVal x As Single, ByVal y As Single)
        Input.tmpMouseX = CInt(Form.Display.ClientSize.Width * x)
        Input.tmpMouseY = CInt(Form.Display.ClientSize.Height * y)
    End Sub

    ''' <summary>Points at the first pixel of the view where a click picks the mesh or actor of
    ''' that name, as Collide picks; False when none does.</summary>
    Public Shared Function Aim(ByVal name As String) As Boolean
        For y As Integer = 0 To Form.Display.ClientSize.Height Step 3
            For x As Integer = 0 To Form.Display.ClientSize.Width Step 3
                Input.tmpMouseX = x : Input.tmpMouseY = y
                If Collide() Then
                    Dim r As TVCollisionResult = TVcore.CollisionResult
                    If r.GetCollisionObjectType = CONST_TV_OBJECT_TYPE.TV_OBJECT_MESH AndAlso r.GetCollisionMesh.GetMeshName = name Then Return True
                    If r.GetCollisionObjectType = CONST_TV_OBJECT_TYPE.TV_OBJECT_ACTOR AndAlso r.GetCollisionActor.GetName = name Then Return True
                End If
            Next
        Next
        Return False
    End Function

    ''' <summary>Presses or releases a key on the real keyboard of the display (xdotool); call it
    ''' outside Run, so the UI thread takes the key message.</summary>
    Public Shared Sub Key(ByVal state As String, ByVal key As String)
        Dim info As New ProcessStartInfo("xdotool", "search --name ""^Maker"" windowfocus --sync " & state & " " & key) With {.UseShellExecute = False}
        Using p As Process = Process.Start(info)
            p.WaitForExit()
        End Using
        Thread.Sleep(300)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Run(Sub()
                Form.stopothertimers()
                Form.Dispose()
                Application.ExitThread()
            End Sub)
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub
End Class

<CollectionDefinition("Maker")>
Public Class MakerCollection
    Implements ICollectionFixture(Of MakerApp)
End Class
