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

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.BeginInvoke(New Action(AddressOf Application.ExitThread))
    End Sub
End Class

<CollectionDefinition("Maker")>
Public Class MakerCollection
    Implements ICollectionFixture(Of MakerApp)
End Class
