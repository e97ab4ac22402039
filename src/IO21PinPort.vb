''' <summary>
''' A 21-pin port of the M44 board, an input or an output port by SetAsInputPort/SetAsOutputPort.
''' </summary>
Public Class IO21PinPort
    Inherits DigitalPort

    Public Sub New()
        CreatePins(21)
    End Sub

End Class
