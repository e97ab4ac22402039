''' <summary>
''' The analog ports of the M45, UB1 and M44 boards: 2 inputs and 2 outputs.
''' </summary>
Public Class Analog2Ports
    Inherits AnalogPort

    Public Sub New()
        CreateChannels(2, 2, "AI", "AO")
    End Sub

End Class
