' Stand-in for the ChartDirector chart library, which no registry serves. It draws a plain scatter
' chart with only the members that VallaLor's chart calls; it is not the library's renderer.

''' <summary>Shared helpers: the licence code and the colour conversion.</summary>
Public Class Chart

    ''' <summary>No code is taken as valid here: every image says that it is unregistered.</summary>
    Public Shared Sub setLicenseCode(LicenseCode As String)
    End Sub

    ''' <summary>ARGB of the colour. Color.Empty gives 0, which draws as transparent.</summary>
    Public Shared Function CColor(C As Color) As Integer
        Return C.ToArgb()
    End Function

End Class

''' <summary>A linear axis. The scale set by setLinearScale2 is read back before makeImage too.</summary>
Public Class Axis
    Friend MinValue As Double = 0, MaxValue As Double = 100, Width As Integer = 1

    Public Sub setTitle(Text As String, Font As String, Size As Double)
    End Sub

    Public Sub setWidth(Width As Integer)
        Me.Width = Width
    End Sub

    Public Sub setLinearScale2(MinValue As Double, MaxValue As Double)
        Me.MinValue = MinValue
        Me.MaxValue = MaxValue
    End Sub

    Public Function getMinValue() As Double
        Return MinValue
    End Function

    Public Function getMaxValue() As Double
        Return MaxValue
    End Function
End Class

''' <summary>A straight line in pixel coordinates; Z order 0 puts it behind the data.</summary>
Public Class Line
    Friend X1, Y1, X2, Y2, Color As Integer, ZOrder As Integer = 1

    Public Sub setZOrder(Z As Integer)
        ZOrder = Z
    End Sub
End Class

''' <summary>
''' A scatter chart of Width x Height pixels. Data map to pixels across the plot area as
''' PlotX + round((x - min) / (max - min) * PlotWidth), and y likewise from the bottom up.
''' </summary>
Public Class XYChart
    Private ReadOnly Width, Height As Integer
    Private PlotX, PlotY, PlotWidth, PlotHeight As Integer
    Private ReadOnly XAxisVal As New Axis, YAxisVal As New Axis
    Private ReadOnly Layers As New List(Of Object())
    Private ReadOnly Lines As New List(Of Line)

    Public Sub New(Width As Integer, Height As Integer)
        Me.Width = Width
        Me.Height = Height
    End Sub

    Public Sub setPlotArea(X As Integer, Y As Integer, Width As Integer, Height As Integer)
        PlotX = X : PlotY = Y : PlotWidth = Width : PlotHeight = Height
    End Sub

    Public Function xAxis() As Axis
        Return XAxisVal
    End Function

    Public Function yAxis() As Axis
        Return YAxisVal
    End Function

    ''' <summary>Symbols: 2 diamond, 3 triangle, 7 circle, any other a square. X or Y Nothing adds no points.</summary>
    Public Sub addScatterLayer(X As Double(), Y As Double(), Name As String, Symbol As Integer, Size As Integer, FillColor As Integer, EdgeColor As Integer)
        Layers.Add(New Object() {If(X, New Double() {}), If(Y, New Double() {}), Symbol, Size, FillColor, EdgeColor})
    End Sub

    Public Function addLine(X1 As Integer, Y1 As Integer, X2 As Integer, Y2 As Integer, Color As Integer) As Line
        Dim L As New Line With {.X1 = X1, .Y1 = Y1, .X2 = X2, .Y2 = Y2, .Color = Color}
        Lines.Add(L)
        Return L
    End Function

    Private Function PixelX(V As Double) As Integer
        Return PlotX + CInt(Math.Round((V - XAxisVal.MinValue) / (XAxisVal.MaxValue - XAxisVal.MinValue) * PlotWidth))
    End Function

    Private Function PixelY(V As Double) As Integer
        Return PlotY + CInt(Math.Round(PlotHeight - (V - YAxisVal.MinValue) / (YAxisVal.MaxValue - YAxisVal.MinValue) * PlotHeight))
    End Function

    ''' <summary>Calls Act for each plotted point with its pixel position and its layer.</summary>
    Private Sub EachPoint(Act As Action(Of Integer, Integer, Object(), Integer))
        For Each L In Layers
            Dim X As Double() = L(0), Y As Double() = L(1)
            For I = 0 To Math.Min(X.Length, Y.Length) - 1
                Act(PixelX(X(I)), PixelY(Y(I)), L, I)
            Next
        Next
    End Sub

    ''' <summary>Draws the lines of Z order 0 (Behind) or those of any other order.</summary>
    Private Sub DrawLines(G As Graphics, Behind As Boolean)
        For Each L In Lines
            If (L.ZOrder = 0) = Behind Then
                Using P As New Pen(Color.FromArgb(L.Color))
                    G.DrawLine(P, L.X1, L.Y1, L.X2, L.Y2)
                End Using
            End If
        Next
    End Sub

    Public Function makeImage() As Image
        Dim Img As New Bitmap(Width, Height, Imaging.PixelFormat.Format32bppArgb)
        Using G = Graphics.FromImage(Img)
            G.Clear(Color.White)
            G.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            DrawLines(G, True)
            G.DrawRectangle(Pens.Gray, PlotX, PlotY, PlotWidth, PlotHeight)
            G.DrawLine(New Pen(Color.Black, YAxisVal.Width), PlotX, PlotY, PlotX, PlotY + PlotHeight)
            G.DrawLine(New Pen(Color.Black, XAxisVal.Width), PlotX, PlotY + PlotHeight, PlotX + PlotWidth, PlotY + PlotHeight)
            EachPoint(Sub(PX, PY, L, I)
                          Dim R As Single = L(3) / 2
                          Dim Shape As PointF()
                          Select Case L(2)
                              Case 2 : Shape = {New PointF(PX, PY - R), New PointF(PX + R, PY), New PointF(PX, PY + R), New PointF(PX - R, PY)}
                              Case 3 : Shape = {New PointF(PX, PY - R), New PointF(PX + R, PY + R), New PointF(PX - R, PY + R)}
                              Case Else : Shape = {New PointF(PX - R, PY - R), New PointF(PX + R, PY - R), New PointF(PX + R, PY + R), New PointF(PX - R, PY + R)}
                          End Select
                          Using Fill As New SolidBrush(Color.FromArgb(L(4))), Edge As New Pen(Color.FromArgb(L(5)))
                              If L(2) = 7 Then
                                  G.FillEllipse(Fill, PX - R, PY - R, 2 * R, 2 * R) : G.DrawEllipse(Edge, PX - R, PY - R, 2 * R, 2 * R)
                              Else
                                  G.FillPolygon(Fill, Shape) : G.DrawPolygon(Edge, Shape)
                              End If
                          End Using
                      End Sub)
            DrawLines(G, False)
            Using F As New Font(FontFamily.GenericSansSerif, 7)
                G.DrawString("Unregistered chart stand-in", F, Brushes.Gray, 2, Height - 12)
            End Using
        End Using
        Return Img
    End Function

    ''' <summary>
    ''' One area tag per plotted point, layers in the order added: coords is the point's box, and
    ''' {x} and {value} in ExtraAttr become the point's x and y.
    ''' </summary>
    Public Function getHTMLImageMap(Url As String, QueryFormat As String, ExtraAttr As String) As String
        Dim Map As New Text.StringBuilder
        EachPoint(Sub(PX, PY, L, I)
                      Dim R As Integer = L(3) \ 2
                      Dim Attr = ExtraAttr.Replace("{x}", CStr(L(0)(I))).Replace("{value}", CStr(L(1)(I)))
                      Map.Append("<area shape=""rect"" coords=""" & (PX - R) & "," & (PY - R) & "," & (PX + R) & "," & (PY + R) & """ href=""" & Url & """ " & Attr & ">" & vbCrLf)
                  End Sub)
        Return Map.ToString
    End Function

End Class
