''' <summary>
''' The analog ports of the UC300 controller itself: 2 inputs and 2 outputs.
''' </summary>
Public Class Analog300
    Inherits AnalogPort

    Public Sub New()
        CreateChannels(2, 2, "Analog input ", "Analog output ")
    End Sub

End Class
