'------------------------------------------------------------------------------
' The strongly typed access to the images in Resources.resx, as My.Resources.
'------------------------------------------------------------------------------

Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("Pinout.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property LEDGreen() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("LEDGreen"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property LEDOff() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("LEDOff"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property LEDOrange() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("LEDOrange"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property LEDPower() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("LEDPower"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property LEDRed() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("LEDRed"), System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
