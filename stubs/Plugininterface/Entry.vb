' Stand-in for the host program's API object Plugininterface.Entry: the CNC control program and the
' controller it drives can't be had here. It holds only the members that the Pinout plug-in calls,
' and answers them from a profile file (the host's current profile) and a machine state that it is
' given: the controller's LEDs and fields, and the host's button and LED function lists.
Public Class Entry

    Public Class Functionproperties
        Public functioncode As Integer
        Public functionname As String
    End Class

    Private ProfileFile As String
    Private Profile As Model.IniData
    Private ProfileTime As Date

    ' The machine state: LED and field numbers with their values, and the function lists.
    Public LEDs As New Dictionary(Of Integer, Boolean)
    Public Fields As New Dictionary(Of Integer, String)
    Private Buttons As New List(Of Functionproperties)
    Private LEDnames As New List(Of Functionproperties)
    Public Jogdisabled As Boolean = False

    Public Sub New(ByVal ProfileFile As String, ByVal StateFile As String)
        Me.ProfileFile = ProfileFile
        Loadstate(StateFile)
    End Sub

    ''' <summary>
    ''' Reads a machine state file, an INI file with the sections [Fields] and [LEDs] (number=value),
    ''' [Buttons] and [LEDnames] (function code=function name).
    ''' </summary>
    Public Sub Loadstate(ByVal StateFile As String)
        Dim state As Model.IniData = ReadIni(StateFile)
        LEDs.Clear()
        Fields.Clear()
        Buttons.Clear()
        LEDnames.Clear()
        For Each key As Model.KeyData In Keys(state, "LEDs")
            LEDs(CInt(key.KeyName)) = CBool(key.Value)
        Next
        For Each key As Model.KeyData In Keys(state, "Fields")
            Fields(CInt(key.KeyName)) = key.Value
        Next
        For Each key As Model.KeyData In Keys(state, "Buttons")
            Buttons.Add(New Functionproperties With {.functioncode = CInt(key.KeyName), .functionname = key.Value})
        Next
        For Each key As Model.KeyData In Keys(state, "LEDnames")
            LEDnames.Add(New Functionproperties With {.functioncode = CInt(key.KeyName), .functionname = key.Value})
        Next
    End Sub

    ''' <summary>
    ''' The keys of a section, none where the file lacks it.
    ''' </summary>
    Private Function Keys(ByVal data As Model.IniData, ByVal section As String) As Model.KeyDataCollection
        Return If(data.Sections(section), New Model.KeyDataCollection())
    End Function

    Private Function ReadIni(ByVal FileName As String) As Model.IniData
        Dim parser As New FileIniDataParser()
        parser.Parser.Configuration.AllowDuplicateKeys = True
        parser.Parser.Configuration.OverrideDuplicateKeys = True
        parser.Parser.Configuration.SkipInvalidLines = True
        Return parser.ReadFile(FileName)
    End Function

    ''' <summary>
    ''' A key of the current profile, read again from the file whenever the file has changed.
    ''' </summary>
    Public Function Readkey(ByVal section As String, ByVal key As String, ByVal defaultvalue As String) As String
        Dim stamp As Date = IO.File.GetLastWriteTimeUtc(ProfileFile)
        If stamp <> ProfileTime Then
            ProfileTime = stamp
            Profile = ReadIni(ProfileFile)
        End If
        Return If(Keys(Profile, section)(key), defaultvalue)
    End Function

    Public Function GetLED(ByVal LEDnumber As Integer) As Boolean
        Return LEDs.ContainsKey(LEDnumber) AndAlso LEDs(LEDnumber)
    End Function

    Public Function Getfield(ByVal isMainScreen As Boolean, ByVal fieldnumber As Integer) As String
        Return If(Fields.ContainsKey(fieldnumber), Fields(fieldnumber), "")
    End Function

    Public Function Getfieldint(ByVal isMainScreen As Boolean, ByVal fieldnumber As Integer) As Integer
        Dim value As Integer = 0
        Integer.TryParse(Getfield(isMainScreen, fieldnumber), value)
        Return value
    End Function

    Public Sub Disablejog(ByVal disable As Boolean)
        Jogdisabled = disable
    End Sub

    Public Function Getbuttondescriptions() As List(Of Functionproperties)
        Return Buttons
    End Function

    Public Function GetLEDdescriptions() As List(Of Functionproperties)
        Return LEDnames
    End Function

End Class
