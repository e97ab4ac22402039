''' <summary>
''' The shared part of the port tabs: a row a pin, made of its LED, its number and its info label.
''' A kind creates its pins and sets only what differs: its power pins, its direction rule and, for
''' a kind with two connector layouts, the number and place that each pin shows.
''' </summary>
Public Class DigitalPort
    Inherits UserControl

    Private LED() As PictureBox
    Private Num() As Label
    Private Info() As Label
    Private DefaultInfo() As String
    Private Power() As Boolean
    Private Hidden() As Boolean
    Private Level() As Boolean
    Private Output() As Boolean
    Protected DB25 As Boolean = False
    ''' <summary>
    ''' True for the kinds whose direction presets follow the parallel port's rule.
    ''' </summary>
    Protected ParallelPort As Boolean = False

    Protected Sub CreatePins(ByVal count As Integer)
        ReDim LED(count), Num(count), Info(count), DefaultInfo(count), Power(count), Hidden(count), Level(count), Output(count)
        For pin As Integer = 1 To count
            LED(pin) = New PictureBox With {.Name = "LED" & pin, .Size = New Size(16, 16), .Image = My.Resources.LEDOff}
            Num(pin) = New Label With {.Size = New Size(26, 16), .TextAlign = ContentAlignment.MiddleRight}
            Info(pin) = New Label With {.Name = "Info" & pin, .Size = New Size(380, 16), .TextAlign = ContentAlignment.MiddleLeft, .AutoEllipsis = True}
            DefaultInfo(pin) = ""
            Controls.AddRange(New Control() {LED(pin), Num(pin), Info(pin)})
        Next
        Me.Size = New Size(432, count * 16)
        Arrange()
    End Sub

    ''' <summary>
    ''' A power pin shows the power LED, and its name stays through Reset.
    ''' </summary>
    Protected Sub SetPowerPin(ByVal pin As Integer, ByVal name As String)
        Power(pin) = True
        LED(pin).Image = My.Resources.LEDPower
        DefaultInfo(pin) = name
        Info(pin).Text = name
    End Sub

    ''' <summary>
    ''' The number that a pin shows in the current layout, which is also its place in the list; 0
    ''' where the layout has no such pin.
    ''' </summary>
    Protected Overridable Function PinNumber(ByVal pin As Integer) As Integer
        Return pin
    End Function

    Protected Sub Arrange()
        For pin As Integer = 1 To LED.Length - 1
            Dim number As Integer = PinNumber(pin)
            Num(pin).Text = number.ToString
            LED(pin).Location = New Point(0, (number - 1) * 16)
            Num(pin).Location = New Point(16, (number - 1) * 16)
            Info(pin).Location = New Point(46, (number - 1) * 16)
            LED(pin).Visible = number > 0 And Not Hidden(pin)
            Num(pin).Visible = LED(pin).Visible
            Info(pin).Visible = LED(pin).Visible
        Next
    End Sub

    ''' <summary>
    ''' i counts the port's signal pins. A high pin lights red as an output and green as an input;
    ''' the image changes only with the state.
    ''' </summary>
    Public Sub SetLED(ByVal i As Integer, ByVal state As Boolean)
        If Power(i) Or state = Level(i) Then Exit Sub
        Level(i) = state
        If Not state Then
            LED(i).Image = My.Resources.LEDOff
        ElseIf Output(i) Then
            LED(i).Image = My.Resources.LEDRed
        Else
            LED(i).Image = My.Resources.LEDGreen
        End If
    End Sub

    Public Sub SetInfo(ByVal pin As Integer, ByVal text As String)
        Info(pin).Text = text
    End Sub

    Public Function GetInfo(ByVal pin As Integer) As String
        Return Info(pin).Text
    End Function

    Public Sub SetPinColor(ByVal pin As Integer, ByVal color As Color)
        Info(pin).BackColor = color
    End Sub

    Public Sub HidePin(ByVal pin As Integer, ByVal hide As Boolean)
        Hidden(pin) = hide
        Arrange()
    End Sub

    ''' <summary>
    ''' Every pin's info and colour go back to the default; a hidden pin stays hidden.
    ''' </summary>
    Public Sub Reset()
        For pin As Integer = 1 To Info.Length - 1
            Info(pin).Text = DefaultInfo(pin)
            Info(pin).ResetBackColor()
        Next
    End Sub

    Public Sub SetAsOutputPort()
        SetDirection(True)
    End Sub

    Public Sub SetAsInputPort()
        SetDirection(False)
    End Sub

    ''' <summary>
    ''' On a parallel port pins 1, 14, 16 and 17 are outputs and 10-13 and 15 inputs either way, and
    ''' pins 2-9 follow the direction. Other ports turn as a whole.
    ''' </summary>
    Private Sub SetDirection(ByVal asOutput As Boolean)
        For pin As Integer = 1 To Output.Length - 1
            If ParallelPort Then
                Output(pin) = pin = 1 Or pin = 14 Or pin = 16 Or pin = 17 Or (asOutput And pin >= 2 And pin <= 9)
            Else
                Output(pin) = asOutput
            End If
        Next
    End Sub

    Public ReadOnly Property IsDB25() As Boolean
        Get
            Return DB25
        End Get
    End Property

    ''' <summary>
    ''' Only a kind with both connector layouts switches; the others stay as they are.
    ''' </summary>
    Public Overridable Sub SetDB25()
    End Sub

    Public Overridable Sub SetLPT()
    End Sub

End Class
