''' <summary>
''' Shows, for the connected motion-control device, which configured function sits on each pin of
''' each port, and lights LEDs for live pin, function and analog states. On load it reads the device
''' name from the host, derives the core, port count, layout type and analog tab index, builds one
''' tab per port plus an optional analog tab, and then fills pin labels from host settings through
''' SetPinInfo. The function-monitor tab is driven by an INI file that is loaded at start and saved
''' on close. The FormIsReady and LoopStop flags on the owning plugin object are cleared around
''' rebuilds and shutdown, and closing waits until its LoopWorking flag drops. Reload and
''' UpdateControls are the Friend entry points used from outside.
''' </summary>
Friend Class PluginForm

    ' Classes, vars, etc

    Private UC As Plugininterface.Entry
    ''' <summary>
    ''' Shared with the owning plugin: its FormIsReady, LoopStop and LoopWorking flags coordinate
    ''' this form with the plugin, and its buttdesc and leddesc lists supply trigger names.
    ''' </summary>
    Private PluginMain As UCCNCplugin
    ''' <summary>
    ''' The first FormClosing is cancelled and hands off to Closeform; Closeform sets this flag so
    ''' the second, invoked Close really closes and saves the INI.
    ''' </summary>
    Private MustClose As Boolean = False
    ''' <summary>
    ''' Full device name from the first "UC" onward, for example "UC300ETH_5LPT"; Core keeps the
    ''' part before the first underscore, here "UC300ETH".
    ''' </summary>
    Private Device As String = ""
    Private Core As String = ""
    Private isDemo As Boolean = False
    ''' <summary>
    ''' Number of digital port tabs used by layout 0 and by the connector toggle; Ports has room for
    ''' five (indexes 0 to 4).
    ''' </summary>
    Private DevicePorts As Integer = 0
    ''' <summary>
    ''' Tab index of the analog page, or -1 when there is none. The function monitor is tab 0, so
    ''' with five port tabs the analog tab is 6, and with the four 5441 tabs it is 5.
    ''' </summary>
    Private AnalogPage As Integer = -1
    ''' <summary>
    ''' Layout selector: 0 for plain LPT-style ports, 1 for the 5441 input/output pages, 2 for the
    ''' M44 pages. Value 3 matches no case in BuildForm, Reload, UpdateControls or SetPinInfo, so no
    ''' port tabs are built for it.
    ''' </summary>
    Private DisplayType As Integer = 0
    ''' <summary>
    ''' Index of the port whose IsDB25 state decides which way the connector button toggles all
    ''' ports; the UB1 layout uses 3 because ports 0 to 2 are UB1 ports there.
    ''' </summary>
    Private DB25CheckPort As Integer = 0
    Private Ini As New IniFile
    ''' <summary>
    ''' Settings file for window position and function-monitor columns, kept in the Plugins folder
    ''' under the application's start path.
    ''' </summary>
    Private IniFileName As String = Application.StartupPath & "\Plugins\Pinout.ini"
    Private Ports(4) As DigitalPort
    Private Analog As AnalogPort
    ''' <summary>
    ''' Raw INI text of each of the four function-monitor columns.
    ''' </summary>
    Private ColStr(3) As String
    ''' <summary>
    ''' Function-monitor grid of 4 columns by 20 rows. FnLEDNum 0 marks an empty slot; FnLEDType is
    ''' 1 for outputs (red), 2 for inputs (green) and 3 for flags (orange); FnLEDNeg inverts the
    ''' read state; FnLEDState holds the state last drawn.
    ''' </summary>
    Private FnLED(3, 19) As PictureBox
    Private FnLEDNum(3, 19) As Integer
    Private FnLEDType(3, 19) As Integer
    Private FnLEDNeg(3, 19) As Boolean
    Private FnLEDState(3, 19) As Boolean

    ' Form start/close sub routines

    Public Sub New(ByVal CallerPluginMain As UCCNCplugin)
        ' The host interface is taken from the plugin before InitializeComponent, so it is
        ' available to every later handler.
        UC = CallerPluginMain.UC
        PluginMain = CallerPluginMain
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Order matters here. The INI is loaded, or filled with defaults, before the window position
    ''' and monitor columns are read. GetDeviceType must run before BuildForm, because BuildForm
    ''' depends on DisplayType and DevicePorts. BuildForm must come before LoadSettings, which
    ''' writes into the port controls. FormIsReady is set last.
    ''' </summary>
    Private Sub PluginForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Load INI
        If IO.File.Exists(IniFileName) Then
            Ini.Load(IniFileName, False)
        Else
            ' With no file yet, the default columns go into the in-memory INI only; they reach
            ' disk when the form closes.
            ResetFnMonitor()
        End If

        ' Set windows position
        Dim WinPosStr() As String = Ini.GetKeyValue("Pinout", "WindowPos", Me.Location.X.ToString & "," & Me.Location.Y.ToString).Split(CChar(","))
        Dim WP As New Point(Convert.ToInt32(WinPosStr(0)), Convert.ToInt32(WinPosStr(1)))
        ' A saved point outside the primary screen's working area is ignored, and the form keeps
        ' its designer start position.
        If System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Contains(WP) Then
            Me.StartPosition = FormStartPosition.Manual
            Me.Location = WP
        End If
        ' Setting the minimum and maximum to the current size fixes the window size.
        Me.MinimumSize = Me.Size
        Me.MaximumSize = Me.Size

        ' Device type detection
        GetDeviceType()

        ' Load user defined Fn monitor LEDs
        LoadFnMonitor()

        ' Build form
        BuildForm()
        LoadSettings()
        Me.Text = "Pin mapping - Core: " & Core & ", device: " & Device

        ' The form is announced ready, and the plugin's loop is allowed to run, only after every
        ' port control and label exists.
        PluginMain.FormIsReady = True
        PluginMain.LoopStop = False
    End Sub

    ''' <summary>
    ''' First pass: cancel the close and wait for the plugin loop on a worker thread, so the UI
    ''' thread keeps processing messages while it waits. Second pass (MustClose set): store the
    ''' window position if it is on screen, then save the INI.
    ''' </summary>
    Private Sub PluginForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not MustClose Then
            e.Cancel = True
            Dim newThread As New Threading.Thread(AddressOf Closeform)
            ' The worker thread inherits the UI thread's culture.
            newThread.CurrentCulture = Threading.Thread.CurrentThread.CurrentCulture
            newThread.Start()
        Else
            If System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Contains(Me.Location) Then
                Ini.SetKeyValue("Pinout", "WindowPos", Me.Location.X.ToString & "," & Me.Location.Y.ToString)
            End If
            Ini.Save(IniFileName)
        End If
    End Sub

    Public Sub Closeform()
        ' LoopStop asks the plugin loop to stop and FormIsReady marks the controls as unavailable;
        ' the form is then closed only after LoopWorking reports the loop has finished.
        PluginMain.LoopStop = True
        PluginMain.FormIsReady = False
        While PluginMain.LoopWorking
            System.Threading.Thread.Sleep(10)
        End While
        MustClose = True
        ' This runs on the worker thread, so Close is marshalled onto the UI thread. It re-enters
        ' FormClosing with MustClose already true.
        Me.Invoke(New MethodInvoker(AddressOf Me.Close))
    End Sub

    Private Sub PluginForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Jogging is disabled while this form is active and enabled again when it loses
        ' activation.
        UC.Disablejog(True)
    End Sub

    Private Sub PluginForm_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        UC.Disablejog(False)
    End Sub

    ' Form stuff

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' FormIsReady is cleared before Close, which still goes through the cancel-and-wait
        ' sequence in FormClosing.
        PluginMain.FormIsReady = False
        Me.Close()
    End Sub

    Private Sub btnConnector_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConnector.Click
        Dim i As Integer
        ' Toggles every active port between the DB25 and the IDC26 (SetLPT) connector view, based
        ' on the current state of port DB25CheckPort. Only the first DevicePorts ports are
        ' switched.
        If Ports(DB25CheckPort).IsDB25 Then
            ' We have a DB25 pinout, create an IDC26
            For i = 0 To DevicePorts - 1
                Ports(i).SetLPT()
            Next i
        Else
            ' Not a DB25 pinout, create a DB25
            For i = 0 To DevicePorts - 1
                Ports(i).SetDB25()
            Next i
        End If
    End Sub

    Private Sub btnReload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReload.Click
        Reload()
    End Sub

    Private Sub btnResetFnM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetFnM.Click
        ' Overwrites the INI columns with the defaults and rebuilds the monitor tab from them.
        ' FormIsReady stays false while the LED arrays and controls are being replaced.
        PluginMain.FormIsReady = False
        ResetFnMonitor()
        ' Clear does not dispose the removed controls, so their handles are released here.
        For Each ctl As Control In tpIOFn.Controls.Cast(Of Control).ToArray
            ctl.Dispose()
        Next
        tpIOFn.Controls.Clear()
        LoadFnMonitor()
        PluginMain.FormIsReady = True
    End Sub

    Private Sub GetDeviceType()
        isDemo = UC.GetLED(218)

        ' The text before the first "UC" is dropped and surrounding spaces trimmed, so " xx
        ' UC300_5LPT " becomes "UC300_5LPT".
        Dim DeviceStr As String = UC.Getfield(True, 907)
        DeviceStr = Mid(DeviceStr, InStr(DeviceStr, "UC"))
        Device = DeviceStr.Trim

        ' The core is the text before the first underscore. A name without one, such as
        ' "UC400ETH", is its own core.
        If InStr(DeviceStr, "_") > 0 Then
            Core = Microsoft.VisualBasic.Left(DeviceStr, InStr(DeviceStr, "_") - 1)
        Else
            Core = DeviceStr
        End If

        ' The port count comes from the core. Any core not listed gets one port.
        Select Case Core
            Case "UC100"
                DevicePorts = 1
            Case "UC300", "UC300ETH"
                DevicePorts = 5
            Case "UC400ETH"
                DevicePorts = 2
            Case Else
                DevicePorts = 1
        End Select

        ' Reset before matching, so a device name not listed below gets no analog tab and layout
        ' 0.
        AnalogPage = -1
        DisplayType = 0

        Select Case Device
            ' The listed 5-port variants put the analog page after five port tabs, at index 6.
            Case "UC300_5LPT", "UC300ETH_5LPT", "UC300ETH_UB1"
                AnalogPage = 6
            Case "UC300ETH_M45"
                AnalogPage = 6
            ' The 5441 layout has four port tabs, so its analog page is index 5.
            Case "UC300_5441", "UC300_Hi", "UC300_Low", "UC300ETH_5441", "UC300ETH_Hi", "UC300ETH_Low"
                AnalogPage = 5
                DisplayType = 1
            Case "UC300_M44", "UC300ETH_M44"
                AnalogPage = 6
                DisplayType = 2
            Case "UC300_ISOBOB", "UC300ETH_ISOBOB"
                AnalogPage = -1
                DisplayType = 3
        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds all pin labels without recreating controls. Ports are reset, the fixed per-device
    ''' labels are applied again, and then LoadSettings appends the configured functions. Layout 1
    ''' always resets four ports because BuildType1 always creates four.
    ''' </summary>
    Friend Sub Reload()
        PluginMain.FormIsReady = False

        Select Case DisplayType
            Case 0
                Dim i As Integer
                For i = 0 To DevicePorts - 1
                    Ports(i).Reset()
                Next i
                ' AnalogPage is positive only when an analog tab and the Analog control were
                ' built.
                If AnalogPage > 0 Then Analog.Reset()
                If Device = "UC300ETH_UB1" Then SetUB1Pins()
            Case 1
                Dim j As Integer
                For j = 0 To 3
                    Ports(j).Reset()
                Next j
                If AnalogPage > 0 Then Analog.Reset()
                Set5441Pins()
            Case 2
                Dim j As Integer
                For j = 0 To DevicePorts - 1
                    Ports(j).Reset()
                Next j
                If AnalogPage > 0 Then Analog.Reset()
                SetM44Pins()
        End Select

        LoadSettings()
        PluginMain.FormIsReady = True
    End Sub

    ''' <summary>
    ''' Parses the INI keys FunctionMonitor/Column1..Column4. Items are separated by "|" and fields
    ''' by ",": type, LED number, label. For example "I,38,X Limit -" as the first item of Column1
    ''' becomes a green input LED at column 0, row 0 that reads LED 38. A prefix N on the type
    ''' inverts the LED. An empty item leaves its row blank. Items after the twentieth are ignored.
    ''' </summary>
    Private Sub LoadFnMonitor()
        Dim port, pin As Integer
        Try
            For port = 0 To 3
                For pin = 0 To 19
                    ' Only the number and state are cleared. Type and negation are read only for
                    ' slots whose number is non-zero, so stale values in those arrays are
                    ' harmless.
                    FnLEDNum(port, pin) = 0
                    FnLEDState(port, pin) = False
                Next pin
            Next port

            Dim lbl As Label
            For port = 0 To 3
                ColStr(port) = Ini.GetKeyValue("FunctionMonitor", "Column" & (port + 1).ToString, "")
                If ColStr(port) <> "" Then
                    pin = 0
                    ' A label containing a comma is cut at that comma, because ItemArr(2) only
                    ' takes the third comma-separated field.
                    For Each item As String In ColStr(port).Split(CChar("|"))
                        If item <> "" And pin <= 19 Then
                            Dim ItemArr() As String = item.Split(CChar(","))
                            'ItemArr(0) = I/O (I or O)
                            'ItemArr(1) = M64 variable/pin number
                            'ItemArr(2) = LED description
                            FnLEDNum(port, pin) = Convert.ToInt32(ItemArr(1))
                            Select Case ItemArr(0).ToUpper.Trim
                                Case "O"
                                    FnLEDType(port, pin) = 1
                                    FnLEDNeg(port, pin) = False
                                Case "NO"
                                    FnLEDType(port, pin) = 1
                                    FnLEDNeg(port, pin) = True
                                Case "I"
                                    FnLEDType(port, pin) = 2
                                    FnLEDNeg(port, pin) = False
                                Case "NI"
                                    FnLEDType(port, pin) = 2
                                    FnLEDNeg(port, pin) = True
                                Case "F"
                                    FnLEDType(port, pin) = 3
                                    FnLEDNeg(port, pin) = False
                                Case "NF"
                                    FnLEDType(port, pin) = 3
                                    FnLEDNeg(port, pin) = True
                                ' An unknown type letter zeroes the number, so that item gets no
                                ' LED and no label.
                                Case Else
                                    FnLEDNum(port, pin) = 0
                            End Select
                            If FnLEDNum(port, pin) <> 0 Then
                                FnLED(port, pin) = New PictureBox
                                With FnLED(port, pin)
                                    ' Each column is 110 px wide and each row 22 px high; for
                                    ' example column 2, row 3 puts the LED at (232, 78) and its
                                    ' label 18 px to the right.
                                    .Location = New Point(12 + port * 110, 12 + pin * 22)
                                    .Image = My.Resources.LEDOff
                                    .Size = New Size(16, 16)
                                End With
                                tpIOFn.Controls.Add(FnLED(port, pin))

                                lbl = New Label
                                With lbl
                                    .Location = New Point(30 + port * 110, 13 + pin * 22)
                                    .Size = New Size(90, 16)
                                    .Text = ItemArr(2)
                                End With
                                tpIOFn.Controls.Add(lbl)
                            End If
                        End If
                        ' The row counter also advances for empty items, which is how "||" in the
                        ' defaults leaves a gap between groups.
                        pin = pin + 1
                    Next
                End If
            Next port
        Catch ex As Exception
            ' Any malformed item, such as a non-numeric LED number or a missing field, stops
            ' parsing of all remaining items and columns. The error is written to the console, and
            ' the LEDs created so far stay.
            Console.WriteLine("Pinout: data error - " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' New tabs are appended after the existing function-monitor tab, so the first port tab gets
    ''' index 1. UpdateControls relies on this order.
    ''' </summary>
    Private Sub BuildForm()
        Select Case DisplayType
            Case 0
                BuildType0()
            Case 1
                BuildType1()
            Case 2
                BuildType2()
        End Select
    End Sub

    Private Sub BuildType0()
        ' On UB1 the first three tabs use UB1Port controls and the last two use LPTPort controls.
        ' The connector toggle therefore checks port 3.
        Dim P86 As Boolean = (Device = "UC300ETH_UB1")
        If P86 Then DB25CheckPort = 3
        'Pages
        Dim i As Integer
        Dim page As TabPage
        Dim port As DigitalPort
        ' Tab index i holds Ports(i - 1), the mapping that UpdateType0 and SetPinInfo use.
        For i = 1 To DevicePorts
            page = New TabPage
            If P86 And i < 4 Then
                port = New UB1Port
            Else
                port = New LPTPort
            End If
            With port
                .Location = New Point(11, 6)
                .TabStop = False
            End With
            ' A UC100 starts in the DB25 connector view; every other device starts in the
            ' control's default view.
            If Device = "UC100" Then port.SetDB25()
            With page
                .BackColor = System.Drawing.SystemColors.Control
                .Size = New System.Drawing.Size(454, 446)
                .Text = "I/O port " & i.ToString
                .Controls.Add(port)
            End With
            tcPorts.TabPages.Add(page)
            Ports(i - 1) = port
        Next i
        'Presets
        Select Case Device
            Case "UC100"
                Ports(0).SetAsOutputPort()
            Case "UC300_5LPT", "UC300ETH_5LPT"
                Ports(0).SetAsInputPort()
                Ports(1).SetAsOutputPort()
                Ports(2).SetAsOutputPort()
                Ports(3).SetAsInputPort()
                Ports(4).SetAsInputPort()
            Case "UC300ETH_UB1"
                Ports(0).SetAsInputPort()
                Ports(1).SetAsOutputPort()
                Ports(2).SetAsOutputPort()
                Ports(3).SetAsInputPort()
                Ports(4).SetAsInputPort()
                SetUB1Pins()
            Case "UC300ETH_M45"
                Ports(0).SetAsOutputPort()
                Ports(1).SetAsInputPort()
                Ports(2).SetAsInputPort()
                Ports(3).SetAsOutputPort()
                Ports(4).SetAsInputPort()
            Case "UC400ETH"
                Ports(0).SetAsOutputPort()
                Ports(1).SetAsOutputPort()
        End Select
        'Analog
        If AnalogPage > 0 Then
            Dim anaPort As AnalogPort
            ' The M45 and UB1 devices use the two-channel analog control; the other devices with
            ' an analog page use the Analog300 control.
            If Device = "UC300ETH_M45" Or Device = "UC300ETH_UB1" Then
                anaPort = New Analog2Ports
            Else
                anaPort = New Analog300
            End If
            page = New TabPage
            With anaPort
                .Location = New Point(11, 6)
                .TabStop = False
            End With
            With page
                .BackColor = System.Drawing.SystemColors.Control
                .Size = New System.Drawing.Size(454, 446)
                .Text = "Analog ports"
                .Controls.Add(anaPort)
            End With
            tcPorts.TabPages.Add(page)
            Me.Analog = anaPort
        End If
    End Sub

    ''' <summary>
    ''' Applies fixed colours and bracketed labels for the UB1 board. Later calls overwrite earlier
    ''' ones, so the order matters. Pin 2 of port 0 is first set in the loop and then replaced by
    ''' OSSD. Pins 3 to 10 of port 0 end up with a ", Safety" suffix. Port 1's pins 2 to 9 get their
    ''' colour in the loop and their axis labels afterwards.
    ''' </summary>
    Private Sub SetUB1Pins()
        Dim pin As Integer
        Ports(0).SetPinColor(1, Color.FromArgb(255, 255, 204, 153))
        Ports(0).SetInfo(1, "[K1]")
        Ports(1).SetPinColor(1, Color.FromArgb(255, 153, 255, 204))
        Ports(1).SetInfo(1, "[Y201/SPD]")
        Ports(2).SetPinColor(1, Color.FromArgb(255, 153, 255, 204))
        Ports(2).SetInfo(1, "[Y301]")
        Ports(3).SetPinColor(1, Color.FromArgb(255, 153, 255, 204))
        Ports(3).SetInfo(1, "[Y401]")
        Ports(4).SetPinColor(1, Color.FromArgb(255, 153, 255, 204))
        Ports(4).SetInfo(1, "[Y501]")
        For pin = 2 To 9
            Ports(0).SetPinColor(pin, Color.FromArgb(255, 253, 233, 217))
            ' D2 pads the pin number to two digits, so pin 5 gives "[X105]".
            Ports(0).SetInfo(pin, "[X1" & pin.ToString("D2") & "]")
            Ports(1).SetPinColor(pin, Color.FromArgb(255, 255, 153, 255))
            Ports(2).SetPinColor(pin, Color.FromArgb(255, 153, 255, 204))
            Ports(2).SetInfo(pin, "[Y3" & pin.ToString("D2") & "]")
            Ports(3).SetPinColor(pin, Color.FromArgb(255, 253, 233, 217))
            Ports(3).SetInfo(pin, "[X4" & pin.ToString("D2") & "]")
            Ports(4).SetPinColor(pin, Color.FromArgb(255, 253, 233, 217))
            Ports(4).SetInfo(pin, "[X5" & pin.ToString("D2") & "]")
        Next
        Ports(0).SetPinColor(2, Color.FromArgb(255, 255, 255, 102))
        Ports(0).SetInfo(2, "[OSSD]")
        Ports(1).SetInfo(2, "[XS]")
        Ports(1).SetInfo(3, "[XD]")
        Ports(1).SetInfo(4, "[YS]")
        Ports(1).SetInfo(5, "[YD]")
        Ports(1).SetInfo(6, "[ZS]")
        Ports(1).SetInfo(7, "[ZD]")
        Ports(1).SetInfo(8, "[AS]")
        Ports(1).SetInfo(9, "[AD]")
        For pin = 10 To 13
            Ports(0).SetPinColor(pin, Color.FromArgb(255, 253, 233, 217))
            Ports(0).SetInfo(pin, "[X1" & pin.ToString("D2") & "]")
            Ports(1).SetPinColor(pin, Color.FromArgb(255, 253, 233, 217))
            Ports(1).SetInfo(pin, "[X2" & pin.ToString("D2") & "]")
            Ports(2).SetPinColor(pin, Color.FromArgb(255, 197, 217, 241))
            Ports(2).SetInfo(pin, "[X3" & pin.ToString("D2") & "]")
            Ports(3).SetPinColor(pin, Color.FromArgb(255, 253, 233, 217))
            Ports(3).SetInfo(pin, "[X4" & pin.ToString("D2") & "]")
            Ports(4).SetPinColor(pin, Color.FromArgb(255, 253, 233, 217))
            Ports(4).SetInfo(pin, "[X5" & pin.ToString("D2") & "]")
        Next
        ' This runs after both loops, so it overrides the plain labels they gave pins 3 to 10 of
        ' port 0.
        For pin = 3 To 10
            Ports(0).SetInfo(pin, "[X1" & pin.ToString("D2") & ", Safety]")
        Next
        Ports(0).SetPinColor(14, Color.FromArgb(255, 255, 204, 153))
        Ports(0).SetInfo(14, "[K2]")
        Ports(1).SetPinColor(14, Color.FromArgb(255, 102, 255, 102))
        Ports(1).SetInfo(14, "[CP]")
        Ports(2).SetPinColor(14, Color.FromArgb(255, 153, 255, 204))
        Ports(2).SetInfo(14, "[Y314]")
        Ports(3).SetPinColor(14, Color.FromArgb(255, 153, 255, 204))
        Ports(3).SetInfo(14, "[Y414]")
        Ports(4).SetPinColor(14, Color.FromArgb(255, 153, 255, 204))
        Ports(4).SetInfo(14, "[Y514]")
        Ports(0).SetPinColor(15, Color.FromArgb(255, 253, 233, 217))
        Ports(0).SetInfo(15, "[X115]")
        Ports(1).SetPinColor(15, Color.FromArgb(255, 253, 233, 217))
        Ports(1).SetInfo(15, "[X215]")
        Ports(2).SetPinColor(15, Color.FromArgb(255, 197, 217, 241))
        Ports(2).SetInfo(15, "[X315]")
        Ports(3).SetPinColor(15, Color.FromArgb(255, 253, 233, 217))
        Ports(3).SetInfo(15, "[X415]")
        Ports(4).SetPinColor(15, Color.FromArgb(255, 253, 233, 217))
        Ports(4).SetInfo(15, "[X515]")
        Ports(0).SetPinColor(16, Color.FromArgb(255, 255, 153, 255))
        Ports(0).SetInfo(16, "[CS]")
        Ports(1).SetPinColor(16, Color.FromArgb(255, 255, 153, 255))
        Ports(1).SetInfo(16, "[BS]")
        Ports(2).SetPinColor(16, Color.FromArgb(255, 153, 255, 204))
        Ports(2).SetInfo(16, "[Y316]")
        Ports(3).SetPinColor(16, Color.FromArgb(255, 153, 255, 204))
        Ports(3).SetInfo(16, "[Y416]")
        Ports(4).SetPinColor(16, Color.FromArgb(255, 255, 204, 153))
        Ports(4).SetInfo(16, "[Y516/K4]")
        Ports(0).SetPinColor(17, Color.FromArgb(255, 255, 153, 255))
        Ports(0).SetInfo(17, "[CD]")
        Ports(1).SetPinColor(17, Color.FromArgb(255, 255, 153, 255))
        Ports(1).SetInfo(17, "[BD]")
        Ports(2).SetPinColor(17, Color.FromArgb(255, 255, 204, 153))
        Ports(2).SetInfo(17, "[K3]")
        Ports(3).SetPinColor(17, Color.FromArgb(255, 153, 255, 204))
        Ports(3).SetInfo(17, "[Y417]")
        Ports(4).SetPinColor(17, Color.FromArgb(255, 255, 204, 153))
        Ports(4).SetInfo(17, "[Y517/K5/2ndCP]")
    End Sub

    ''' <summary>
    ''' Builds two 27-pin input pages (Ports 0 and 1) and two output pages (Ports 2 and 3), then the
    ''' four-channel analog page. The connector toggle is hidden because these pages have no
    ''' DB25/IDC26 view.
    ''' </summary>
    Private Sub BuildType1()
        Dim page As TabPage
        Dim port As DigitalPort
        For i As Integer = 1 To 2
            page = New TabPage
            port = New In5441
            With port
                .Location = New Point(11, 4)
                .TabStop = False
            End With
            With page
                .BackColor = System.Drawing.SystemColors.Control
                .Size = New System.Drawing.Size(454, 446)
                ' Titles follow the 27-pin split: i = 1 gives "Inputs 1-27" and i = 2 gives
                ' "Inputs 28-54".
                .Text = "Inputs " & (1 + (i - 1) * 27).ToString & "-" & (i * 27).ToString
                .Controls.Add(port)
            End With
            tcPorts.TabPages.Add(page)
            Ports(i - 1) = port
        Next i
        For i As Integer = 1 To 2
            page = New TabPage
            port = New Out5441()
            With port
                .Location = New Point(11, 4)
                .TabStop = False
            End With
            With page
                .BackColor = System.Drawing.SystemColors.Control
                .Size = New System.Drawing.Size(454, 446)
                If i = 1 Then
                    .Text = "Outputs 1-21"
                Else
                    .Text = "Outputs 22-41"
                End If
                .Controls.Add(port)
            End With
            tcPorts.TabPages.Add(page)
            ' Output pages go into slots 2 and 3, after the two input pages.
            Ports(i + 1) = port
        Next i
        ' The second output page carries only outputs 22 to 41, 20 pins, so its 21st pin is
        ' hidden. UpdateType1 feeds it 20 LEDs.
        Ports(3).HidePin(21, True)
        If AnalogPage > 0 Then
            Dim anaPort As New Analog4Ports
            page = New TabPage
            With anaPort
                .Location = New Point(11, 6)
                .TabStop = False
            End With
            With page
                .BackColor = System.Drawing.SystemColors.Control
                .Size = New System.Drawing.Size(454, 446)
                .Text = "Analog ports"
                .Controls.Add(anaPort)
            End With
            tcPorts.TabPages.Add(page)
            Me.Analog = anaPort
        End If
        ' ColorCodes
        Set5441Pins()
        btnConnector.Visible = False
    End Sub

    ''' <summary>
    ''' Numbers the 5441 pins continuously across pages. For example port 1, pin 5 is "[In32]" and
    ''' port 3, pin 4 is "[Out25]".
    ''' </summary>
    Private Sub Set5441Pins()
        Dim port, pin As Integer
        For port = 0 To 1
            For pin = 1 To 27
                Ports(port).SetInfo(pin, "[In" & (port * 27 + pin).ToString & "]")
            Next pin
        Next port
        For port = 2 To 3
            For pin = 1 To 21
                Ports(port).SetInfo(pin, "[Out" & ((port - 2) * 21 + pin).ToString & "]")
            Next pin
        Next port

    End Sub

    ''' <summary>
    ''' Always builds five port tabs: three LPT ports with pin 26 hidden, then a 21-pin input port
    ''' and a 21-pin output port. M44 devices have UC300 or UC300ETH cores, which gives DevicePorts
    ''' 5 as well.
    ''' </summary>
    Private Sub BuildType2()
        Dim page As TabPage
        Dim port As DigitalPort
        For i As Integer = 1 To 5
            page = New TabPage
            If i < 4 Then
                port = New LPTPort
                port.HidePin(26, True)
            Else
                port = New IO21PinPort
            End If
            With port
                .Location = New Point(11, 6)
                .TabStop = False
            End With
            With page
                .BackColor = System.Drawing.SystemColors.Control
                .Size = New System.Drawing.Size(454, 446)
                If i = 4 Then
                    .Text = "Input port"
                ElseIf i = 5 Then
                    .Text = "Output port"
                Else
                    .Text = "I/O port " & i.ToString
                End If
                .Controls.Add(port)
            End With
            tcPorts.TabPages.Add(page)
            Ports(i - 1) = port
        Next i
        Ports(0).SetAsOutputPort()
        Ports(1).SetAsInputPort()
        Ports(2).SetAsInputPort()
        Ports(3).SetAsInputPort()
        Ports(4).SetAsOutputPort()

        'Analog
        If AnalogPage > 0 Then
            Dim anaPort As AnalogPort = New Analog2Ports
            page = New TabPage
            With anaPort
                .Location = New Point(11, 6)
                .TabStop = False
            End With
            With page
                .BackColor = System.Drawing.SystemColors.Control
                .Size = New System.Drawing.Size(454, 446)
                .Text = "Analog ports"
                .Controls.Add(anaPort)
            End With
            tcPorts.TabPages.Add(page)
            Me.Analog = anaPort
        End If

        'Pin info
        SetM44Pins()
    End Sub

    ''' <summary>
    ''' The 21-pin ports 4 and 5 show device pins 5 to 16 on display pins 1 to 12, and 25 to 33 on
    ''' display pins 13 to 21. Device pin 25, for example, lands on display pin 13. SetPinInfo uses
    ''' the same offsets of 4 and 12.
    ''' </summary>
    Private Sub SetM44Pins()
        Dim pin, inpin As Integer
        pin = 1
        For inpin = 5 To 16
            Ports(3).SetInfo(pin, "[4/I" & inpin.ToString & "]")
            Ports(4).SetInfo(pin, "[5/O" & inpin.ToString & "]")
            pin += 1
        Next
        For inpin = 25 To 33
            Ports(3).SetInfo(pin, "[4/I" & inpin.ToString & "]")
            Ports(4).SetInfo(pin, "[5/O" & inpin.ToString & "]")
            pin += 1
        Next
    End Sub

    ''' <summary>
    ''' Reads the host's pin assignments section by section and appends a short function label to
    ''' the matching pin through SetPinInfo. A leading "/" marks a negated pin, so a negated X step
    ''' pin reads "/XStep". Pins used by several functions collect a comma-separated list.
    ''' </summary>
    Private Sub LoadSettings()
        Dim AxisName, Section As String
        For AxisNum = 1 To 6
            ' Axes 1 to 6 map to the letters X, Y, Z, A, B and C. Each letter also builds the
            ' settings section name and the label prefix.
            AxisName = Mid("XYZABC", AxisNum, 1)
            Section = "axessettingscontrol" & AxisName
            ' Get step settings
            SetPinInfo(Section, "Stepportnumber", "Steppinnumber", "Steppinnegate", AxisName & "Step")
            ' Get dir settings
            SetPinInfo(Section, "Dirportnumber", "Dirpinnumber", "Dirpinnegate", AxisName & "Dir")
            ' Get enable settings
            SetPinInfo(Section, "Enaportnumber", "Enapinnumber", "Enapinnegate", AxisName & "En")
            ' Get limit - settings
            SetPinInfo(Section, "Limitminusportnumber", "Limitminuspinnumber", "Limitminuspinnegate", AxisName & "--")
            ' Get limit + settings
            SetPinInfo(Section, "Limitplusportnumber", "Limitpluspinnumber", "Limitpluspinnegate", AxisName & "++")
            ' Get home settings
            SetPinInfo(Section, "Homeportnumber", "Homepinnumber", "Homepinnegate", AxisName & "Home")
            ' Get current - settings
            SetPinInfo(Section, "Currhilowportnumber", "Currhilowpinnumber", "Currhilowpinnegate", AxisName & "CurrHi")
        Next AxisNum
        ' Get spindle settings
        Section = "Spindlesetupsettings"
        SetPinInfo(Section, "SpindlePWMoutport", "SpindlePWMoutpin", "SpindlePWMoutpinnegate", "SpindlePWM")
        SetPinInfo(Section, "SpindlePWMdirport", "SpindlePWMdirpin", "SpindlePWMdirpinnegate", "SpindlePWMDir")
        SetPinInfo(Section, "Spindlestepport", "Spindlesteppin", "Spindlesteppinnegate", "SpindleStep")
        SetPinInfo(Section, "Spindledirport", "Spindledirpin", "Spindledirpinnegate", "SpindleDir")
        SetPinInfo(Section, "EncoderAport", "EncoderApin", "Nonegate", "SpindleEncA")
        SetPinInfo(Section, "EncoderBport", "EncoderBpin", "Nonegate", "SpindleEncB")
        SetPinInfo(Section, "M3relayport", "M3relaypin", "M3relaypinnegate", "M3Relay")
        SetPinInfo(Section, "M4relayport", "M4relaypin", "M4relaypinnegate", "M4Relay")
        SetPinInfo(Section, "M7relayport", "M7relaypin", "M7relaypinnegate", "M7Relay")
        SetPinInfo(Section, "M8relayport", "M8relaypin", "M8relaypinnegate", "M8Relay")
        ' Get aux encoder settings
        Section = "AUXencodersettings"
        For i As Integer = 1 To 6
            Dim AuxName As String = "AUXencoder" & i.ToString
            SetPinInfo(Section, AuxName & "portA", AuxName & "pinA", "Nonegate", "AuxEnc" & i.ToString & "A")
            SetPinInfo(Section, AuxName & "portB", AuxName & "pinB", "Nonegate", "AuxEnc" & i.ToString & "B")
        Next i
        ' Get other settings
        Section = "IOsetupsettings"
        ' On a UC100 core the probe and charge-pump labels have no "1" suffix ("Probe" instead of
        ' "Probe1").
        Dim chargepumpoutnum As String = CStr(IIf(Core = "UC100", "", "1"))
        SetPinInfo(Section, "Estopportnumber", "Estoppinnumber", "Estoppinnegate", "E-Stop")
        SetPinInfo(Section, "Probeportnumber", "Probepinnumber", "Probepinnegate", "Probe" & chargepumpoutnum)
        SetPinInfo(Section, "Probeport2number", "Probepin2number", "Probepin2negate", "Probe2")
        SetPinInfo(Section, "Chargepumpportnumber", "Chargepumppinnumber", "Chargepumppinnegate", "ChargePump" & chargepumpoutnum)
        SetPinInfo(Section, "Chargepump2portnumber", "Chargepump2pinnumber", "Chargepump2pinnegate", "ChargePump2")
        SetPinInfo(Section, "Laseroutputportnumber", "Laseroutputpinnumber", "Laseroutputpinnegate", "Laser")
        SetPinInfo(Section, "MPG1portA", "MPG1pinA", "Nonegate", "MPGA")
        SetPinInfo(Section, "MPG1portB", "MPG1pinB", "Nonegate", "MPGB")
        ' Get THC data
        SetPinInfo(Section, "THConport", "THConpin", "THConpinnegate", "ArcOn")
        SetPinInfo(Section, "THCupport", "THCuppin", "THCuppinnegate", "THCUp")
        SetPinInfo(Section, "THCdownport", "THCdownpin", "THCdownpinnegate", "THCDown")
        SetPinInfo(Section, "THCenableoutport", "THCenableoutpin", "THCenableoutpinnegate", "THCEnOut")
        SetPinInfo(Section, "THCantidiveoutport", "THCantidiveoutpin", "THCantidiveoutpinnegate", "THCAntiDive")
        SetPinInfo(Section, "THCantidownoutport", "THCantidownoutpin", "THCantidownoutpinnegate", "THCAntiDown")

        ' IO Triggers
        Dim PinStr As String
        Section = "Inputtriggersettings"
        ' Each of the 96 trigger slots is labelled only when its code is set. For example slot 5
        ' with an unknown code 128 becomes "IT5_Btn128".
        For idx As Integer = 1 To 96
            PinStr = UC.Readkey(Section, "Buttoncode" & idx.ToString, "")
            If PinStr <> "" Then SetPinInfo(Section, "Port" & idx.ToString, "Pin" & idx.ToString, "Activelow" & idx.ToString, "IT" & idx.ToString & "_" + ButtonDesc(PinStr))
        Next
        Section = "Outputtriggersettings"
        For idx As Integer = 1 To 96
            PinStr = UC.Readkey(Section, "LEDcode" & idx.ToString, "")
            If PinStr <> "" Then SetPinInfo(Section, "Port" & idx.ToString, "Pin" & idx.ToString, "Invert" & idx.ToString, "OT" & idx.ToString & "_" + LEDDesc(PinStr))
        Next

        ' Analog pin settings
        If AnalogPage > 0 Then
            Section = "IOsetupsettings"
            For idx As Integer = 1 To 2
                PinStr = "Ana" & idx.ToString & "invarnum"
                ' An analog variable number "0" adds nothing; any other number adds "#n" to what
                ' the channel already shows.
                Analog.SetAnInVar(idx, AddInfo(Analog.GetAnInVar(idx), VarInfo(UC.Readkey(Section, PinStr, "0"))))
            Next
            For idx As Integer = 1 To 2
                PinStr = "Ana" & idx.ToString & "outvarnum"
                Analog.SetAnOutVar(idx, AddInfo(Analog.GetAnOutVar(idx), VarInfo(UC.Readkey(Section, PinStr, "0"))))
            Next
            Dim SpindleChn As Integer = CInt(UC.Readkey(Section, "SPPWMchannel", "0"))
            ' When the spindle PWM channel also has a variable, a warning is shown and "S.PWM" is
            ' still appended.
            If Analog.GetAnOutVar(SpindleChn) <> "" Then Analog.AddWarning("Warning! Analog output " & CStr(SpindleChn) & " has both #variable and Spindle PWM source! (S.PWM wins.)")
            Analog.SetAnOutVar(SpindleChn, AddInfo(Analog.GetAnOutVar(SpindleChn), "S.PWM"))
            ' The channel is passed through Analog's default indexed member. Because the argument
            ' is ByRef, VB writes the appended text back to that member.
            AddToInfo(Analog(CInt(UC.Readkey(Section, "FROchannel", "0"))), "FRO")
            AddToInfo(Analog(CInt(UC.Readkey(Section, "SROchannel", "0"))), "SRO")
            AddToInfo(Analog(CInt(UC.Readkey(Section, "JROchannel", "0"))), "JRO")
        End If
    End Sub

    ''' <summary>
    ''' Only the selected tab is refreshed: index 0 is the function monitor, and the rest go to the
    ''' layout-specific updater with the tab index.
    ''' </summary>
    Friend Sub UpdateControls()
        Dim page As Integer = tcPorts.SelectedIndex
        If page = 0 Then
            UpdateFnMonitor()
        Else
            Select Case DisplayType
                Case 0
                    UpdateType0(page)
                Case 1
                    UpdateType1(page)
                Case 2
                    UpdateType2(page)
            End Select
        End If
    End Sub

    Private Sub UpdateFnMonitor()
        Dim port, pin As Integer
        Dim newstate As Boolean
        For port = 0 To 3
            For pin = 0 To 19
                If FnLEDNum(port, pin) <> 0 Then
                    ' The host LED state is XORed with the negation flag. The picture changes only
                    ' when the result differs from the stored state, so unchanged LEDs cost no
                    ' redraw.
                    newstate = UC.GetLED(FnLEDNum(port, pin)) Xor FnLEDNeg(port, pin)
                    If newstate <> FnLEDState(port, pin) Then
                        If newstate Then
                            Select Case FnLEDType(port, pin)
                                Case 1
                                    FnLED(port, pin).Image = My.Resources.LEDRed
                                Case 2
                                    FnLED(port, pin).Image = My.Resources.LEDGreen
                                Case 3
                                    FnLED(port, pin).Image = My.Resources.LEDOrange
                            End Select
                        Else
                            FnLED(port, pin).Image = My.Resources.LEDOff
                        End If
                        FnLEDState(port, pin) = newstate
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Each port shows 17 LEDs. Port 1 reads LEDs 1 to 17, and the later ports start at 69, 86, 103
    ''' and 120, 17 apart. The analog case is tested last, and with AnalogPage at -1 it never
    ''' matches.
    ''' </summary>
    Private Sub UpdateType0(ByVal page As Integer)
        Select Case page
            Case 1
                For i As Integer = 1 To 17
                    Ports(page - 1).SetLED(i, UC.GetLED(i))
                Next i
            Case 2
                For i As Integer = 1 To 17
                    Ports(page - 1).SetLED(i, UC.GetLED(i + 68))
                Next i
            Case 3
                For i As Integer = 1 To 17
                    Ports(page - 1).SetLED(i, UC.GetLED(i + 85))
                Next i
            Case 4
                For i As Integer = 1 To 17
                    Ports(page - 1).SetLED(i, UC.GetLED(i + 102))
                Next i
            Case 5
                For i As Integer = 1 To 17
                    Ports(page - 1).SetLED(i, UC.GetLED(i + 119))
                Next i
            Case AnalogPage
                ' Host fields 909 to 912 supply the two analog inputs and the two analog outputs.
                Analog.SetAnInValue(1, UC.Getfieldint(True, 909))
                Analog.SetAnInValue(2, UC.Getfieldint(True, 910))
                Analog.SetAnOutValue(1, UC.Getfieldint(True, 911), 0)
                Analog.SetAnOutValue(2, UC.Getfieldint(True, 912), 0)
        End Select
    End Sub

    ''' <summary>
    ''' The host LED numbers are not contiguous, so each page concatenates ranges into display pins
    ''' 1 and up. In1 uses 1-17 and 69-78 (27 pins), In2 uses 79-105 (27), Out1 uses 106-126 (21),
    ''' and Out2 uses 127-136, 221-228 and 234-235 (20).
    ''' </summary>
    Private Sub UpdateType1(ByVal page As Integer)
        Dim i As Integer = 1
        Select Case page
            Case 1 ' In1
                For idx As Integer = 1 To 17
                    Ports(page - 1).SetLED(i, UC.GetLED(idx))
                    i = i + 1
                Next
                For idx As Integer = 69 To 78
                    Ports(page - 1).SetLED(i, UC.GetLED(idx))
                    i = i + 1
                Next
            Case 2 ' In2
                For idx As Integer = 79 To 105
                    Ports(page - 1).SetLED(i, UC.GetLED(idx))
                    i = i + 1
                Next
            Case 3 ' Out1
                For idx As Integer = 106 To 126
                    Ports(page - 1).SetLED(i, UC.GetLED(idx))
                    i = i + 1
                Next
            Case 4 ' Out2
                For idx As Integer = 127 To 136
                    Ports(page - 1).SetLED(i, UC.GetLED(idx))
                    i = i + 1
                Next
                For idx As Integer = 221 To 228
                    Ports(page - 1).SetLED(i, UC.GetLED(idx))
                    i = i + 1
                Next
                For idx As Integer = 234 To 235
                    Ports(page - 1).SetLED(i, UC.GetLED(idx))
                    i = i + 1
                Next
            Case AnalogPage
                Analog.SetAnInValue(1, UC.Getfieldint(True, 909))
                Analog.SetAnInValue(2, UC.Getfieldint(True, 910))
                ' The extra channels 3 and 4 come from host fields 2002/2003 for inputs and
                ' 2008/2009 for outputs.
                Analog.SetAnInValue(3, UC.Getfieldint(True, 2002))
                Analog.SetAnInValue(4, UC.Getfieldint(True, 2003))
                Analog.SetAnOutValue(1, UC.Getfieldint(True, 911), 0)
                Analog.SetAnOutValue(2, UC.Getfieldint(True, 912), 0)
                Analog.SetAnOutValue(3, UC.Getfieldint(True, 2008), 0)
                Analog.SetAnOutValue(4, UC.Getfieldint(True, 2009), 0)
        End Select
    End Sub

    ''' <summary>
    ''' Ports 1 to 3 use the same LED offsets as layout 0. The input port reads LEDs 103 to 123, and
    ''' the output port reads 124 to 136 followed by 221 to 228, 21 pins each. The counter i is used
    ''' only by those last two pages.
    ''' </summary>
    Private Sub UpdateType2(ByVal page As Integer)
        Dim i As Integer = 1
        Select Case page
            Case 1
                For idx As Integer = 1 To 17
                    Ports(page - 1).SetLED(idx, UC.GetLED(idx))
                Next
            Case 2
                For idx As Integer = 1 To 17
                    Ports(page - 1).SetLED(idx, UC.GetLED(idx + 68))
                Next
            Case 3
                For idx As Integer = 1 To 17
                    Ports(page - 1).SetLED(idx, UC.GetLED(idx + 85))
                Next
            Case 4
                For idx As Integer = 103 To 123
                    Ports(page - 1).SetLED(i, UC.GetLED(idx))
                    i = i + 1
                Next
            Case 5
                For idx As Integer = 124 To 136
                    Ports(page - 1).SetLED(i, UC.GetLED(idx))
                    i = i + 1
                Next
                For idx As Integer = 221 To 228
                    Ports(page - 1).SetLED(i, UC.GetLED(idx))
                    i = i + 1
                Next
            Case AnalogPage
                Analog.SetAnInValue(1, UC.Getfieldint(True, 909))
                Analog.SetAnInValue(2, UC.Getfieldint(True, 910))
                Analog.SetAnOutValue(1, UC.Getfieldint(True, 911), 0)
                Analog.SetAnOutValue(2, UC.Getfieldint(True, 912), 0)
        End Select
    End Sub

    ''' <summary>
    ''' Reads the port, pin and negate keys for one function and maps them to a tab and display pin
    ''' according to the layout. It then appends the label, prefixed with "/" when negated, to that
    ''' pin's existing info. Port 0 with pin 0 means unassigned and is skipped silently. The number
    ''' in brackets in each console message identifies which check rejected the data.
    ''' </summary>
    Private Sub SetPinInfo(ByVal section As String, ByVal portkey As String, ByVal pinkey As String, ByVal negkey As String, ByVal infostr As String)
        ' Set info based on data
        Dim port As Integer = Convert.ToInt32(UC.Readkey(section, portkey, "0"))
        Dim pin As Integer = Convert.ToInt32(UC.Readkey(section, pinkey, "0"))
        ' Convert.ToBoolean accepts "True" or "False" in any letter case.
        Dim neg As Boolean = Convert.ToBoolean(UC.Readkey(section, negkey, "False"))
        Dim infoStr2 As String
        Try
            Select Case DisplayType
                Case 0
                    ' Layout 0 accepts pins 1 to 17 only. Pins outside that range are skipped
                    ' without a message, while a valid pin on port 0 or on a port beyond
                    ' DevicePorts is logged.
                    If pin > 0 And pin < 18 Then
                        If port <> 0 Then
                            If (port - 1) < DevicePorts Then
                                infoStr2 = Ports(port - 1).GetInfo(pin)
                                AddToInfo(infoStr2, IIf(neg, "/", "") + infostr)
                                Ports(port - 1).SetInfo(pin, infoStr2)
                            Else
                                Console.WriteLine("Pinout: invalid data in [" & section & "], " & portkey & ", " & pinkey & " (2)")
                            End If
                        Else
                            Console.WriteLine("Pinout: invalid data in [" & section & "], " & portkey & ", " & pinkey & " (1)")
                        End If
                    End If
                Case 1
                    ' The host numbers 5441 pins continuously per port: port 1 pins 1 to 54 are
                    ' split 27 per input page, and port 2 pins 1 to 41 are split 21 per output
                    ' page. For example port 1, pin 30 goes to Ports(1), pin 3.
                    If port = 1 And pin > 0 And pin < 28 Then
                        'In1 pin S1..27
                        Dim tpin As Integer = pin
                        infoStr2 = Ports(0).GetInfo(tpin)
                        AddToInfo(infoStr2, IIf(neg, "/", "") + infostr)
                        Ports(0).SetInfo(tpin, infoStr2)
                    ElseIf port = 1 And pin > 27 And pin < 55 Then
                        'In2 pin S1-27
                        Dim tpin As Integer = pin - 27
                        infoStr2 = Ports(1).GetInfo(tpin)
                        AddToInfo(infoStr2, IIf(neg, "/", "") + infostr)
                        Ports(1).SetInfo(tpin, infoStr2)
                    ElseIf port = 2 And pin > 0 And pin < 22 Then
                        'Out1 pin S1..21
                        Dim tpin As Integer = pin
                        infoStr2 = Ports(2).GetInfo(tpin)
                        AddToInfo(infoStr2, IIf(neg, "/", "") + infostr)
                        Ports(2).SetInfo(tpin, infoStr2)
                    ElseIf port = 2 And pin > 21 And pin < 42 Then
                        'Out2 pin S1-21
                        Dim tpin As Integer = pin - 21
                        infoStr2 = Ports(3).GetInfo(tpin)
                        AddToInfo(infoStr2, IIf(neg, "/", "") + infostr)
                        Ports(3).SetInfo(tpin, infoStr2)
                    ElseIf port <> 0 And pin <> 0 Then
                        Console.WriteLine("Pinout: invalid data in [" & section & "], " & portkey & ", " & pinkey & " (3)")
                    End If
                Case 2
                    If port >= 1 And port <= 3 Then
                        If pin >= 1 And pin <= 17 Then
                            infoStr2 = Ports(port - 1).GetInfo(pin)
                            AddToInfo(infoStr2, IIf(neg, "/", "") + infostr)
                            Ports(port - 1).SetInfo(pin, infoStr2)
                        Else
                            Console.WriteLine("Pinout: invalid data in [" & section & "], " & portkey & ", " & pinkey & " (4)")
                        End If
                    ElseIf port = 4 Or port = 5 Then
                        If pin >= 5 And pin <= 16 Then
                            infoStr2 = Ports(port - 1).GetInfo(pin - 4)
                            AddToInfo(infoStr2, IIf(neg, "/", "") + infostr)
                            Ports(port - 1).SetInfo(pin - 4, infoStr2)
                        ElseIf pin >= 25 And pin <= 33 Then
                            infoStr2 = Ports(port - 1).GetInfo(pin - 12)
                            AddToInfo(infoStr2, IIf(neg, "/", "") + infostr)
                            Ports(port - 1).SetInfo(pin - 12, infoStr2)
                        Else
                            Console.WriteLine("Pinout: invalid data in [" & section & "], " & portkey & ", " & pinkey & " (5)")
                        End If
                    ElseIf port <> 0 And pin <> 0 Then
                        Console.WriteLine("Pinout: invalid data in [" & section & "], " & portkey & ", " & pinkey & " (6)")
                    End If
            End Select
        Catch ex As Exception
            ' Exceptions thrown by the port controls are logged together with the raw values
            ' instead of stopping LoadSettings.
            Console.WriteLine("Pinout: " & ex.Message & ", [" & section & "], " & portkey & ", " & pinkey & ", port: " & port.ToString & ", pin: " & pin.ToString & ", neg: " & neg.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Appends in place with a ", " separator. An empty addition changes nothing, and an empty
    ''' original takes the addition as is. For example "XStep" plus "/YDir" gives "XStep, /YDir".
    ''' </summary>
    Private Sub AddToInfo(ByRef oldvalue As String, ByVal addvalue As String)
        If addvalue = "" Then Exit Sub
        If oldvalue = "" Then
            oldvalue = addvalue
        Else
            oldvalue = oldvalue & ", " & addvalue
        End If
    End Sub

    ''' <summary>
    ''' Same joining rule as AddToInfo, but the result is returned instead of written back, for use
    ''' with the analog getter and setter pairs.
    ''' </summary>
    Private Function AddInfo(ByRef oldvalue As String, ByVal addvalue As String) As String
        If addvalue = "" Then
            Return oldvalue
        Else
            If oldvalue = "" Then
                Return addvalue
            Else
                Return oldvalue & ", " & addvalue
            End If
        End If
    End Function

    ''' <summary>
    ''' "0" means no variable and gives an empty string; any other value, for example "12", becomes
    ''' "#12".
    ''' </summary>
    Private Function VarInfo(ByVal value As String) As String
        Return CStr(IIf(value = "0", "", "#" & value))
    End Function

    ''' <summary>
    ''' Linear search of the plugin's button list for the code, with "Btn" plus the code as the
    ''' fallback. A non-numeric code throws here.
    ''' </summary>
    Private Function ButtonDesc(ByVal value As String) As String
        Dim code As Integer = Convert.ToInt32(value)
        For Each functionproperties As Plugininterface.Entry.Functionproperties In PluginMain.buttdesc
            If functionproperties.functioncode = code Then
                Return functionproperties.functionname
            End If
        Next
        Return "Btn" & value
    End Function

    ''' <summary>
    ''' Same lookup as ButtonDesc over the LED list, with "LED" plus the code as the fallback.
    ''' </summary>
    Private Function LEDDesc(ByVal value As String) As String
        Dim code As Integer = Convert.ToInt32(value)
        For Each functionproperties As Plugininterface.Entry.Functionproperties In PluginMain.leddesc
            If functionproperties.functioncode = code Then
                Return functionproperties.functionname
            End If
        Next
        Return "LED" & value
    End Function

    ''' <summary>
    ''' Writes the four default monitor columns into the in-memory INI. The empty "||" items leave
    ''' blank separator rows between groups, and each column holds 16 rows, within the 20-row limit.
    ''' Callers reload the monitor afterwards, and the values reach disk when the form closes.
    ''' </summary>
    Private Sub ResetFnMonitor()
        Dim s As String
        s = "I,38,X Limit -|I,39,Y Limit -|I,40,Z Limit -|I,41,A Limit -|I,42,B Limit -|I,43,C Limit -|I,36,E-Stop|O,50,M3 Spindle CW|I,35,Index||F,18,Idle|F,25,Reset|F,26,Hard limit||I,63,THC on|F,68,THC delay active"
        Ini.SetKeyValue("FunctionMonitor", "Column1", s)
        s = "I,29,X Limit +|I,30,Y Limit +|I,31,Z Limit +|I,32,A Limit +|I,33,B Limit +|I,34,C Limit +|I,37,Probe|O,51,M4 Spindle CCW|I,214,Encoder A||F,21,Dwell|F,24,Probing|F,27,Limit override||I,64,THC up|F,233,Anti dive active"
        Ini.SetKeyValue("FunctionMonitor", "Column2", s)
        s = "I,44,X Home|I,45,Y Home|I,46,Z Home|I,47,A Home|I,48,B Home|I,49,C Home|I,137,MPG A|O,52,M6 Mist|I,215,Encoder B||F,19,Run|F,23,Homing|F,213,Sync. thread||I,65,THC down|F,240,Anti dive enable"
        Ini.SetKeyValue("FunctionMonitor", "Column3", s)
        s = "O,139,Enable X|O,140,Enable Y|O,141,Enable Z|O,142,Enable A|O,143,Enable B|O,144,Enable C|I,138,MPG B|O,53,M7 Flood|||F,20,Jog|F,217,Feed hold|||F,66,THC control enable|F,241,Anti down enable"
        Ini.SetKeyValue("FunctionMonitor", "Column4", s)
    End Sub

End Class
