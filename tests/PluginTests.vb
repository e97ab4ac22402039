''' <summary>
''' Tests the window as a whole: its title and tabs for a device, the function monitor's columns and
''' LEDs, and the reset of those columns. It also covers what is saved on close and read at the next
''' start, and jog being disabled while the window is active. Each test drives a TestHost and reads
''' controls on the window's thread through OnUI.
''' </summary>
Public Class PluginTests

    ''' <summary>
    ''' ARGB values of the LED images, compared with host.Colour of a PictureBox; PortTests uses
    ''' them too.
    ''' </summary>
    Public Shared ReadOnly Off As Integer = Color.FromArgb(128, 128, 128).ToArgb
    Public Shared ReadOnly Green As Integer = Color.FromArgb(0, 255, 0).ToArgb
    Public Shared ReadOnly Red As Integer = Color.FromArgb(255, 0, 0).ToArgb
    Public Shared ReadOnly Orange As Integer = Color.FromArgb(255, 165, 0).ToArgb
    Public Shared ReadOnly Power As Integer = Color.FromArgb(0, 0, 255).ToArgb

    ''' <summary>
    ''' The texts of the function monitor tab's labels, in control order.
    ''' </summary>
    Private Function FnLabels(ByVal host As TestHost) As String()
        Return host.OnUI(Function() host.Form.tpIOFn.Controls.OfType(Of Label).Select(Function(l) l.Text).ToArray)
    End Function

    <Fact>
    Public Sub WindowOpensForTheDeviceWithTheDefaultFunctionMonitor()
        Using host As New TestHost("UC300ETH_5LPT")
            Assert.Equal("Pin mapping - Core: UC300ETH, device: UC300ETH_5LPT", host.OnUI(Function() host.Form.Text))
            Assert.Equal(7, host.OnUI(Function() host.Form.tcPorts.TabCount))
            Assert.Equal("X Limit -", FnLabels(host)(0))
            Assert.Contains("Anti down enable", FnLabels(host))
        End Using
    End Sub

    <Fact>
    Public Sub FunctionMonitorLEDsFollowTheHost()
        Using host As New TestHost("UC100", state:="[LEDs]" & vbLf & "38=True" & vbLf & "50=True" & vbLf & "18=True" & vbLf,
                                   settings:="[FunctionMonitor]" & vbLf & "Column1=I,38,In|O,50,Out|F,18,Flag|NI,5,Not in" & vbLf)
            Assert.Equal({"In", "Out", "Flag", "Not in"}, FnLabels(host))
            host.Tick(0)
            Dim leds As PictureBox() = host.OnUI(Function() host.Form.tpIOFn.Controls.OfType(Of PictureBox).ToArray)
            Assert.Equal({Green, Red, Orange, Green}, leds.Select(Function(led) host.Colour(led).ToArgb))
            host.UC.LEDs(38) = False
            host.UC.LEDs(5) = True
            host.Tick(0)
            Assert.Equal({Off, Red, Orange, Off}, leds.Select(Function(led) host.Colour(led).ToArgb))
        End Using
    End Sub

    <Fact>
    Public Sub ResetFnMonitorPutsTheDefaultColumnsBack()
        Using host As New TestHost("UC100", settings:="[FunctionMonitor]" & vbLf & "Column1=I,38,Mine" & vbLf)
            Assert.Equal({"Mine"}, FnLabels(host))
            host.OnUI(Sub() host.Form.btnResetFnM.PerformClick())
            Assert.Equal("X Limit -", FnLabels(host)(0))
            Assert.DoesNotContain("Mine", FnLabels(host))
        End Using
    End Sub

    <Fact>
    Public Sub CloseSavesThePlaceAndTheColumnsForTheNextStart()
        ' The second item's label is "Out, M3", yet after a restart only "Out" shows, so the comma
        ' ends the label.
        Using host As New TestHost("UC100", settings:="[FunctionMonitor]" & vbLf & "Column2=I,38,Mine|O,50,Out, M3" & vbLf)
            host.OnUI(Sub() host.Form.Location = New Point(40, 30))
            ' As under a debugger, a call on the window from another thread throws.
            Control.CheckForIllegalCrossThreadCalls = True
            ' Close fails if it touches a control from a thread other than the window's. The flag
            ' is put back in Finally so later tests run without it.
            Try
                host.Close()
            Finally
                Control.CheckForIllegalCrossThreadCalls = False
            End Try
        End Using
        ' The settings written on close are fed back whole as the next host's settings, to check
        ' the round trip.
        Dim saved As String = IO.File.ReadAllText(TestHost.IniFileName)
        Assert.Contains("WindowPos=40,30", saved)
        Using host As New TestHost("UC100", settings:=saved)
            Assert.Equal(New Point(40, 30), host.OnUI(Function() host.Form.Location))
            Assert.Equal({"Mine", "Out"}, FnLabels(host))
        End Using
    End Sub

    ''' <summary>
    ''' Xvfb has no window manager to activate windows, so the test raises what one reports.
    ''' </summary>
    <Fact>
    Public Sub JogIsDisabledWhileTheWindowIsActive()
        Using host As New TestHost("UC100")
            host.OnUI(Sub() Raise(host.Form, "OnActivated"))
            Assert.True(host.UC.Jogdisabled)
            host.OnUI(Sub() Raise(host.Form, "OnDeactivate"))
            Assert.False(host.UC.Jogdisabled)
        End Using
    End Sub

    ''' <summary>
    ''' Calls a protected Form method by reflection, with empty event arguments.
    ''' </summary>
    Private Sub Raise(ByVal form As Form, ByVal method As String)
        GetType(Form).GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, New Object() {EventArgs.Empty})
    End Sub

End Class
