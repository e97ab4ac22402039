''' <summary>
''' The plug-in's main class: the host program creates it, hands it its API object in Init_event
''' and calls its events. The window runs on a thread of its own, with its own message loop.
''' </summary>
Public Class UCCNCplugin

    Public UC As Plugininterface.Entry
    Public FormIsReady As Boolean = False
    Public LoopStop As Boolean = False
    Public LoopWorking As Boolean = False
    Public buttdesc As List(Of Plugininterface.Entry.Functionproperties)
    Public leddesc As List(Of Plugininterface.Entry.Functionproperties)
    Friend Form As PluginForm
    Private FormThread As Threading.Thread

    Public Sub Init_event(ByVal UC As Plugininterface.Entry)
        Me.UC = UC
        buttdesc = UC.Getbuttondescriptions()
        leddesc = UC.GetLEDdescriptions()
    End Sub

    ''' <summary>
    ''' Opens the window, unless it is open already.
    ''' </summary>
    Public Sub Showup_event()
        If FormThread IsNot Nothing AndAlso FormThread.IsAlive Then Exit Sub
        FormThread = New Threading.Thread(AddressOf RunForm)
        FormThread.SetApartmentState(Threading.ApartmentState.STA)
        FormThread.Start()
    End Sub

    Private Sub RunForm()
        Form = New PluginForm(Me)
        Application.Run(Form)
    End Sub

    ''' <summary>
    ''' Called by the host from a thread of its own. LoopWorking is set before the flags are read,
    ''' so that Closeform, which sets LoopStop and then waits on LoopWorking, never closes the
    ''' window under a running update.
    ''' </summary>
    Public Sub Loop_event()
        LoopWorking = True
        Try
            If FormIsReady And Not LoopStop Then Form.Invoke(New MethodInvoker(AddressOf Form.UpdateControls))
        Finally
            LoopWorking = False
        End Try
    End Sub

    ''' <summary>
    ''' Closes an open window through its own closing path, and waits until it has closed.
    ''' </summary>
    Public Sub Shutdown_event()
        If FormThread Is Nothing OrElse Not FormThread.IsAlive Then Exit Sub
        If Not LoopStop Then Form.Invoke(New MethodInvoker(AddressOf Form.Close))
        FormThread.Join()
    End Sub

End Class
