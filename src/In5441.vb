''' <summary>
''' One of the two input tabs of the 5441 board: 27 input pins.
''' </summary>
Public Class In5441
    Inherits DigitalPort

    Public Sub New()
        CreatePins(27)
        SetAsInputPort()
    End Sub

End Class
