''' <summary>
''' A parallel port: 17 signal pins, GND and +5V, shown either as the DB25 connector (pins 1-25) or
''' as the IDC26 header with the ribbon numbering: DB25 pin n is IDC26 pin 2n-1 up to 13 and
''' 2(n-13) from 14. Pins are counted as the DB25 pins in both layouts; pin 26 is the IDC26 pin
''' that has no DB25 pin.
''' </summary>
Public Class LPTPort
    Inherits DigitalPort

    Public Sub New()
        ParallelPort = True
        CreatePins(26)
        For pin As Integer = 18 To 25
            SetPowerPin(pin, "GND")
        Next
        SetPowerPin(26, "+5V")
        SetAsOutputPort()
    End Sub

    Protected Overrides Function PinNumber(ByVal pin As Integer) As Integer
        If DB25 Then Return If(pin = 26, 0, pin)
        If pin <= 13 Then Return 2 * pin - 1
        If pin <= 25 Then Return 2 * (pin - 13)
        Return 26
    End Function

    Public Overrides Sub SetDB25()
        DB25 = True
        Arrange()
    End Sub

    Public Overrides Sub SetLPT()
        DB25 = False
        Arrange()
    End Sub

End Class
