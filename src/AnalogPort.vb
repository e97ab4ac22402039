''' <summary>
''' The shared part of the analog tab: the inputs and the outputs in two groups, a row a channel,
''' made of its name, its current value and its info label, and the warnings below them. A kind
''' sets only its channel counts and names. Channel 0 and any other channel outside the port's
''' range read "" and take no writes.
''' </summary>
Public Class AnalogPort
    Inherits UserControl

    Private InValue(), InInfo(), OutValue(), OutInfo() As Label
    Private Warnings As New Label With {.Name = "Warnings", .AutoSize = True, .ForeColor = Color.Red, .MaximumSize = New Size(432, 0)}

    Protected Sub CreateChannels(ByVal inputs As Integer, ByVal outputs As Integer, ByVal inname As String, ByVal outname As String)
        Dim top As Integer = CreateGroup("Inputs", 0, inputs, inname, InValue, InInfo)
        top = CreateGroup("Outputs", top, outputs, outname, OutValue, OutInfo)
        Warnings.Location = New Point(0, top)
        Controls.Add(Warnings)
        Me.Size = New Size(432, 420)
    End Sub

    ''' <summary>
    ''' Returns the place below the group.
    ''' </summary>
    Private Function CreateGroup(ByVal title As String, ByVal top As Integer, ByVal count As Integer, ByVal name As String, ByRef values() As Label, ByRef infos() As Label) As Integer
        Dim group As New GroupBox With {.Text = title, .Location = New Point(0, top), .Size = New Size(432, 26 + count * 20)}
        ReDim values(count), infos(count)
        For ch As Integer = 1 To count
            values(ch) = New Label With {.Name = title & ch, .Text = "0", .Location = New Point(110, ch * 20), .Size = New Size(60, 16), .TextAlign = ContentAlignment.MiddleRight}
            infos(ch) = New Label With {.Location = New Point(180, ch * 20), .Size = New Size(244, 16), .AutoEllipsis = True}
            group.Controls.AddRange(New Control() {New Label With {.Text = name & ch, .Location = New Point(8, ch * 20), .Size = New Size(100, 16)}, values(ch), infos(ch)})
        Next
        Controls.Add(group)
        Return top + group.Height + 8
    End Function

    Private Sub SetText(ByVal labels() As Label, ByVal ch As Integer, ByVal text As String)
        If ch >= 1 And ch < labels.Length Then labels(ch).Text = text
    End Sub

    Private Function GetText(ByVal labels() As Label, ByVal ch As Integer) As String
        If ch >= 1 And ch < labels.Length Then Return labels(ch).Text
        Return ""
    End Function

    Public Sub SetAnInValue(ByVal ch As Integer, ByVal value As Integer)
        SetText(InValue, ch, value.ToString)
    End Sub

    Public Sub SetAnOutValue(ByVal ch As Integer, ByVal value As Double, ByVal decimals As Integer)
        SetText(OutValue, ch, value.ToString("F" & decimals.ToString))
    End Sub

    Public Sub SetAnInVar(ByVal ch As Integer, ByVal text As String)
        SetText(InInfo, ch, text)
    End Sub

    Public Function GetAnInVar(ByVal ch As Integer) As String
        Return GetText(InInfo, ch)
    End Function

    Public Sub SetAnOutVar(ByVal ch As Integer, ByVal text As String)
        SetText(OutInfo, ch, text)
    End Sub

    Public Function GetAnOutVar(ByVal ch As Integer) As String
        Return GetText(OutInfo, ch)
    End Function

    ''' <summary>
    ''' The info of an analog input, which LoadSettings adds the overrides to.
    ''' </summary>
    Default Public Property Analog(ByVal ch As Integer) As String
        Get
            Return GetAnInVar(ch)
        End Get
        Set(ByVal value As String)
            SetAnInVar(ch, value)
        End Set
    End Property

    Public Sub AddWarning(ByVal text As String)
        Warnings.Text = If(Warnings.Text = "", text, Warnings.Text & vbCrLf & text)
    End Sub

    ''' <summary>
    ''' Clears the info labels and the warnings; the values stay.
    ''' </summary>
    Public Sub Reset()
        For Each info As Label In InInfo.Concat(OutInfo)
            If info IsNot Nothing Then info.Text = ""
        Next
        Warnings.Text = ""
    End Sub

End Class
