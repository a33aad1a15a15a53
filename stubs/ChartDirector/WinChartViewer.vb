' Stand-in for the ChartDirector chart library's viewer control: a PictureBox that shows the chart
' image and raises hot spot events for the areas of its image map.

''' <summary>Mouse event arguments for a hot spot, with the area's attributes such as "coords".</summary>
Public Class WinHotSpotEventArgs
    Inherits MouseEventArgs
    Public ReadOnly AttrValues As Hashtable

    Public Sub New(AttrValues As Hashtable, E As MouseEventArgs)
        MyBase.New(E.Button, E.Clicks, E.X, E.Y, E.Delta)
        Me.AttrValues = AttrValues
    End Sub
End Class

Public Class WinChartViewer
    Inherits PictureBox

    Private ImageMapVal As String
    Private ReadOnly Areas As New List(Of KeyValuePair(Of Rectangle, Hashtable))
    Private CurrentArea As Hashtable
    Private ReadOnly Tip As New ToolTip

    Public Event MouseEnterHotSpot(sender As Object, e As WinHotSpotEventArgs)
    Public Event MouseLeaveHotSpot(sender As Object, e As WinHotSpotEventArgs)
    Public Event MouseHoverHotSpot(sender As Object, e As WinHotSpotEventArgs)
    Public Event MouseDownHotSpot(sender As Object, e As WinHotSpotEventArgs)
    Public Event MouseUpHotSpot(sender As Object, e As WinHotSpotEventArgs)

    Public Sub New()
        SizeMode = PictureBoxSizeMode.AutoSize
        SetStyle(ControlStyles.Selectable, True)
    End Sub

    ''' <summary>The map's area tags; each becomes a hot spot. Nothing clears them.</summary>
    Public Property ImageMap As String
        Get
            Return ImageMapVal
        End Get
        Set(value As String)
            ImageMapVal = value
            Areas.Clear()
            CurrentArea = Nothing
            If value Is Nothing Then Exit Property
            For Each Tag As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(value, "<[^<>]*>")
                Dim Attr As New Hashtable
                For Each A As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(Tag.Value, "(\w+)=(""([^""]*)""|'([^']*)')")
                    Attr(A.Groups(1).Value) = A.Groups(3).Value & A.Groups(4).Value
                Next
                Dim C = Split(CStr(Attr("coords")), ",")
                ' Only tags whose coords hold exactly four numbers become hot spots, each a
                ' rectangle, so a poly or circle area gets none in this stub, unlike
                ' ChartDirector's viewer, which hit-tests such areas by their own shape.
                If C.Length = 4 Then Areas.Add(New KeyValuePair(Of Rectangle, Hashtable)(Rectangle.FromLTRB(C(0), C(1), C(2) + 1, C(3) + 1), Attr))
            Next
        End Set
    End Property

    ''' <summary>Shows Text beside the pointer until it leaves the hot spot.</summary>
    Public Sub ShowToolTip(Text As String)
        Dim P = PointToClient(Cursor.Position)
        Tip.Show(Text, Me, P.X + 12, P.Y + 12)
    End Sub

    Private Function AreaAt(X As Integer, Y As Integer) As Hashtable
        For Each A In Areas
            If A.Key.Contains(X, Y) Then Return A.Value
        Next
        Return Nothing
    End Function

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        Dim Area = AreaAt(e.X, e.Y)
        If Area Is CurrentArea Then Exit Sub
        If CurrentArea IsNot Nothing Then
            Tip.Hide(Me)
            RaiseEvent MouseLeaveHotSpot(Me, New WinHotSpotEventArgs(CurrentArea, e))
        End If
        CurrentArea = Area
        If Area IsNot Nothing Then RaiseEvent MouseEnterHotSpot(Me, New WinHotSpotEventArgs(Area, e))
    End Sub

    Protected Overrides Sub OnMouseHover(e As EventArgs)
        MyBase.OnMouseHover(e)
        If CurrentArea IsNot Nothing Then RaiseEvent MouseHoverHotSpot(Me, New WinHotSpotEventArgs(CurrentArea, New MouseEventArgs(MouseButtons.None, 0, 0, 0, 0)))
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        Dim Area = AreaAt(e.X, e.Y)
        If Area IsNot Nothing Then RaiseEvent MouseDownHotSpot(Me, New WinHotSpotEventArgs(Area, e))
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        Dim Area = AreaAt(e.X, e.Y)
        If Area IsNot Nothing Then RaiseEvent MouseUpHotSpot(Me, New WinHotSpotEventArgs(Area, e))
    End Sub

End Class
