''' <summary>
''' The analog ports of the 5441 board: 4 inputs and 4 outputs.
''' </summary>
Public Class Analog4Ports
    Inherits AnalogPort

    Public Sub New()
        CreateChannels(4, 4, "AI", "AO")
    End Sub

End Class
