''' <summary>
''' Plain message window shown while the hairpins are being evaluated.
''' </summary>
Public Class Form_Wait

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
