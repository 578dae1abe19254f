''' <summary>
''' Class whose constructor only calls InitializeComponent to set up its components.
''' </summary>
Public Class frmTransfer

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
