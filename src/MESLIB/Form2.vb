Namespace MESLIB
''' <summary>
''' Modal dialog whose TextBox1 holds the setting sent to the device.
''' </summary>
Public Class Form2

End Class
End Namespace
