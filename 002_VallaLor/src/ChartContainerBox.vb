''' <summary>
''' Collapses a burst of resizes into one: the first saves its arguments, and the next
''' Application.Idle runs the base resize, unhooks itself, and raises DoneResizing.
''' </summary>
Public Class ChartContainerBox
    Inherits System.Windows.Forms.GroupBox

    Dim resizeEA As EventArgs = Nothing
    Event DoneResizing()
    Protected Overrides Sub OnResize(e As EventArgs)
        ' Resizes that arrive before idle are dropped, so the first arguments are the ones used.
        If resizeEA Is Nothing Then
            resizeEA = e
            AddHandler Application.Idle, New System.EventHandler(AddressOf OnIdle)
        End If
    End Sub
    Private Sub OnIdle(ByVal s As Object, ByVal e As System.EventArgs)
        If resizeEA IsNot Nothing Then
            MyBase.OnResize(resizeEA)
            resizeEA = Nothing
            RemoveHandler Application.Idle, AddressOf OnIdle
            RaiseEvent DoneResizing()
        End If
    End Sub
End Class
