''' <summary>
''' Starts the plug-in as the example host does: an Entry made from a profile and a machine state,
''' UCCNCplugin with Init_event and Showup_event, and Loop_event called from the test's thread.
''' </summary>
Friend Class TestHost
    Implements IDisposable

    Public Shared ReadOnly IniFileName As String = IO.Path.Combine(Application.StartupPath, "Plugins", "Pinout.ini")
    Public Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
    Public UC As Plugininterface.Entry
    Public Plugin As New UCCNCplugin

    ''' <summary>
    ''' state holds the machine state's lines beside field 907, and settings the text of the
    ''' window's own settings file, which is removed where there is none.
    ''' </summary>
    Public Sub New(ByVal device As String, Optional ByVal profile As String = "", Optional ByVal state As String = "", Optional ByVal settings As String = Nothing)
        IO.Directory.CreateDirectory(Folder)
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(IniFileName))
        IO.File.Delete(IniFileName)
        If settings IsNot Nothing Then IO.File.WriteAllText(IniFileName, settings)
        WriteProfile(profile)
        IO.File.WriteAllText(IO.Path.Combine(Folder, "Machine.state"), "[Fields]" & vbLf & "907=" & device & vbLf & state)
        UC = New Plugininterface.Entry(IO.Path.Combine(Folder, "Profile.pro"), IO.Path.Combine(Folder, "Machine.state"))
        Plugin.Init_event(UC)
        Plugin.Showup_event()
        WaitFor(Function() Plugin.FormIsReady)
    End Sub

    Public Sub WriteProfile(ByVal profile As String)
        IO.File.WriteAllText(IO.Path.Combine(Folder, "Profile.pro"), profile)
    End Sub

    Public ReadOnly Property Form As PluginForm
        Get
            Return Plugin.Form
        End Get
    End Property

    Public Function OnUI(Of T)(ByVal f As Func(Of T)) As T
        Return CType(Form.Invoke(f), T)
    End Function

    Public Sub OnUI(ByVal a As Action)
        Form.Invoke(a)
    End Sub

    Public Shared Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim until As Date = Date.Now.AddSeconds(20)
        Do Until condition()
            If Date.Now > until Then Throw New TimeoutException()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>
    ''' Selects a tab and runs the host's loop once.
    ''' </summary>
    Public Sub Tick(ByVal page As Integer)
        OnUI(Sub() Form.tcPorts.SelectedIndex = page)
        Plugin.Loop_event()
    End Sub

    Public Function Page(ByVal index As Integer) As Control
        Return OnUI(Function() Form.tcPorts.TabPages(index).Controls(0))
    End Function

    ''' <summary>
    ''' The fill colour of an LED's image.
    ''' </summary>
    Public Function Colour(ByVal led As PictureBox) As Color
        Return OnUI(Function() CType(led.Image, Bitmap).GetPixel(8, 8))
    End Function

    Public Function PinLED(ByVal port As Integer, ByVal pin As Integer) As PictureBox
        Return CType(Page(port).Controls("LED" & pin), PictureBox)
    End Function

    ''' <summary>
    ''' Closes the window as the user does, with the Close button, and waits until it has closed.
    ''' </summary>
    Public Sub Close()
        OnUI(Sub() Form.btnClose.PerformClick())
        WaitFor(Function() Plugin.LoopStop)
        Plugin.Shutdown_event()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Plugin.Shutdown_event()
        IO.Directory.Delete(Folder, True)
    End Sub

End Class
