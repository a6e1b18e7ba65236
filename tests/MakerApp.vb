Imports System.Threading

''' <summary>
''' Starts the program once for all tests, as Maker.exe does: MakerDisplay's default instance is
''' shown on its own UI thread, which runs MakerDisplay_Load. The timers are then stopped, so each
''' test steps the routines the handlers call, on that thread, through Run.
''' </summary>
Public Class MakerApp
    Implements IDisposable
    Public Shared Form As MakerDisplay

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
        selectobject(0)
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

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.BeginInvoke(New Action(AddressOf Application.ExitThread))
    End Sub
End Class

<CollectionDefinition("Maker")>
Public Class MakerCollection
    Implements ICollectionFixture(Of MakerApp)
End Class
