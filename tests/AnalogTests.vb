''' <summary>
''' Checks that the analog tab copies the host's fields into the channel value labels on each tick.
''' It also checks that the profile's channel assignments fill the info labels and the warnings the
''' same way again after a reload.
''' </summary>
Public Class AnalogTests

    <Fact>
    Public Sub AnalogValuesFollowTheHostFields()
        ' Eight host fields. The expected array maps them in order onto the labels Inputs1-4 and
        ' Outputs1-4, named as CreateGroup names them: title & channel.
        Dim fields As String = "909=11" & vbLf & "910=12" & vbLf & "2002=13" & vbLf & "2003=14" & vbLf & "911=21" & vbLf & "912=22" & vbLf & "2008=23" & vbLf & "2009=24" & vbLf
        Using host As New TestHost("UC300_5441", state:=fields)
            host.Tick(5)
            Dim analog As Control = host.Page(5)
            Dim values As Func(Of String()) = Function() {"Inputs1", "Inputs2", "Inputs3", "Inputs4", "Outputs1", "Outputs2", "Outputs3", "Outputs4"}.Select(Function(name) host.OnUI(Function() analog.Controls.Find(name, True)(0).Text)).ToArray
            Assert.Equal({"11", "12", "13", "14", "21", "22", "23", "24"}, values())
            ' Only the first input's field changes, so only values()(0) is checked after the next
            ' tick.
            host.UC.Fields(909) = "500"
            host.Tick(5)
            Assert.Equal("500", values()(0))
        End Using
    End Sub

    <Fact>
    Public Sub ProfileAssignmentsShowOnTheirChannelsOnce()
        Dim profile As String = "[IOsetupsettings]" & vbLf & "Ana1invarnum=0" & vbLf & "Ana2invarnum=7" & vbLf & "Ana1outvarnum=3" & vbLf & "Ana2outvarnum=0" & vbLf &
            "SPPWMchannel=1" & vbLf & "FROchannel=2" & vbLf & "SROchannel=2" & vbLf & "JROchannel=5" & vbLf
        Using host As New TestHost("UC300ETH_5LPT", profile)
            Dim analog As AnalogPort = CType(host.Page(6), AnalogPort)
            ' The test runs twice, with a reload in between, so the shared text "#7, FRO, SRO" on
            ' input 2 must not grow on a reload. A variable number of 0 leaves its channel's label
            ' empty.
            For reload As Integer = 1 To 2
                Assert.Equal({"", "#7, FRO, SRO"}, {analog.GetAnInVar(1), analog.GetAnInVar(2)})
                Assert.Equal({"#3, S.PWM", ""}, {analog.GetAnOutVar(1), analog.GetAnOutVar(2)})
                Assert.Equal("Warning! Analog output 1 has both #variable and Spindle PWM source! (S.PWM wins.)", analog.Controls("Warnings").Text)
                host.OnUI(Sub() host.Form.btnReload.PerformClick())
            Next
        End Using
    End Sub

End Class
