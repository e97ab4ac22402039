''' <summary>
''' Tests the port tabs: which tab classes each device gets, the board terminal names and colours,
''' and where profile functions land on pins. It also covers LED colours following the host, the
''' connector layout switch and a reload of a changed profile. Port casts a page's first control to
''' DigitalPort to read its info and layout.
''' </summary>
Public Class PortTests

    Private Function Port(ByVal host As TestHost, ByVal page As Integer) As DigitalPort
        Return CType(host.Page(page), DigitalPort)
    End Function

    ''' <summary>
    ''' Each tab's text and control class name are joined by "|" after Skip(1) leaves out the first
    ''' tab.
    ''' </summary>
    <Theory>
    <InlineData("UC100", "I/O port 1:LPTPort")>
    <InlineData("UC300ETH_5LPT", "I/O port 1:LPTPort|I/O port 2:LPTPort|I/O port 3:LPTPort|I/O port 4:LPTPort|I/O port 5:LPTPort|Analog ports:Analog300")>
    <InlineData("UC300ETH_UB1", "I/O port 1:UB1Port|I/O port 2:UB1Port|I/O port 3:UB1Port|I/O port 4:LPTPort|I/O port 5:LPTPort|Analog ports:Analog2Ports")>
    <InlineData("UC300ETH_M45", "I/O port 1:LPTPort|I/O port 2:LPTPort|I/O port 3:LPTPort|I/O port 4:LPTPort|I/O port 5:LPTPort|Analog ports:Analog2Ports")>
    <InlineData("UC400ETH", "I/O port 1:LPTPort|I/O port 2:LPTPort")>
    <InlineData("UC300_5441", "Inputs 1-27:In5441|Inputs 28-54:In5441|Outputs 1-21:Out5441|Outputs 22-41:Out5441|Analog ports:Analog4Ports")>
    <InlineData("UC300_M44", "I/O port 1:LPTPort|I/O port 2:LPTPort|I/O port 3:LPTPort|Input port:IO21PinPort|Output port:IO21PinPort|Analog ports:Analog2Ports")>
    Public Sub EachDeviceGetsItsTabs(ByVal device As String, ByVal tabs As String)
        Using host As New TestHost(device)
            Dim pages As String() = host.OnUI(Function() host.Form.tcPorts.TabPages.Cast(Of TabPage).Skip(1).Select(Function(p) p.Text & ":" & p.Controls(0).GetType.Name).ToArray)
            Assert.Equal(tabs, String.Join("|", pages))
        End Using
    End Sub

    <Fact>
    Public Sub BoardsShowTheirTerminalsAndNumbering()
        ' On UC300_5441, input 30 is pin 3 of the second input tab (27 + 3) and output 25 is pin 4
        ' of the second output tab (21 + 4). The negate flag adds "/".
        Dim profile As String = "[IOsetupsettings]" & vbLf & "Estopportnumber=1" & vbLf & "Estoppinnumber=30" & vbLf &
            "Probeportnumber=2" & vbLf & "Probepinnumber=25" & vbLf & "Probepinnegate=True" & vbLf
        Using host As New TestHost("UC100")
            Assert.True(Port(host, 1).IsDB25)
        End Using
        Using host As New TestHost("UC300ETH_UB1")
            Assert.Equal("[K1]", Port(host, 1).GetInfo(1))
            ' The first UB1 pin shows its terminal name in brackets and a coloured background.
            Assert.Equal(Color.FromArgb(255, 255, 204, 153), host.OnUI(Function() Port(host, 1).Controls("Info1").BackColor))
            Assert.Equal("[Y517/K5/2ndCP]", Port(host, 5).GetInfo(17))
        End Using
        Using host As New TestHost("UC300_5441", profile)
            Assert.False(host.OnUI(Function() host.Form.btnConnector.Visible))
            Assert.Equal("[In30], E-Stop", Port(host, 2).GetInfo(3))
            Assert.Equal("[Out25], /Probe1", Port(host, 4).GetInfo(4))
        End Using
        ' The Replace calls move E-Stop to port 4 and the probe to port 5, pin 5. Input 30 then
        ' shows on pin 18 of the Input port tab, and output 5 on pin 1 of the Output port tab.
        Using host As New TestHost("UC300_M44", profile.Replace("=1" & vbLf, "=4" & vbLf).Replace("=2" & vbLf, "=5" & vbLf).Replace("=25", "=5"))
            host.Tick(1)
            ' Pin 26, the IDC26-only +5V pin, is not shown on the first port.
            Assert.False(host.OnUI(Function() host.PinLED(1, 26).Visible))
            Assert.Equal("[4/I30], E-Stop", Port(host, 4).GetInfo(18))
            Assert.Equal("[5/O5], /Probe1", Port(host, 5).GetInfo(1))
        End Using
    End Sub

    <Fact>
    Public Sub ProfileFunctionsLandOnTheirPins()
        ' Functions from axis, spindle, I/O and trigger sections land on their pins, with "/" for
        ' negated ones. Probe port 7 is beyond this device's five I/O ports, so the log line for
        ' the probe keys is expected.
        Dim profile As String = "[axessettingscontrolX]" & vbLf & "Stepportnumber=2" & vbLf & "Steppinnumber=2" & vbLf &
            "Dirportnumber=2" & vbLf & "Dirpinnumber=3" & vbLf & "Dirpinnegate=True" & vbLf &
            "[Spindlesetupsettings]" & vbLf & "Spindlestepport=2" & vbLf & "Spindlesteppin=4" & vbLf & "Spindledirport=2" & vbLf & "Spindledirpin=5" & vbLf &
            "[IOsetupsettings]" & vbLf & "Estopportnumber=1" & vbLf & "Estoppinnumber=10" & vbLf & "Estoppinnegate=True" & vbLf &
            "Probeportnumber=7" & vbLf & "Probepinnumber=1" & vbLf &
            "[Inputtriggersettings]" & vbLf & "Buttoncode1=128" & vbLf & "Port1=1" & vbLf & "Pin1=11" & vbLf & "Buttoncode2=999" & vbLf & "Port2=1" & vbLf & "Pin2=12" & vbLf &
            "[Outputtriggersettings]" & vbLf & "LEDcode3=50" & vbLf & "Port3=3" & vbLf & "Pin3=1" & vbLf
        ' Button 128 and LED 50 have names in the host's lists. Button 999 has none and shows as
        ' IT2_Btn999.
        Dim state As String = "[Buttons]" & vbLf & "128=Cycle start" & vbLf & "[LEDnames]" & vbLf & "50=Spindle CW" & vbLf
        Dim log As New IO.StringWriter
        Dim console As IO.TextWriter = System.Console.Out
        ' Console output is captured to read the plug-in's log and is restored in Finally.
        System.Console.SetOut(log)
        Try
            Using host As New TestHost("UC300ETH_5LPT", profile, state)
                Assert.Equal({"XStep", "/XDir", "SpindleStep", "SpindleDir"}, {2, 3, 4, 5}.Select(Function(pin) Port(host, 2).GetInfo(pin)))
                Assert.Equal({"/E-Stop", "IT1_Cycle start", "IT2_Btn999"}, {10, 11, 12}.Select(Function(pin) Port(host, 1).GetInfo(pin)))
                Assert.Equal("OT3_Spindle CW", Port(host, 3).GetInfo(1))
            End Using
        Finally
            System.Console.SetOut(console)
        End Try
        Assert.Contains("Pinout: invalid data in [IOsetupsettings], Probeportnumber, Probepinnumber (2)", log.ToString)
    End Sub

    <Fact>
    Public Sub PortLEDsFollowTheHost()
        ' Pin 1 lights red, as a parallel port's pin 1 is an output either way. Pin 2 lights
        ' green, so port 1's pins 2-9 are inputs. Pin 18 keeps the power image.
        Using host As New TestHost("UC300ETH_5LPT", state:="[LEDs]" & vbLf & "1=True" & vbLf & "2=True" & vbLf & "70=True" & vbLf)
            host.Tick(1)
            Assert.Equal({PluginTests.Red, PluginTests.Green, PluginTests.Off, PluginTests.Power},
                         {1, 2, 3, 18}.Select(Function(pin) host.Colour(host.PinLED(1, pin)).ToArgb))
            host.Tick(2)
            Assert.Equal(PluginTests.Red, host.Colour(host.PinLED(2, 2)).ToArgb)
            host.UC.LEDs(2) = False
            ' LED 2 going off is a level change, so SetLED puts the off image back.
            host.Tick(1)
            Assert.Equal(PluginTests.Off, host.Colour(host.PinLED(1, 2)).ToArgb)
        End Using
    End Sub

    ''' <summary>
    ''' A pin's place in the list is its number in the layout shown: the port's pin 14 is IDC26
    ''' pin 2 and DB25 pin 14.
    ''' </summary>
    <Fact>
    Public Sub ConnectorButtonSwitchesEveryPortsLayout()
        ' Top is (number - 1) * 16. In IDC26, pin 14 is number 2(14 - 13) = 2, giving top 16. In
        ' DB25 it is number 14, giving top 208. One click switches all five ports, and a second
        ' click switches them back.
        Using host As New TestHost("UC300ETH_5LPT")
            Dim places As Func(Of Integer()) = Function() {1, 2, 3, 4, 5}.Select(Function(p) host.OnUI(Function() host.PinLED(p, 14).Top)).ToArray
            Assert.Equal({16, 16, 16, 16, 16}, places())
            host.OnUI(Sub() host.Form.btnConnector.PerformClick())
            Assert.Equal({208, 208, 208, 208, 208}, places())
            Assert.True(Port(host, 5).IsDB25)
            host.OnUI(Sub() host.Form.btnConnector.PerformClick())
            Assert.Equal({16, 16, 16, 16, 16}, places())
        End Using
    End Sub

    <Fact>
    Public Sub ReloadShowsTheChangedProfileOnce()
        ' After the rewrite and the reload, pin 1 shows only Probe1, so Reset cleared the old
        ' E-Stop text first. Power pin 18 gets back its default, GND.
        Using host As New TestHost("UC300ETH_5LPT", "[IOsetupsettings]" & vbLf & "Estopportnumber=1" & vbLf & "Estoppinnumber=1" & vbLf)
            Assert.Equal("E-Stop", Port(host, 1).GetInfo(1))
            host.WriteProfile("[IOsetupsettings]" & vbLf & "Estopportnumber=1" & vbLf & "Estoppinnumber=2" & vbLf & "Probeportnumber=1" & vbLf & "Probepinnumber=1" & vbLf)
            host.OnUI(Sub() host.Form.btnReload.PerformClick())
            Assert.Equal({"Probe1", "E-Stop", "GND"}, {1, 2, 18}.Select(Function(pin) Port(host, 1).GetInfo(pin)))
        End Using
    End Sub

End Class
