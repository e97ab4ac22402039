''' <summary>
''' A port of the UB1 board: 17 signal pins, whose terminal names and colours the window writes.
''' </summary>
Public Class UB1Port
    Inherits DigitalPort

    Public Sub New()
        ParallelPort = True
        CreatePins(17)
        SetAsOutputPort()
    End Sub

End Class
