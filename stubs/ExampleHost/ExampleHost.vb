' Example host: a stand-in for the CNC control program, doing the host's part to start the Pinout
' plug-in and no more. Usage: ExampleHost.exe [profile] [machine state]; each defaults to the sample
' beside the program. The machine state file is read again whenever it changes, so editing it
' while the window is open changes the LEDs and values that the host reports.
Module ExampleHost

    Sub Main(ByVal args() As String)
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        IO.Directory.CreateDirectory(IO.Path.Combine(folder, "Plugins"))
        Dim profile As String = If(args.Length > 0, args(0), IO.Path.Combine(folder, "Sample.pro"))
        Dim state As String = If(args.Length > 1, args(1), IO.Path.Combine(folder, "Sample.state"))
        Dim UC As New Plugininterface.Entry(profile, state)
        Dim plugin As New Pinout.UCCNCplugin()
        plugin.Init_event(UC)
        plugin.Showup_event()

        Dim loopThread As New Threading.Thread(
            Sub()
                Dim stateTime As Date = IO.File.GetLastWriteTimeUtc(state)
                Do
                    Dim stamp As Date = IO.File.GetLastWriteTimeUtc(state)
                    If stamp <> stateTime Then
                        stateTime = stamp
                        UC.Loadstate(state)
                    End If
                    plugin.Loop_event()
                    Threading.Thread.Sleep(40)
                Loop
            End Sub)
        loopThread.IsBackground = True
        loopThread.Start()

        ' The window is open once it is ready, and closing once its loop is stopped.
        Do Until plugin.FormIsReady
            Threading.Thread.Sleep(50)
        Loop
        Do Until plugin.LoopStop
            Threading.Thread.Sleep(50)
        Loop
        plugin.Shutdown_event()
    End Sub

End Module
