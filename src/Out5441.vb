''' <summary>
''' One of the two output tabs of the 5441 board: 21 output pins.
''' </summary>
Public Class Out5441
    Inherits DigitalPort

    Public Sub New()
        CreatePins(21)
        SetAsOutputPort()
    End Sub

End Class
