' Draws hairpins as a ChartDirector scatter chart, with apex position on X and score on Y, inside
' a resizable container, and turns mouse input into zooming, panning, axis editing and hairpin
' selection. DrawChart is the hub. It rebuilds My_Chart from the X and Y axis ranges and the
' nested SeriesCollection, and records every plotted hairpin in ChartHairpins in plotting order.
' It then renders My_ChartImage and paints the ticks, the selection band and the selection marker
' onto it with GDI+. Mouse handlers classify the pointer with GetChartArea, change X/Y MinVal and
' MaxVal through the Pan and Zoom methods, then call DrawChart again. Pixel and value conversions
' read the axes of the last drawn My_Chart, so DrawChart must have run before any zoom or
' coordinate call.
Imports System.IO

Public Class RENSATRA_Chart
    Public AName As String
    Friend WithEvents ChartViewer As ChartDirector.WinChartViewer
    ''' <summary>
    ''' Its DoneResizing event triggers a full redraw, and its size sets ChartWith and ChartHeight,
    ''' from which every plot dimension is derived.
    ''' </summary>
    Friend WithEvents Container As ChartContainerBox
    Friend WithEvents ContainerForm As Form
    ''' <summary>
    ''' Strip beside the chart that DrawPosIndicator fills with a bar showing where the visible X
    ''' range lies within the whole sequence.
    ''' </summary>
    Public PosIndicator As PictureBox
    ''' <summary>
    ''' When Nothing, DrawChart clears the hotspot map and draws nothing, and DrawPosIndicator and
    ''' the marker are skipped.
    ''' </summary>
    Public RensaTraFile As RensaTraFile
    'Marker, Selection and Mouse Actions
    Public SelHP As RensaTraFile.Hairpin             'Current selected hairpin
    ''' <summary>
    ''' Flat list of the hairpins plotted by the last DrawChart, across all series in AllSeries
    ''' order. GetHP indexes it by the position of a tag in My_ImageMap, so it must be filled in the
    ''' same order the points are added to the chart.
    ''' </summary>
    Public ChartHairpins() As RensaTraFile.Hairpin
    Public My_Chart As ChartDirector.XYChart
    Public My_ChartImage As Image
    ''' <summary>
    ''' HTML image map of the last rendered chart, searched by GetHP to turn a hotspot back into a
    ''' hairpin.
    ''' </summary>
    Public My_ImageMap As String
    ''' <summary>
    ''' X holds the visible apex-position window, and Y holds the visible score window. MinVal and
    ''' MaxVal are changed by zoom and pan, and AbsMin and AbsMax bound them.
    ''' </summary>
    Public X As New RensaTraChart_Axis, Y As New RensaTraChart_Axis
    ''' <summary>
    ''' Starts at -1, which matches no Y category, so the first assignment to YCat always differs
    ''' and pushes the new category to every series.
    ''' </summary>
    Private YCat_Val As Single = -1
    ''' <summary>
    ''' Pixel margins between the chart image edge and the plot area. PlotX and PlotY return
    ''' LeftMarg and TopMarg, and the ZoomBox clamps its corners to the rectangle they define.
    ''' </summary>
    Public LeftMarg As Single = 50
    Public RightMarg As Single = 20
    Public TopMarg As Single = 10
    Public BottomMarg As Single = 20
    ''' <summary>
    ''' Holds the nine fixed series. DrawChart plots them in SeriesCollection.AllSeries order.
    ''' </summary>
    Public Series As New SeriesCollection
    ''' <summary>
    ''' Exists only while a left-button drag is in progress. MouseMove creates it on the first move
    ''' with the button down, and MouseDown and MouseUp clear it.
    ''' </summary>
    Public ZoomBox As RensaTraChart_ZoomBox
    ''' <summary>
    ''' Selected sequence range in absolute positions. A value of 0 in SelStartPos means no
    ''' selection for drawing, and the start may be greater than the end.
    ''' </summary>
    Public SelStartPos, SelEndPos As Integer
    ''' <summary>
    ''' 1 draws the selection band in green, and any other value draws it in yellow.
    ''' </summary>
    Public SelOrient As Byte = 0
    ''' <summary>
    ''' When False, DrawChart shows the bare chart image without the selection marker.
    ''' </summary>
    Public ShowMarker As Boolean = True
    ''' <summary>
    ''' Last area classified by GetChartArea, updated on mouse move and mouse down. The MouseIsOver
    ''' functions and the double-click handler read it.
    ''' </summary>
    Public MouseArea As ChartArea
    ''' <summary>
    ''' Each instance is tied to this chart so that setting its e converts pixel coordinates with
    ''' this chart's current axes.
    ''' </summary>
    Public MouseMoveArgs As New ChartMouseArgs(Me)
    Public MouseDownArgs As New ChartMouseArgs(Me)
    Public MouseUpArgs As New ChartMouseArgs(Me)
    Public MouseWheelArgs As New ChartMouseArgs(Me)
    ''' <summary>
    ''' Shared menu items that are added to a new ContextMenu on each right-click, so their Click
    ''' handlers stay bound once.
    ''' </summary>
    Friend WithEvents VMG_MI_ResetZoom As New MenuItem("Reset Zoom")
    Friend WithEvents VMG_MI_EditFilter As New MenuItem("Edit Filter..")
    Friend WithEvents VMG_MI_CopyGraph As New MenuItem("Copy Picture")
    Friend WithEvents VMG_MI_ZoomIn As New MenuItem("Zoom In")
    Friend WithEvents VMG_MI_ZoomOut As New MenuItem("Zoom Out")
    Friend WithEvents VMG_MI_SetY As New MenuItem("Set Y Axis..")
    Friend WithEvents VMG_MI_SetX As New MenuItem("Set X Axis..")
    Friend WithEvents VMG_MI_ResetY As New MenuItem("Reset Y Axis")
    Friend WithEvents VMG_MI_ResetX As New MenuItem("Reset X Axis")
    Friend WithEvents VMG_MI_SetAxis As New MenuItem("Set Axis")
    Friend WithEvents VMG_MI_ClearSelection As New MenuItem("Clear Selection")
    ''' <summary>
    ''' XCursor and YCursor come from cursor files beside the executable when present. HPCursor is
    ''' shown over hotspots.
    ''' </summary>
    Public XCursor As Cursor, YCursor As Cursor, HPCursor As Cursor
    ''' <summary>
    ''' Hotspot is non-Nothing only while the pointer is over a hotspot. SelHotspot keeps the last
    ''' hotspot that was clicked.
    ''' </summary>
    Public SelHotspot, Hotspot As ChartDirector.WinHotSpotEventArgs

    ''' <summary>
    ''' Loads custom axis cursors from the ProgFiles folder next to the executable and falls back to
    ''' the HSplit and VSplit system cursors when a file is missing. It then sets the default axis
    ''' windows: X covers 1 to 100 and Y covers 0 to 100.
    ''' </summary>
    Public Sub New()
        'Configure Cursors
        If File.Exists(IO.Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "ProgFiles\CursorX.cur")) Then
            XCursor = New Cursor(IO.Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "ProgFiles\CursorX.cur"))
        Else
            XCursor = Cursors.HSplit
        End If
        If File.Exists(IO.Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "ProgFiles\CursorY.cur")) Then
            YCursor = New Cursor(IO.Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "ProgFiles\CursorY.cur"))
        Else
            YCursor = Cursors.VSplit
        End If
        HPCursor = Cursors.Hand

        'Configure Axis
        X.Name = "X Axis"
        Y.Name = "Y Axis"
        ' MinRange is the smallest span a zoom may produce: 10 positions on X and 2 score units on
        ' Y. AxisWith is passed to ChartDirector as the axis line width.
        X.MinRange = 10
        Y.MinRange = 2
        X.MinVal = 1
        X.AbsMin = 1
        X.MaxVal = 100
        X.AbsMax = 100
        X.AxisWith = 2
        Y.MinVal = 0
        Y.AbsMin = 0
        Y.MaxVal = 100
        Y.AbsMax = 100
        Y.AxisWith = 2
    End Sub

    ''' <summary>
    ''' Clearing RensaTraFile makes DrawChart clear the hotspot map and stop until a file is set again.
    ''' </summary>
    Public Sub Reset()
        ChartViewer.Image = Nothing
        My_ChartImage = Nothing
        My_ImageMap = Nothing
        Series = New SeriesCollection
        RensaTraFile = Nothing
        SelHP = Nothing
        ChartHairpins = Nothing
        ZoomBox = Nothing
        PosIndicator.Image = Nothing
        ResetSelection()
        ' Repeats the constructor's axis defaults, so the two lists must be changed together to
        ' keep a reset chart identical to a new one.
        X.MinRange = 10
        Y.MinRange = 2
        X.MinVal = 1
        X.AbsMin = 1
        X.MaxVal = 100
        X.AbsMax = 100
        X.AxisWith = 2
        Y.MinVal = 0
        Y.AbsMin = 0
        Y.MaxVal = 100
        Y.AbsMax = 100
        Y.AxisWith = 2
    End Sub
    ''' <summary>
    ''' Zero for both ends means no selection: DrawChart draws a band only when SelStartPos is above
    ''' 0, and the context menu offers Clear Selection only when either end is non-zero.
    ''' </summary>
    Public Sub ResetSelection()
        SelStartPos = 0
        SelEndPos = 0
    End Sub
    ''' <summary>
    ''' True only when SelHP exists and its apex position and RefScore both lie inside the current
    ''' window. Otherwise the function falls through and returns the default False. It tests
    ''' RefScore whatever YCat is set to.
    ''' </summary>
    Public Function SelHPVisible() As Boolean
        If Not IsNothing(SelHP) AndAlso _
        SelHP.ApexPosAbs >= X.MinVal AndAlso SelHP.ApexPosAbs <= X.MaxVal AndAlso _
        SelHP.RefScore >= Y.MinVal AndAlso SelHP.RefScore <= Y.MaxVal Then Return True
    End Function

    ''' <summary>
    ''' Y category shared with every series: 0 selects BasScore, 1 selects RefScore, and 2 selects
    ''' RefScore only for hairpins with ArrayHits.
    ''' </summary>
    Public Property YCat() As Single
        Get
            Return YCat_Val
        End Get
        Set(ByVal value As Single)
            ' Series values are recomputed only when the category actually changes, which saves
            ' redundant Set_YVals passes over every hairpin.
            If Not IsNothing(Series) AndAlso YCat_Val <> value Then
                For Each ChartSeries As RensaTraChart_Series In AllSeries()
                    ChartSeries.YCat = value
                    ChartSeries.Set_YVals()
                Next
            End If
            YCat_Val = value
        End Set
    End Property

    ''' <summary>
    ''' Converts a pixel X inside the chart image to an axis value by linear interpolation over the
    ''' plot width, rounded to a whole position. For example, with PlotX 50, PlotWith 400 and an
    ''' axis of 1 to 100, a pixel of 130 gives 99 × 80/400 = 19.8, which rounds to 20, plus 1 gives
    ''' 21.
    ''' </summary>
    Public Function GetXVal(ByVal XPos)
        Return Math.Round(((My_Chart.xAxis.getMaxValue - My_Chart.xAxis.getMinValue) * ((XPos - PlotX) / PlotWith)), 0) + My_Chart.xAxis.getMinValue
    End Function
    ''' <summary>
    ''' Pixel Y grows downward while values grow upward, so the scaled offset is subtracted from the
    ''' axis maximum. The top plot edge maps to MaxVal and the bottom edge maps to MinVal.
    ''' </summary>
    Public Function GetYVal(ByVal YPos)
        Return My_Chart.yAxis.getMaxValue - Math.Round(((My_Chart.yAxis.getMaxValue - My_Chart.yAxis.getMinValue) * ((YPos - PlotY) / PlotHeight)), 0)
    End Function
    ''' <summary>
    ''' Inverse of GetXVal. Using the same numbers, value 21 gives (21 − 1)/99 × 400 = 80.8, which
    ''' rounds to 81, plus PlotX gives pixel 131. Values outside the axis map outside the plot area.
    ''' </summary>
    Public Function GetXPos(ByVal XVal)
        Dim XPos As Double
        Dim XMin As Double = My_Chart.xAxis().getMinValue
        Dim XMax As Double = My_Chart.xAxis().getMaxValue
        Dim XRange As Double = XMax - XMin
        XPos = XVal - XMin
        Return PlotX() + Math.Round((XPos / XRange) * PlotWith, 0)
    End Function
    ''' <summary>
    ''' Inverse of GetYVal: the value offset is flipped against PlotHeight, so MinVal lands on the
    ''' bottom plot edge and MaxVal on PlotY.
    ''' </summary>
    Public Function GetYPos(ByVal YVal)
        Dim YPos As Double
        Dim YMin As Double = My_Chart.yAxis().getMinValue
        Dim YMax As Double = My_Chart.yAxis().getMaxValue
        Dim YRange As Double = YMax - YMin
        YPos = YVal - YMin
        Return PlotY() + Math.Round(PlotHeight - (YPos / YRange) * PlotHeight, 0)
    End Function

    ''' <summary>
    ''' Follows the same YCat rules as RensaTraChart_Series.GetYVal. Category 2 gives RefScore only for
    ''' hairpins with ArrayHits, and 0 otherwise.
    ''' </summary>
    Public Function SelHP_YVal()
        If YCat = 0 Then  'Score
            Return SelHP.BasScore
        ElseIf YCat = 1 Then  'RefScore
            Return SelHP.RefScore
        ElseIf YCat = 2 Then  'Legend Index
            If Not IsNothing(SelHP.ArrayHits) Then
                Return SelHP.RefScore
            Else
                Return 0
            End If
        End If
    End Function

    ''' <summary>
    ''' Makes HP the current hairpin and, if it lies outside the window, recentres each axis on it
    ''' with a zoom factor of 1, which keeps the span. The ReDraw flags are False, so the chart is
    ''' drawn only once, at the end.
    ''' </summary>
    Public Sub SetSelHP(ByVal HP As RensaTraFile.Hairpin)
        SelHP = HP
        If Not IsNothing(SelHP) Then
            If SelHP.RefScore < Y.MinVal OrElse SelHP.RefScore > Y.MaxVal Then ZoomY(1, SelHP.RefScore, False)
            If SelHP.ApexPosAbs < X.MinVal OrElse SelHP.ApexPosAbs > X.MaxVal Then ZoomX(1, SelHP.ApexPosAbs, False)
        End If
        DrawChart()
    End Sub

    ''' <summary>
    ''' Redraws after the container finishes resizing, because every chart and plot size is derived
    ''' from the container's dimensions.
    ''' </summary>
    Private Sub Container_Resize() Handles Container.DoneResizing
        DrawChart()
    End Sub
    ''' <summary>
    ''' Draws a bar for the visible X window, scaled so that the full sequence spans the plot width,
    ''' plus a root line and end ticks that mark the plot's left and right edges.
    ''' </summary>
    Public Sub DrawPosIndicator()
        'Draw Position Indicator at PosIndicator
        If Not IsNothing(PosIndicator) Then
            PosIndicator.Image = Nothing
            If Not IsNothing(RensaTraFile) Then
                If PosIndicator.Width > 0 AndAlso PosIndicator.Height > 0 Then
                    Dim GraphBMP As New System.Drawing.Bitmap(PosIndicator.Width, PosIndicator.Height)
                    Dim GraphGPH As Graphics = Graphics.FromImage(GraphBMP)
                    Dim myPen As New Pen(Color.Black, 1)
                    Dim myPen2 As New Pen(Color.Black, 1)
                    Dim mybrush As New SolidBrush(Color.DarkGray)
                    Dim PosX1, PosX2 As Double
                    Dim ZoomExp As Double
                    Dim RectX As Integer
                    Dim RectWith As Integer

                    ' Fractions of the sequence. For example, with SequenceSize 1000, X 1 to 100
                    ' and PlotWith 400, the bar starts 0.4 px after the plot's left edge and is
                    ' 99/1000 × 400 = 39.6 px wide, stored as 40.
                    PosX1 = X.MinVal / RensaTraFile.SequenceSize
                    PosX2 = X.MaxVal / RensaTraFile.SequenceSize
                    ZoomExp = X.Range / RensaTraFile.SequenceSize
                    RectX = Int((ChartViewer.Left + PlotX) + (PosX1 * PlotWith))
                    Dim RectX2 As Integer = Int((ChartViewer.Left + PlotX) + (PosX2 * PlotWith))
                    RectWith = ZoomExp * PlotWith
                    If RectX2 <= RectX Then RectX2 = RectX + 1
                    ' A window too narrow to give a positive width is drawn as a single vertical
                    ' line.
                    If RectWith > 0 Then
                        GraphGPH.FillRectangle(mybrush, RectX, 1, RectWith, GraphBMP.Height - 2)
                        GraphGPH.DrawRectangle(myPen2, RectX, 1, RectWith, GraphBMP.Height - 2)
                    Else
                        GraphGPH.DrawLine(myPen2, RectX, 1, RectX, GraphBMP.Height - 2)
                    End If

                    'Draw Root Line
                    RectX = ChartViewer.Left + PlotX
                    ' The root line runs at mid-height across the plot width, and the two vertical
                    ' lines mark the plot's left and right edges.
                    Dim RootY As Integer = Int(GraphBMP.Height / 2)
                    GraphGPH.DrawLine(myPen, RectX, RootY, PlotWith + RectX - 1, RootY)
                    GraphGPH.DrawLine(myPen, RectX, 1, RectX, GraphBMP.Height - 2)
                    GraphGPH.DrawLine(myPen, PlotWith + RectX, 1, PlotWith + RectX, GraphBMP.Height - 2)

                    PosIndicator.Image = GraphBMP
                    myPen.Dispose()
                    myPen2.Dispose()
                    mybrush.Dispose()
                End If
            End If
        End If
    End Sub


    Public Sub DrawMarker()
        ChartViewer.Image = GetMarkerImage(My_ChartImage)
    End Sub
    ''' <summary>
    ''' Returns a copy of InputImage with the selected hairpin's marker drawn on it, so the plain
    ''' chart image stays reusable for later marker and zoom box redraws. It returns Nothing when
    ''' there is no input image.
    ''' </summary>
    Public Function GetMarkerImage(ByVal InputImage) As Image
        GetMarkerImage = Nothing
        If Not IsNothing(InputImage) Then
            Dim myImage As Image
            Dim myGraph As Graphics
            Dim myPen As Pen
            Dim PosX, YPos, X1Pos, X2Pos As Integer
            Dim SelPos, SelScore As Double

            myImage = InputImage.Clone
            ' The marker follows RensaTraFile.SelectedHairpin, not SelHP. Selecting a hotspot sets
            ' SelHP but changes the marker only through RensaTraFile.SelectedHairpin.
            If Not IsNothing(RensaTraFile) AndAlso Not IsNothing(RensaTraFile.SelectedHairpin) Then
                SelPos = RensaTraFile.SelectedHairpin.ApexPosAbs
                SelScore = RensaTraFile.SelectedHairpin.RefScore
                ' Pixel position of the apex and the score. The marker is drawn only when the apex
                ' is inside the X window.
                PosX = GetXPos(SelPos)
                YPos = GetYPos(SelScore)
                myGraph = Graphics.FromImage(myImage)
                myPen = New Pen(Color.Red, 1)
                ' Inside both windows, the marker is a 9×9 box around the point with vertical
                ' guide lines above and below it, leaving the box itself clear.
                If SelPos >= X.MinVal AndAlso SelPos <= X.MaxVal Then
                    If SelScore >= Y.MinVal AndAlso SelScore <= Y.MaxVal Then
                        myGraph.DrawRectangle(myPen, PosX - 5, YPos - 5, 9, 9)
                        myGraph.DrawLine(myPen, PosX, PlotY, PosX, YPos - 5)
                        myGraph.DrawLine(myPen, PosX, YPos + 4, PosX, PlotY + PlotHeight)
                    Else
                        ' When the score is off the Y window, a full-height line is drawn with a
                        ' chevron at the bottom or top edge pointing toward where the point lies.
                        myGraph.DrawLine(myPen, PosX, PlotY, PosX, PlotY + PlotHeight)
                        If SelScore < Y.MinVal Then
                            myGraph.DrawLine(myPen, PosX - 4, (PlotY + PlotHeight) - 4, PosX, PlotY + PlotHeight)
                            myGraph.DrawLine(myPen, PosX, PlotY + PlotHeight, PosX + 4, (PlotY + PlotHeight) - 4)
                        ElseIf SelScore > Y.MaxVal Then
                            myGraph.DrawLine(myPen, PosX - 4, PlotY + 4, PosX, PlotY)
                            myGraph.DrawLine(myPen, PosX, PlotY, PosX + 4, PlotY + 4)
                        End If
                    End If
                End If

                If SelScore >= Y.MinVal AndAlso SelScore <= Y.MaxVal Then
                    ' The extent line from StartPos_Abs to EndPos_Abs is drawn at the point's
                    ' height only when the score is visible. It is blue for orientation 0 and
                    ' green otherwise.
                    If RensaTraFile.SelectedHairpin.Orientation = 0 Then
                        myPen = New Pen(Color.Blue, 2)
                    Else
                        myPen = New Pen(Color.Green, 2)
                    End If
                    Dim X1Abs, X2Abs As Integer
                    Dim LArr(,) As Object
                    Dim i As Integer

                    X1Abs = RensaTraFile.SelectedHairpin.StartPos_Abs
                    X2Abs = RensaTraFile.SelectedHairpin.EndPos_Abs
                    ' LArr holds up to two extent segments. When the start is past the end, the
                    ' extent wraps around the sequence end and is split, so a start of 950, an end
                    ' of 30 and a SequenceSize of 1000 give the segments 1 to 30 and 950 to 1000.
                    ReDim LArr(1, 1)
                    If X1Abs <= X2Abs Then
                        LArr(0, 0) = X1Abs
                        LArr(0, 1) = X2Abs
                    Else
                        LArr(0, 0) = 1
                        LArr(0, 1) = X2Abs
                        LArr(1, 0) = X1Abs
                        LArr(1, 1) = RensaTraFile.SequenceSize
                    End If
                    ' Row 1 stays Nothing for an extent that does not wrap, so the IsNothing test
                    ' skips it.
                    For i = 0 To 1
                        If Not IsNothing(LArr(i, 0)) Then
                            X1Abs = LArr(i, 0)
                            X2Abs = LArr(i, 1)
                            ' Each segment is drawn only if it overlaps the X window, and it is
                            ' clipped to the window before conversion to pixels.
                            If X1Abs <= X.MaxVal AndAlso X2Abs >= X.MinVal Then
                                If X1Abs < X.MinVal Then X1Abs = X.MinVal
                                If X2Abs > X.MaxVal Then X2Abs = X.MaxVal
                                X1Pos = GetXPos(X1Abs)
                                X2Pos = GetXPos(X2Abs)
                                myGraph.DrawLine(myPen, X1Pos, YPos, X2Pos, YPos)
                            End If
                        End If
                    Next
                End If
            End If
            GetMarkerImage = myImage
        End If
    End Function

    ''' <summary>
    ''' Redraws the drag rectangle on a fresh marker image for every mouse move, so frames from
    ''' earlier moves never accumulate.
    ''' </summary>
    Public Sub DrawZoomBox()
        'Draws the Zoom Box over the Marker Image
        Dim myGraph As Graphics
        Dim myImage As Image
        Dim myPen As Pen
        Dim myBrush As SolidBrush

        If Not IsNothing(ZoomBox) AndAlso Not IsNothing(My_ChartImage) Then
            myImage = GetMarkerImage(My_ChartImage)
            myGraph = Graphics.FromImage(myImage)
            myPen = New Pen(Color.Blue, 1)
            myBrush = New SolidBrush(Color.FromArgb(50, 0, 125, 125))
            ' With Ctrl held, the box spans the full plot height, because MouseUp then zooms only
            ' X.
            If Control.ModifierKeys = Keys.Control Then
                myGraph.FillRectangle(myBrush, ZoomBox.X, PlotY, ZoomBox.Width, PlotHeight)
                myGraph.DrawRectangle(myPen, ZoomBox.X, PlotY, ZoomBox.Width, PlotHeight)
            Else
                myGraph.FillRectangle(myBrush, ZoomBox.X, ZoomBox.Y, ZoomBox.Width, ZoomBox.Height)
                myGraph.DrawRectangle(myPen, ZoomBox.X, ZoomBox.Y, ZoomBox.Width, ZoomBox.Height)
            End If
            ChartViewer.Image = myImage
        End If
    End Sub

    ''' <summary>
    ''' Restores the viewer to the chart image with the marker drawn but without the zoom box.
    ''' </summary>
    Public Sub EraseZoomBox()
        ChartViewer.Image = GetMarkerImage(My_ChartImage)
    End Sub

    ''' <summary>
    ''' Maps a hotspot event back to a hairpin by counting the tags that come before its coords
    ''' attribute in My_ImageMap. It relies on the map listing one tag per plotted point in the
    ''' order the points were added, which is the order of ChartHairpins.
    ''' </summary>
    Public Function GetHP(ByVal e As ChartDirector.WinHotSpotEventArgs) As RensaTraFile.Hairpin
        Dim CoordStr As String
        Dim StartPos As Integer
        Dim RCount As Integer
        ' The whole attribute is sought, so coords 5,10,15,20 do not match inside 25,10,15,20.
        CoordStr = "coords=""" & e.AttrValues("coords") & """"
        StartPos = InStr(My_ImageMap, CoordStr, CompareMethod.Binary)
        RCount = 0
        ' The search starts from the end of the string, and the second call then steps back to the
        ' '<' that opens this hotspot's tag.
        StartPos = InStrRev(My_ImageMap, CoordStr, -1, CompareMethod.Binary)
        StartPos = InStrRev(My_ImageMap, "<", StartPos - 1, CompareMethod.Binary)
        ' Each further '<' found before position 1 adds one. The tag at the very start gives 0, so
        ' two tags ending with the one searched for give index 1.
        While StartPos > 1
            RCount += 1
            StartPos = InStrRev(My_ImageMap, "<", StartPos - 1, CompareMethod.Binary)
        End While
        ' Returns Nothing when there are no plotted hairpins or the count exceeds the list.
        If Not IsNothing(ChartHairpins) AndAlso RCount <= UBound(ChartHairpins) Then
            Return (ChartHairpins(RCount))
        End If
    End Function

    ''' <summary>
    ''' Rebuilds the chart from scratch: axes, one scatter layer per series with only the points
    ''' inside the current window, and gridlines. It then renders the image and hotspot map, and
    ''' paints the selection band, ticks and marker with GDI+. My_Chart, My_ChartImage, My_ImageMap
    ''' and ChartHairpins are all replaced here.
    ''' </summary>
    Public Sub DrawChart()
        'Creates the chart using the HPFile
        'Saves the hotspot info to ImageMap
        Dim HPFamIndex, MinScore As Integer
        Dim xTickStrings(), yTickStrings() As String
        Dim CRes As ChartDirector.Line
        Dim HPFam As RensaTraChart_Series
        Dim StartPos, EndPos As Integer
        Dim TickPosAbs, TickPosX, TickPosY As Integer
        Dim HPCount As Integer
        Dim its(), itv() As Double
        Dim myFont As Font
        Dim myGraphic As Graphics
        Dim myPen As Pen
        Dim myBrush As SolidBrush
        Dim mystrf As StringFormat
        Dim TickVal As String
        Dim HPCount_Tot As Integer

        ' A collapsed container would give a zero or negative chart size, so the drawing is
        ' cleared and nothing is built.
        If Container.Width = 0 OrElse Container.Height = 0 Then
            ChartViewer.Image = Nothing
            PosIndicator.Image = Nothing
            Exit Sub
        Else
            DrawPosIndicator()
        End If

        If IsNothing(RensaTraFile) Then
            My_ImageMap = Nothing
            ChartViewer.ImageMap = My_ImageMap
            Exit Sub
        End If

        'Set Values
        MinScore = Y.MinVal
        xTickStrings = X.Ticks
        yTickStrings = Y.Ticks
        ' The chart is the container size minus fixed padding, and the plot area sits inside it at
        ' the margins. For example, a 500×300 container gives a 484×280 chart and a 414×250 plot
        ' at (50, 10).
        My_Chart = New ChartDirector.XYChart(ChartWith, ChartHeight)
        My_Chart.setPlotArea(Me.PlotX, Me.PlotY, PlotWith, PlotHeight)
        My_Chart.xAxis.setTitle(X.Title, X.Font, X.FontSize)
        My_Chart.xAxis.setWidth(X.AxisWith)
        My_Chart.xAxis.setLinearScale2(X.MinVal, X.MaxVal)
        My_Chart.yAxis.setTitle(Y.Title, Y.Font, Y.FontSize)
        My_Chart.yAxis.setWidth(Y.AxisWith)
        My_Chart.yAxis.setLinearScale2(Y.MinVal, Y.MaxVal)

        'Reset
        Series.SelectedFamily.Hairpins = Nothing

        ' ChartHairpins is rebuilt on every draw so that hotspot indexes always refer to the
        ' points of this image.
        If Not IsNothing(Series) Then
            ChartHairpins = Nothing
            'Plot Data Points from Series
            For Each HPFam In AllSeries()
                its = Nothing
                itv = Nothing
                HPCount = 0
                If Not IsNothing(HPFam) AndAlso Not IsNothing(HPFam.Hairpins) Then
                    For HPFamIndex = 0 To UBound(HPFam.Hairpins)
                        ' A point is plotted only when both its apex and its RefScore are inside
                        ' the window, so off-window hairpins get neither a symbol nor a hotspot.
                        If HPFam.Hairpins(HPFamIndex).ApexPosAbs >= My_Chart.xAxis.getMinValue AndAlso HPFam.Hairpins(HPFamIndex).ApexPosAbs <= My_Chart.xAxis.getMaxValue AndAlso _
                        HPFam.Hairpins(HPFamIndex).RefScore >= Y.MinVal AndAlso HPFam.Hairpins(HPFamIndex).RefScore <= Y.MaxVal Then
                            HPCount = HPCount + 1
                            ReDim Preserve its(HPCount - 1)
                            ReDim Preserve itv(HPCount - 1)
                            its(HPCount - 1) = HPFam.Hairpins(HPFamIndex).ApexPosAbs
                            itv(HPCount - 1) = HPFam.Hairpins(HPFamIndex).RefScore
                            HPCount_Tot = HPCount_Tot + 1
                            ' Appended in the same loop as the layer data, which keeps the global
                            ' order equal to the series order and then the hairpin order within
                            ' each series.
                            ReDim Preserve ChartHairpins(HPCount_Tot - 1)
                            ChartHairpins(HPCount_Tot - 1) = HPFam.Hairpins(HPFamIndex)
                        End If
                    Next
                    ' Series without hairpins add no layer. Each layer carries the series' own
                    ' legend name, symbol, size and colours.
                    My_Chart.addScatterLayer(its, itv, HPFam.Name, HPFam.Symbol, HPFam.SymbolSize, ChartDirector.Chart.CColor(HPFam.FillColor), ChartDirector.Chart.CColor(HPFam.EdgeColor))
                End If
            Next

            'Plot Gridlines
            myPen = New Pen(Color.Black, 1)
            myBrush = New SolidBrush(Color.Black)
            ' Horizontal gridlines are placed at the same tick values as the Y labels, converted
            ' to pixels, and pushed to z-order 0 so they sit behind the data.
            For Each TickVal In yTickStrings
                TickPosY = Val(TickVal)
                TickPosAbs = GetYPos(TickPosY)
                CRes = My_Chart.addLine(PlotX, TickPosAbs, PlotX + PlotWith, TickPosAbs, ChartDirector.Chart.CColor(Color.DarkGray))
                CRes.setZOrder(0)
                CRes = Nothing
            Next

            'Render Chart
            My_ChartImage = My_Chart.makeImage
            'Get HTML for Mouse-Over (Hotspot) Tooltips
            My_ImageMap = My_Chart.getHTMLImageMap("clickable", "", "title='Pos: {x}, Score: {value}'")

            ' The hotspot map is taken from the same chart as the image, so its areas line up with
            ' the plotted points. GDI+ drawing then goes onto My_ChartImage itself.
            myGraphic = Graphics.FromImage(My_ChartImage)

            'Draw Selection Area Background
            If SelStartPos > 0 AndAlso (CalcOverlap(SelStartPos, SelEndPos, X.MinVal, X.MaxVal) > 0) Then
                ' The ends are ordered into left and right pixels, since the selection may run
                ' backward, and clamped to the plot edges.
                If SelStartPos <= SelEndPos Then
                    StartPos = GetXPos(SelStartPos)
                    EndPos = GetXPos(SelEndPos)
                Else
                    StartPos = GetXPos(SelEndPos)
                    EndPos = GetXPos(SelStartPos)
                End If
                If StartPos < PlotX Then StartPos = PlotX
                If EndPos > PlotX + PlotWith Then EndPos = PlotX + PlotWith
                ' The band is semi-transparent, with alpha 100, so the data points stay visible
                ' through it.
                If SelOrient = 1 Then
                    myGraphic.FillRectangle(New SolidBrush(Color.FromArgb(100, 0, 255, 0)), StartPos, PlotY, EndPos - StartPos + 1, PlotHeight)
                    myGraphic.DrawRectangle(Pens.DarkGreen, StartPos, PlotY, EndPos - StartPos + 1, PlotHeight)
                Else
                    myGraphic.FillRectangle(New SolidBrush(Color.FromArgb(100, 255, 255, 0)), StartPos, PlotY, EndPos - StartPos + 1, PlotHeight)
                    myGraphic.DrawRectangle(Pens.DarkOrange, StartPos, PlotY, EndPos - StartPos + 1, PlotHeight)
                End If
            End If

            'Draw Gridline Ticks
            myFont = New Font("Arial", 8)
            ' Tick labels are drawn here rather than by ChartDirector, at the values from the axis
            ' Ticks function. X labels are centred under 5-pixel ticks.
            mystrf = New StringFormat
            'Draw XAxis Ticks 
            mystrf.Alignment = StringAlignment.Center
            For Each TickVal In xTickStrings
                TickPosX = Val(TickVal)
                TickPosAbs = GetXPos(TickPosX)
                myGraphic.DrawLine(myPen, TickPosAbs, PlotY + PlotHeight, TickPosAbs, PlotY + PlotHeight + 5)
                myGraphic.DrawString(TickVal, myFont, myBrush, TickPosAbs, PlotY + PlotHeight + 7, mystrf)
            Next
            'Draw YAxis Ticks 
            mystrf.Alignment = StringAlignment.Far
            ' Y labels are right-aligned 7 px left of the axis and raised 6 px to centre them
            ' roughly on the tick.
            For Each TickVal In yTickStrings
                TickPosY = Val(TickVal)
                TickPosAbs = GetYPos(TickPosY)
                myGraphic.DrawLine(myPen, PlotX - 5, TickPosAbs, PlotX, TickPosAbs)
                myGraphic.DrawString(TickVal, myFont, myBrush, PlotX - 7, TickPosAbs - 6, mystrf)
            Next
            myPen.Dispose()
            myBrush.Dispose()

            'Draw Marker
            If ShowMarker Then
                ' The viewer shows a marked copy, while My_ChartImage stays unmarked for later
                ' marker and zoom-box redraws.
                ChartViewer.Image = GetMarkerImage(My_ChartImage)
            Else
                ChartViewer.Image = My_ChartImage
            End If

            'Set Hotspot Image Map
            ChartViewer.ImageMap = My_ImageMap
        End If
    End Sub

    ''' <summary>
    ''' The 16 and 20 px are subtracted from the container size to give the chart image size.
    ''' </summary>
    Function ChartWith() As Single
        Return Container.Width - 16
    End Function
    Function ChartHeight() As Single
        Return Container.Height - 20
    End Function
    Function PlotX() As Single
        Return LeftMarg
    End Function
    Function PlotY() As Single
        Return TopMarg
    End Function
    ''' <summary>
    ''' Plot width and height are what remains after removing both margins from the chart size.
    ''' </summary>
    Function PlotWith() As Single
        Return ChartWith() - LeftMarg - RightMarg
    End Function
    Function PlotHeight() As Single
        Return ChartHeight() - TopMarg - BottomMarg
    End Function

    ''' <summary>
    ''' Series in draw order, which is also the order of ChartHairpins.
    ''' </summary>
    Function AllSeries() As RensaTraChart_Series()
        Return Series.AllSeries
    End Function

    ' MENU HANDLERS 
    Private Sub VMG_MI_ResetZoom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VMG_MI_ResetZoom.Click
        ' Restores both axes to their absolute limits and redraws.
        ResetXY()
        DrawChart()
    End Sub

    Private Sub VMG_MI_CopyGraph_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VMG_MI_CopyGraph.Click
        ' Copies the last rendered chart without the marker or zoom box.
        Clipboard.SetDataObject(My_ChartImage, True)
    End Sub

    Private Sub VMG_MI_Editfilter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VMG_MI_EditFilter.Click
        ' Forwards to the owner with a synthetic left-click at the current screen cursor position.
        RaiseEvent EditFilterClick(sender, New MouseEventArgs(MouseButtons.Left, 1, Control.MousePosition.X, Control.MousePosition.Y, 0))
    End Sub
    Public Event EditFilterClick(ByVal sender As Object, ByVal e As MouseEventArgs)

    Private Sub VMG_MI_ZoomIn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VMG_MI_ZoomIn.Click
        ' Zoom centres on the data point under the last right-click. Ctrl limits the zoom to X.
        If Control.ModifierKeys <> Keys.Control Then
            ZoomXY(0.5, MouseDownArgs.XVal, MouseDownArgs.YVal)
        Else
            ZoomX(0.5, MouseDownArgs.XVal)
        End If
    End Sub
    Private Sub VMG_MI_ZoomOut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VMG_MI_ZoomOut.Click
        If Control.ModifierKeys <> Keys.Control Then
            ZoomXY(2, MouseDownArgs.XVal, MouseDownArgs.YVal)
        Else
            ZoomX(2, MouseDownArgs.XVal)
        End If
    End Sub

    Public Function MouseIsOverPlot() As Boolean
        If MouseArea = ChartArea.Plot Then Return True
    End Function
    Public Function MouseIsOverXAxis() As Boolean
        If MouseArea = ChartArea.XAxis Then Return True
    End Function
    Public Function MouseIsOverLow() As Boolean
        If MouseArea = ChartArea.Low Then Return True
    End Function
    Public Function MouseIsOverHigh() As Boolean
        If MouseArea = ChartArea.High Then Return True
    End Function
    Public Function MouseIsOverRight() As Boolean
        If MouseArea = ChartArea.Right Then Return True
    End Function
    Public Function MouseIsOverLeft() As Boolean
        If MouseArea = ChartArea.Left Then Return True
    End Function
    ''' <summary>
    ''' Set by the enter and leave hotspot handlers, and takes priority over the area cursors in
    ''' MouseMove.
    ''' </summary>
    Public Function MouseIsOverHotspot() As Boolean
        If Not IsNothing(Hotspot) Then Return True
    End Function
    Public Function MouseIsOverYAxis() As Boolean
        If MouseArea = ChartArea.YAxis Then Return True
    End Function

    ''' <summary>
    ''' Shows the hairpin's name, position and score rounded to one decimal as a tooltip. The local
    ''' SelHP only reads the hairpin and does not change the selection.
    ''' </summary>
    Private Sub ChartViewer_MouseEnterHotSpot(ByVal sender As Object, ByVal e As ChartDirector.WinHotSpotEventArgs) Handles ChartViewer.MouseEnterHotSpot
        Dim SelHP As RensaTraFile.Hairpin
        Hotspot = e
        SelHP = GetHP(e)
        If Not IsNothing(SelHP) Then
            ChartViewer.ShowToolTip(SelHP.Name & vbNewLine & _
            "Position: " & SelHP.ApexPosAbs & vbNewLine & _
            "Score: " & Math.Round(SelHP.RefScore, 1))
        End If
    End Sub
    Private Sub ChartViewer_MouseLeaveHotSpot(ByVal sender As Object, ByVal e As ChartDirector.WinHotSpotEventArgs) Handles ChartViewer.MouseLeaveHotSpot
        'Called when mouse leaves hotspot
        Hotspot = Nothing
    End Sub
    Private Sub ChartViewer_MouseHoverHotSpot(ByVal sender As Object, ByVal e As ChartDirector.WinHotSpotEventArgs) Handles ChartViewer.MouseHoverHotSpot
    End Sub
    ''' <summary>
    ''' Classifies a pixel against the plot rectangle. For example, with PlotY 10 and PlotHeight
    ''' 250, the vertical plot band is y 10 to 255, y 256 to 261 is the X-axis strip, and y above
    ''' 261 is Low.
    ''' </summary>
    Public Function GetChartArea(ByVal X As Double, ByVal Y As Double) As ChartArea
        ' The band stops 4 px short of the bottom edge so that the X-axis strip overlaps the lower
        ' edge of the plot.
        If Y >= PlotY() AndAlso Y < PlotY() + PlotHeight() - 4 Then
            'Mouse is Within Y axis
            If X > PlotX() AndAlso X < PlotX() + PlotWith() Then
                Return ChartArea.Plot
            ElseIf X > PlotX() + PlotWith() Then
                Return ChartArea.Right
            ElseIf X < PlotX() - 5 Then
                ' Only a strip within 5 px left of the plot, or exactly on its left or right edge,
                ' counts as the Y axis. Anything further left is the Left pan area.
                Return ChartArea.Left
            Else
                Return ChartArea.YAxis
            End If
        Else
            'Mouse is outside of Y Axis
            If X < PlotX() Then
                Return ChartArea.Left
            ElseIf X > PlotX() + PlotWith() Then
                Return ChartArea.Right
            ElseIf Y < PlotY() Then
                ' High and Low apply only horizontally within the plot. The corners fall into Left
                ' or Right first.
                Return ChartArea.High
            ElseIf Y > PlotY() + PlotHeight() + 1 Then
                Return ChartArea.Low
            Else
                ' The narrow strip between the band's end and 1 px below the plot is the X axis.
                Return ChartArea.XAxis
            End If
        End If
    End Function
    Public Function GetChartArea(ByVal e As MouseEventArgs) As ChartArea
        Return GetChartArea(e.X, e.Y)
    End Function

    ''' <summary>
    ''' Tracks the drag state from the live button state rather than button events. The first move
    ''' with the left button down anchors the zoom box, later moves stretch and redraw it, and a
    ''' move without the button drops it.
    ''' </summary>
    Private Sub RensaTra_ChartViewer_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ChartViewer.MouseMove
        'Deal with Mouse Move (not over Hotspot)
        MouseMoveArgs.e = e
        MouseArea = GetChartArea(e)
        If Control.MouseButtons = Windows.Forms.MouseButtons.Left AndAlso IsNothing(ZoomBox) Then
            ZoomBox = New RensaTraChart_ZoomBox(Me)
            ZoomBox.X1 = e.X
            ZoomBox.Y1 = e.Y
        ElseIf Control.MouseButtons = Windows.Forms.MouseButtons.Left AndAlso Not IsNothing(ZoomBox) Then
            ZoomBox.X2 = e.X
            ZoomBox.Y2 = e.Y
            DrawZoomBox()
        ElseIf Control.MouseButtons <> Windows.Forms.MouseButtons.Left AndAlso Not IsNothing(ZoomBox) Then
            ZoomBox = Nothing
            DrawZoomBox()
        Else
            ' With no drag in progress, the cursor reflects the area: a hand over hotspots, axis
            ' cursors on the axes, pan arrows in the margins and a cross inside the plot.
            If MouseIsOverHotspot() Then
                ChartViewer.Cursor = HPCursor
            ElseIf MouseIsOverXAxis() Then
                ChartViewer.Cursor = XCursor
            ElseIf MouseIsOverYAxis() Then
                ChartViewer.Cursor = YCursor
            ElseIf MouseIsOverLeft() Then
                ChartViewer.Cursor = Cursors.PanWest
            ElseIf MouseIsOverRight() Then
                ChartViewer.Cursor = Cursors.PanEast
            ElseIf MouseIsOverHigh() Then
                ChartViewer.Cursor = Cursors.PanNorth
            ElseIf MouseIsOverLow() Then
                ChartViewer.Cursor = Cursors.PanSouth
            Else
                ChartViewer.Cursor = Cursors.Cross
            End If
        End If
    End Sub
    ''' <summary>
    ''' Left clicks in the margins pan by half the window toward that side. A right click builds a
    ''' context menu that fits the area under the pointer.
    ''' </summary>
    Private Sub RensaTra_ChartViewer_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ChartViewer.MouseDown
        Dim ParentPos As Point
        Dim PopUp As ContextMenu
        MouseDownArgs.e = e
        MouseArea = GetChartArea(e)
        ' Clearing the box makes the next left-drag move start a new box at that point.
        ZoomBox = Nothing
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If MouseIsOverLeft() Then
                PanX(0.5, 0)
            ElseIf MouseIsOverRight() Then
                PanX(0.5, 1)
            ElseIf MouseIsOverHigh() Then
                PanY(0.5, 1)
            ElseIf MouseIsOverLow() Then
                PanY(0.5, 0)
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            PopUp = New ContextMenu
            If MouseIsOverPlot() Then
                PopUp.MenuItems.Add(VMG_MI_ZoomIn)
                PopUp.MenuItems.Add(VMG_MI_ZoomOut)
                PopUp.MenuItems.Add(VMG_MI_ResetZoom)
                PopUp.MenuItems.Add("-")
                PopUp.MenuItems.Add(VMG_MI_SetAxis)
                ' The submenu is emptied first because the same MenuItem objects are added again
                ' on every right-click.
                VMG_MI_SetAxis.MenuItems.Clear()
                VMG_MI_SetAxis.MenuItems.Add(VMG_MI_SetX)
                VMG_MI_SetAxis.MenuItems.Add(VMG_MI_ResetX)
                VMG_MI_SetAxis.MenuItems.Add("-")
                VMG_MI_SetAxis.MenuItems.Add(VMG_MI_SetY)
                VMG_MI_SetAxis.MenuItems.Add(VMG_MI_ResetY)
                PopUp.MenuItems.Add("-")
                PopUp.MenuItems.Add(VMG_MI_EditFilter)
                If (SelStartPos <> 0) OrElse (SelEndPos <> 0) Then
                    PopUp.MenuItems.Add("-")
                    PopUp.MenuItems.Add(VMG_MI_ClearSelection)
                End If
                PopUp.MenuItems.Add("-")
                PopUp.MenuItems.Add(VMG_MI_CopyGraph)
            ElseIf MouseIsOverLeft() Or MouseIsOverYAxis() Then
                PopUp.MenuItems.Add(VMG_MI_SetY)
                PopUp.MenuItems.Add(VMG_MI_ResetY)
            ElseIf MouseIsOverLow() Or MouseIsOverXAxis() Then
                PopUp.MenuItems.Add(VMG_MI_SetX)
                PopUp.MenuItems.Add(VMG_MI_ResetX)
            End If
            ParentPos = New Point
            ParentPos.X = e.X
            ParentPos.Y = e.Y
            PopUp.Show(ChartViewer, ParentPos)
        End If
    End Sub
    ''' <summary>
    ''' Applies a finished left-drag zoom box. Each axis zooms only if the drag exceeds 1/40 of the
    ''' plot size on that axis and the resulting span meets the axis MinRange. For example, with
    ''' PlotWith 400, the drag must be more than 10 px wide.
    ''' </summary>
    Private Sub RensaTra_ChartViewer_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ChartViewer.MouseUp
        MouseUpArgs.e = e
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Corners are clamped into the plot by the ZoomBox setters, so a zero coordinate means
            ' a corner was never set.
            If Not IsNothing(ZoomBox) AndAlso _
            ZoomBox.X1 <> 0 AndAlso ZoomBox.X2 <> 0 AndAlso _
            ZoomBox.Y1 <> 0 AndAlso ZoomBox.Y2 <> 0 Then
                Dim ZoomVal1, ZoomVal2 As Object
                ' Y1 is the upper pixel edge and so gives the higher value, which makes ZoomVal2
                ' the new maximum. Ctrl skips the Y zoom, matching the full-height box drawn in
                ' DrawZoomBox.
                If (Control.ModifierKeys <> Keys.Control) AndAlso (Math.Abs(ZoomBox.Y2 - ZoomBox.Y1) > PlotHeight / 40) Then
                    ZoomVal1 = GetYVal(ZoomBox.Y2)
                    ZoomVal2 = GetYVal(ZoomBox.Y1)
                    If (ZoomVal2 - ZoomVal1) >= Y.MinRange Then
                        Y.MinVal = ZoomVal1
                        Y.MaxVal = ZoomVal2
                    End If
                End If
                If (Math.Abs(ZoomBox.X2 - ZoomBox.X1) > PlotWith / 40) Then
                    ZoomVal1 = GetXVal(ZoomBox.X1)
                    ZoomVal2 = GetXVal(ZoomBox.X2)
                    If (ZoomVal2 - ZoomVal1) >= X.MinRange Then
                        X.MinVal = ZoomVal1
                        X.MaxVal = ZoomVal2
                    End If
                End If
                ZoomBox = Nothing
                DrawChart()
            End If
            ' Runs for every left release, clearing any box still drawn even when no zoom was
            ' applied.
            EraseZoomBox()
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
        End If
    End Sub
    ''' <summary>
    ''' Records the clicked hotspot, resolves it to a hairpin and raises ChartHairpinSelected before
    ''' repainting the marker.
    ''' </summary>
    Private Sub RensaTra_ChartViewer_MouseDownHotSpot(ByVal sender As Object, ByVal e As ChartDirector.WinHotSpotEventArgs) Handles ChartViewer.MouseDownHotSpot
        SelHotspot = e
        SelHP = GetHP(e)
        RaiseEvent ChartHairpinSelected(SelHP)
        DrawMarker()
    End Sub
    Public Event ChartHairpinSelected(ByVal SelHP As RensaTraFile.Hairpin)
    Private Sub ChartViewer_MouseUpHotSpot(ByVal Sender As Object, ByVal e As ChartDirector.WinHotSpotEventArgs) Handles ChartViewer.MouseUpHotSpot
    End Sub

    ''' <summary>
    ''' Returns the visible window to the absolute limits. The caller redraws.
    ''' </summary>
    Public Sub ResetX()
        X.MinVal = X.AbsMin
        X.MaxVal = X.AbsMax
    End Sub
    Public Sub ResetY()
        Y.MinVal = Y.AbsMin
        Y.MaxVal = Y.AbsMax
    End Sub
    Public Sub ResetXY()
        ResetX()
        ResetY()
    End Sub
    Private Sub PanLeft()
        PanX(0.5, 0)
    End Sub
    Private Sub PanRight()
        PanX(0.5, 0)
    End Sub
    ''' <summary>
    ''' Shifts the X window by PanFact of its span. PanDir 0 moves it toward lower positions and 1
    ''' toward higher ones. The span is kept when a limit is hit, so X 1 to 101 panned up with
    ''' AbsMax 120 gives 51 to 151, which is clamped to 20 to 120.
    ''' </summary>
    Private Sub PanX(ByVal PanFact As Double, ByVal PanDir As Byte)
        Dim PanRange, PanLen, MinVal, MaxVal As Integer

        PanRange = Int(X.MaxVal - X.MinVal)
        ' The span and the shift are whole positions, because both are held in Integers.
        PanLen = PanRange * PanFact
        If PanDir = 0 Then PanLen = PanLen * -1 'Pan Negative
        MinVal = X.MinVal + PanLen
        MaxVal = X.MaxVal + PanLen
        If MinVal < X.AbsMin Then
            MinVal = X.AbsMin
            MaxVal = MinVal + PanRange
        End If
        If MaxVal > X.AbsMax Then
            MaxVal = X.AbsMax
            MinVal = MaxVal - PanRange
        End If
        X.MinVal = MinVal
        X.MaxVal = MaxVal
        DrawChart()
    End Sub
    ''' <summary>
    ''' Same as PanX for scores. PanDir 1 moves up and 0 moves down, and the shift is rounded to two
    ''' decimals before the ends are stored as Integers. For example, Y 0 to 100 panned up with
    ''' AbsMax 100 gives 50 to 150, which is clamped to 50 to 100.
    ''' </summary>
    Private Sub PanY(ByVal PanFact As Double, ByVal PanDir As Byte)
        Dim PanRange, PanLen As Double
        Dim MinVal, MaxVal As Integer


        PanRange = Y.MaxVal - Y.MinVal
        PanLen = Math.Round(PanRange * PanFact, 2)
        If PanDir = 0 Then PanLen = PanLen * -1 'Pan Negative
        MinVal = Y.MinVal + PanLen
        MaxVal = Y.MaxVal + PanLen
        If MinVal < Y.AbsMin Then
            MinVal = Y.AbsMin
            MaxVal = MinVal + PanRange
        End If
        If MaxVal > Y.AbsMax Then
            MaxVal = Y.AbsMax
            MinVal = MaxVal - PanRange
        End If
        Y.MinVal = MinVal
        Y.MaxVal = MaxVal
        DrawChart()
    End Sub

    ''' <summary>
    ''' Zooms both axes about one centre and draws only once at the end.
    ''' </summary>
    Public Sub ZoomXY(ByVal ZoomFact As Double, Optional ByVal CenterX As Double = Nothing, Optional ByVal CenterY As Double = Nothing, Optional ByVal ReDraw As Boolean = True)
        ZoomX(ZoomFact, CenterX, False)
        ZoomY(ZoomFact, CenterY, False)
        If ReDraw Then DrawChart()
    End Sub
    ''' <summary>
    ''' Scales the X span by ZoomFact around CenterX: 0.5 halves it, 2 doubles it, and 1 recentres
    ''' without changing it. A span below MinRange leaves the axis unchanged. The current span is
    ''' read from My_Chart, so a chart must already have been drawn.
    ''' </summary>
    Public Sub ZoomX(ByVal ZoomFact As Double, Optional ByVal CenterX As Double = Nothing, Optional ByVal ReDraw As Boolean = True)
        Dim NewRange, CurRange As Double
        Dim MinVal, MaxVal As Double

        CurRange = My_Chart.xAxis.getMaxValue - My_Chart.xAxis.getMinValue
        ' An omitted Double is 0, so a centre of exactly 0 is treated as omitted and the middle of
        ' the window is used.
        If CenterX = Nothing Then CenterX = X.MinVal + (CurRange / 2)
        NewRange = CurRange * ZoomFact
        If NewRange < X.MinRange Then Exit Sub
        ' With X at 1 to 100 and a centre of 50, factor 0.5 gives a span of 49.5 and a half of
        ' Int(24.75) = 24, so the window becomes 26 to 74.
        MinVal = CenterX - Int(NewRange / 2)
        MaxVal = CenterX + Int(NewRange / 2)
        If MinVal < X.AbsMin Then
            MinVal = X.AbsMin
            MaxVal = MinVal + Int(NewRange)
        End If
        ' Factor 2 from 1 to 100 gives a span of 198 and a window of 1 to 199 after the low clamp.
        ' The high clamp then gives 100 and −98, and the final check puts the minimum back at 1.
        If MaxVal > X.AbsMax Then
            MaxVal = X.AbsMax
            MinVal = MaxVal - Int(NewRange)
            If MinVal < X.AbsMin Then MinVal = X.AbsMin
        End If
        X.MinVal = MinVal
        X.MaxVal = MaxVal
        If ReDraw Then DrawChart()
    End Sub
    ''' <summary>
    ''' Same algorithm as ZoomX for scores. The default centre is the middle of the drawn Y axis.
    ''' </summary>
    Private Sub ZoomY(ByVal ZoomFact As Double, Optional ByVal CenterY As Double = Nothing, Optional ByVal ReDraw As Boolean = True)
        Dim NewRange, CurRange As Double
        Dim MinVal, MaxVal As Double

        CurRange = My_Chart.yAxis.getMaxValue - My_Chart.yAxis.getMinValue
        If CenterY = Nothing Then CenterY = My_Chart.yAxis.getMinValue + (CurRange / 2)
        NewRange = CurRange * ZoomFact
        If NewRange < Y.MinRange Then Exit Sub
        MinVal = CenterY - Int(NewRange / 2)
        MaxVal = CenterY + Int(NewRange / 2)
        If MinVal < Y.AbsMin Then
            MinVal = Y.AbsMin
            MaxVal = MinVal + Int(NewRange)
        End If
        If MaxVal > Y.AbsMax Then
            MaxVal = Y.AbsMax
            MinVal = MaxVal - Int(NewRange)
            If MinVal < Y.AbsMin Then MinVal = Y.AbsMin
        End If
        Y.MinVal = MinVal
        Y.MaxVal = MaxVal
        If ReDraw Then DrawChart()
    End Sub

    ''' <summary>
    ''' The wheel zooms about the selected hairpin and does nothing when none is selected. If the
    ''' hairpin is off-screen, the first wheel step only recentres the window on it.
    ''' </summary>
    Private Sub ChartViewer_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ChartViewer.MouseWheel
        Dim ZoomFact As Double
        If IsNothing(SelHP) Then Exit Sub
        If Not SelHPVisible() Then
            'Zoom to
            ZoomFact = 1
        ElseIf e.Delta < 0 Then
            'Zoom In (mouse wheel down)
            ZoomFact = 0.5
        ElseIf e.Delta > 0 Then
            'Zoom Out (mouse wheel up)
            ZoomFact = 2
        Else
            Exit Sub
        End If
        ' Ctrl limits the wheel zoom to X, as it does for the menu zoom.
        If Control.ModifierKeys <> Keys.Control Then
            ZoomXY(ZoomFact, SelHP.ApexPosAbs, SelHP.RefScore)
        Else
            ZoomX(ZoomFact, SelHP.ApexPosAbs)
        End If
    End Sub

    Private Sub ChartViewer_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChartViewer.MouseEnter
        ' Gives the viewer focus when the pointer enters it, so that it receives mouse wheel
        ' events.
        ChartViewer.Focus()
    End Sub

    ''' <summary>
    ''' Opens Form_SetAxis on the given axis at the last mouse-down coordinates and redraws only if
    ''' the dialog returns OK.
    ''' </summary>
    Public Sub SetAxisMinMax(ByVal SetAxis As RensaTraChart_Axis, ByVal Location As Point)
        Dim myForm As Form_SetAxis
        myForm = New Form_SetAxis(SetAxis, True, False)
        If Not IsNothing(Location) Then
            myForm.StartPosition = FormStartPosition.Manual
            myForm.Location = New Point(MouseDownArgs.e.X, MouseDownArgs.e.Y)
        End If
        If myForm.ShowDialog = Windows.Forms.DialogResult.OK Then
            DrawChart()
        End If
    End Sub
    Private Sub ChartViewer_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChartViewer.DoubleClick
        Dim NewPos As Point
        ' Uses the area stored by the preceding mouse events to decide which axis dialog to open.
        If MouseIsOverXAxis() OrElse MouseIsOverYAxis() Then
            NewPos = New Point(MouseDownArgs.e.X, MouseDownArgs.e.Y)
            If MouseIsOverXAxis() Then
                SetAxisMinMax(X, NewPos)
            ElseIf MouseIsOverYAxis() Then
                SetAxisMinMax(Y, NewPos)
            End If
        End If
    End Sub
    Private Sub VMG_MI_ResetX_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VMG_MI_ResetX.Click
        ResetX()
        DrawChart()
    End Sub
    Private Sub VMG_MI_ResetY_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VMG_MI_ResetY.Click
        ResetY()
        DrawChart()
    End Sub
    ''' <summary>
    ''' The dialog is placed at the coordinates of the right-click that opened the menu.
    ''' </summary>
    Private Sub VMG_MI_SetX_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VMG_MI_SetX.Click
        Dim NewPos As New Point(MouseDownArgs.e.X, MouseDownArgs.e.Y)
        SetAxisMinMax(X, NewPos)
    End Sub
    Private Sub VMG_MI_SetY_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VMG_MI_SetY.Click
        Dim NewPos As New Point(MouseDownArgs.e.X, MouseDownArgs.e.Y)
        SetAxisMinMax(Y, NewPos)
    End Sub
    Private Sub VMG_MI_ClearSelection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VMG_MI_ClearSelection.Click
        ResetSelection()
        DrawChart()
    End Sub


    'Class Definitions
    Public Class ChartMouseArgs
        ''' <summary>
        ''' Snapshot of one mouse event in three frames: chart-image pixels, plot-relative pixels
        ''' and axis values. The parent chart is needed for the conversion.
        ''' </summary>
        Private e_Val As MouseEventArgs
        Public Chart As New ChartSpecArgs
        Public Plot As New PlotSpecArgs
        Private MyParent As RENSATRA_Chart

        Public Property e() As MouseEventArgs
            Get
                Return e_Val
            End Get
            Set(ByVal value As MouseEventArgs)
                ' Setting e converts it at once, using the parent's current My_Chart axes. A later
                ' zoom therefore does not update values that were already stored.
                e_Val = value
                Chart.X = e_Val.X
                Chart.Y = e_Val.Y
                Plot.X = e_Val.X - MyParent.PlotX
                Plot.Y = e_Val.Y - MyParent.PlotY
                Plot.XValue = MyParent.GetXVal(e_Val.X)
                Plot.YValue = MyParent.GetYVal(e_Val.Y)
            End Set
        End Property
        ''' <summary>
        ''' X and Y are offsets from the plot's top-left corner, so they are negative in the
        ''' margins.
        ''' </summary>
        Public Function X() As Integer
            Return Plot.X
        End Function
        Public Function Y() As Integer
            Return Plot.Y
        End Function
        Public Function XVal() As Double
            Return Plot.XValue
        End Function
        Public Function YVal() As Double
            Return Plot.YValue
        End Function


        Public Sub New(ByVal Parent As RENSATRA_Chart)
            MyParent = Parent
        End Sub

        ''' <summary>
        ''' Pixel position relative to the whole chart image.
        ''' </summary>
        Public Class ChartSpecArgs
            Public X, Y As Integer
        End Class

        Public Class PlotSpecArgs
            Public X, Y As Integer
            Public XValue, YValue As Double
        End Class

    End Class
    ''' <summary>
    ''' One axis window: MinVal and MaxVal are the visible range, limited by AbsMin and AbsMax, with
    ''' the title and font passed to ChartDirector.
    ''' </summary>
    Public Class RensaTraChart_Axis
        Public Name As String
        ''' <summary>
        ''' Smallest span that a zoom may produce. Zoom requests below it are ignored.
        ''' </summary>
        Public MinRange As Double
        Public AbsMax, AbsMin As Integer
        Public MaxVal, MinVal As Integer
        Public Title, Font As String
        Public FontSize, AxisWith As Integer
        Public Function Range() As Integer
            Return MaxVal - MinVal
        End Function
        ''' <summary>
        ''' Builds tick label values for the visible range, aiming for at most ten ticks at steps of
        ''' 1, 5, 10, 50 and so on. For example, 1 to 100 gives 10, 20 up to 100, and 0 to 100 also
        ''' adds the 0 label.
        ''' </summary>
        Public Function Ticks() As String()
            Dim MinVal, MaxVal, StepVal, ZoomExp As Integer
            Dim TickVal, FirstTick, LastTick, secStep, Exp As Integer
            Dim TickCount, End_Div As Double
            Dim myString As String

            MinVal = Me.MinVal
            MaxVal = Me.MaxVal

            'Calc StepVal for MinVal (long range, small step)
            ZoomExp = MaxVal - MinVal
            StepVal = 1
            ' Tries step sizes of StepVal and 5×StepVal, multiplying StepVal by 10 until a step
            ' yields 10 or fewer ticks. For 1 to 100, steps 1 and 5 give 100 and 20 ticks, and
            ' step 10 gives 10 and is kept.
            Do
                For Exp = 1 To 5 Step 4
                    secStep = StepVal * Exp
                    TickCount = Int((MaxVal - MinVal + 1) / secStep)
                    If TickCount <= 10 Then Exit Do
                Next
                StepVal = StepVal * 10
            Loop

            'Get First Tick Value
            End_Div = MinVal / secStep
            ' Int rounds down, so the fractional part is never negative and the first tick is the
            ' next multiple of the step above MinVal. A MinVal of 1 with a step of 10 gives 10.
            If End_Div - Int(End_Div) >= 0 Then
                End_Div = Int(End_Div) + 1
            Else
                End_Div = Int(End_Div)
            End If
            FirstTick = End_Div * secStep
            LastTick = FirstTick + ((TickCount - 1) * secStep)

            ' MinVal gets its own label only if the first tick is at least a tenth of the span
            ' away from it. Starting at 1, the first tick of 10 is 9 away, below 9.9, so no label
            ' is added. Starting at 0, the gap of 10 meets 10, so 0 is labelled.
            TickVal = FirstTick
            'Put First TickVal if Space amount for first tick is <> to Interval
            If TickVal <> MinVal AndAlso TickVal - MinVal >= ZoomExp / 10 Then myString = MinVal
            Do
                If myString <> "" Then myString = myString & ","
                myString = myString & TickVal
                ' MaxVal gets its own label under the same tenth-of-span rule when the last
                ' regular tick stops short of it.
                If TickVal + secStep > MaxVal Then
                    If (TickVal <> MaxVal) AndAlso (MaxVal - TickVal >= ZoomExp / 10) Then
                        myString = myString & "," & MaxVal
                    End If
                    Exit Do
                End If
                TickVal = TickVal + secStep
            Loop

            ' The labels are built as one comma-joined string and then split into the array.
            Ticks = Split(myString, ",")
        End Function
    End Class
    ''' <summary>
    ''' Regions returned by GetChartArea. Plot is the data area, the axis values are the thin strips
    ''' beside the plot edges, and the rest are the margins used for panning.
    ''' </summary>
    Public Enum ChartArea
        Plot
        YAxis
        XAxis
        Left
        Right
        High
        Low
    End Enum

    ''' <summary>
    ''' Fixed set of hairpin series, each with its own legend name, ChartDirector symbol number,
    ''' size and colours.
    ''' </summary>
    Public Class SeriesCollection
        Public Forward As New RensaTraChart_Series
        Public Reverse As New RensaTraChart_Series
        Public Forward_Reps As New RensaTraChart_Series
        Public Reverse_Reps As New RensaTraChart_Series
        Public Forward_Subs As New RensaTraChart_Series
        Public Reverse_Subs As New RensaTraChart_Series
        Public Forward_List As New RensaTraChart_Series
        Public Reverse_List As New RensaTraChart_Series
        Public SelectedFamily As New RensaTraChart_Series

        Public Sub New()
            Forward.Name = "Forw"
            Forward.Symbol = 3
            Forward.SymbolSize = 7
            Forward.FillColor = Color.Blue
            Forward.EdgeColor = Color.DarkBlue

            Reverse.Name = "Rev"
            Reverse.Symbol = 2
            Reverse.SymbolSize = 7
            Reverse.FillColor = Color.Green
            Reverse.EdgeColor = Color.DarkGreen

            Forward_Reps.Name = "Forw_Reps"
            Forward_Reps.Symbol = 3
            Forward_Reps.SymbolSize = 7
            ' Nothing gives Color.Empty as the fill colour.
            Forward_Reps.FillColor = Nothing
            Forward_Reps.EdgeColor = Color.Blue

            Reverse_Reps.Name = "Rev_Reps"
            Reverse_Reps.Symbol = 2
            Reverse_Reps.SymbolSize = 7
            Reverse_Reps.FillColor = Nothing
            Reverse_Reps.EdgeColor = Color.Green

            Forward_Subs.Name = "Forw_Subs"
            Forward_Subs.Symbol = 3
            Forward_Subs.SymbolSize = 6
            Forward_Subs.FillColor = Color.White
            Forward_Subs.EdgeColor = Color.Blue

            Reverse_Subs.Name = "Rev_Subs"
            Reverse_Subs.Symbol = 2
            Reverse_Subs.SymbolSize = 6
            Reverse_Subs.FillColor = Color.White
            Reverse_Subs.EdgeColor = Color.Green

            Forward_List.Name = "ForwList"
            Forward_List.Symbol = 3
            Forward_List.SymbolSize = 7
            Forward_List.FillColor = Color.White
            Forward_List.EdgeColor = Color.Red

            Reverse_List.Name = "RevList"
            Reverse_List.Symbol = 2
            Reverse_List.SymbolSize = 7
            Reverse_List.FillColor = Color.Red
            Reverse_List.EdgeColor = Color.Black

            SelectedFamily.Name = "SelFamily"
            SelectedFamily.Symbol = 7
            SelectedFamily.SymbolSize = 6
            SelectedFamily.FillColor = Nothing
            SelectedFamily.EdgeColor = Color.Red
        End Sub

        ''' <summary>
        ''' The order sets the draw order in DrawChart and with it the order of ChartHairpins.
        ''' </summary>
        Public Function AllSeries() As RensaTraChart_Series()
            Dim tempSeries(8) As RensaTraChart_Series
            tempSeries(0) = Forward_List
            tempSeries(1) = Reverse_List
            tempSeries(2) = SelectedFamily
            tempSeries(3) = Forward
            tempSeries(4) = Reverse
            tempSeries(5) = Forward_Reps
            tempSeries(6) = Reverse_Reps
            tempSeries(7) = Forward_Subs
            tempSeries(8) = Reverse_Subs
            Return tempSeries
        End Function
    End Class
    ''' <summary>
    ''' One scatter series: its hairpins plus lazily built X, Y and label arrays and an index of
    ''' apex positions used by FindHP.
    ''' </summary>
    Public Class RensaTraChart_Series
        Public Name As String
        Public Symbol As Integer = 2
        Public SymbolSize As Integer = 7
        Public FillColor As Color = Color.Black
        Public EdgeColor As Color = Color.Black
        Private dataX_Val As Double()
        Private dataY_Val As Double()
        Private Labels_Val As String()
        Public info As Double()
        Public Hairpins As RensaTraFile.Hairpin()
        Public HPIndexArr As Double()
        ''' <summary>
        ''' Y category for GetYVal. It is set by the chart's YCat property, which also recomputes
        ''' the Y array.
        ''' </summary>
        Public YCat As Single

        ''' <summary>
        ''' Clears the cached arrays and the hairpins. Labels are kept until the getter finds them
        ''' empty.
        ''' </summary>
        Public Sub ResetData()
            dataX_Val = Nothing
            dataY_Val = Nothing
            Hairpins = Nothing
            HPIndexArr = Nothing
        End Sub

        Public Function HairpinCount() As Int32
            If IsNothing(Hairpins) Then
                Return 0
            Else
                Return UBound(Hairpins) + 1
            End If
        End Function
        ''' <summary>
        ''' HairpinCount is read before the resize and again after it. An empty series grows to one
        ''' slot at index 0, and a series of n grows to n + 1 and fills index n.
        ''' </summary>
        Public Sub AddHairpin(ByVal AddHP As RensaTraFile.Hairpin)
            ReDim Preserve Hairpins(HairpinCount)
            Hairpins(HairpinCount - 1) = AddHP
        End Sub

        ''' <summary>
        ''' Returns Nothing when YCat is none of 0, 1 or 2.
        ''' </summary>
        Public Function GetYVal(ByVal hp As RensaTraFile.Hairpin)
            If YCat = 0 Then  'Score
                Return hp.BasScore
            ElseIf YCat = 1 Then  'RefScore
                Return hp.RefScore
            ElseIf YCat = 2 Then  'Legend Index
                If Not IsNothing(hp.ArrayHits) Then
                    Return hp.RefScore
                Else
                    Return 0
                End If
            End If
        End Function

        ''' <summary>
        ''' Finds the hairpin at a given apex position whose Y value under the current YCat matches
        ''' Y_value to three decimals. When several share the position, the Y value picks among
        ''' them, and Nothing is returned when none match.
        ''' </summary>
        Public Function FindHP(ByVal X_value As Double, ByVal Y_value As Double) As RensaTraFile.Hairpin
            Dim HPIndex As Integer
            Dim RoundY, HPY As Double
            If IsNothing(HPIndexArr) Then
                If IsNothing(Hairpins) Then Return Nothing Else MakeHPIndex()
            Else
                If IsNothing(Hairpins) Then HPIndexArr = Nothing : Return Nothing
                ' The index is rebuilt only when the hairpin count differs from the index length,
                ' so a change of hairpins at the same count needs ResetData or MakeHPIndex.
                If UBound(Hairpins) <> UBound(HPIndexArr) Then MakeHPIndex()
            End If
            ' Each match is found with IndexOf, and the search resumes just after it, so every
            ' hairpin at that position is tried in order.
            HPIndex = Array.IndexOf(HPIndexArr, X_value, 0)
            RoundY = Math.Round(Y_value, 3)
            While HPIndex >= 0
                HPY = Math.Round(GetYVal(Hairpins(HPIndex)), 3)
                If HPY = RoundY Then
                    Return Hairpins(HPIndex)
                End If
                HPIndex = Array.IndexOf(HPIndexArr, X_value, HPIndex + 1)
            End While
        End Function

        ''' <summary>
        ''' Parallel array of apex positions, one per hairpin, searched by FindHP.
        ''' </summary>
        Public Sub MakeHPIndex()
            Dim i As Integer
            ReDim HPIndexArr(UBound(Hairpins))
            For i = 0 To UBound(Hairpins)
                HPIndexArr(i) = Hairpins(i).ApexPosAbs
            Next
        End Sub

        ''' <summary>
        ''' Filled on first read from the hairpins and cached until it is reset or set directly.
        ''' </summary>
        Public Property dataX() As Double()
            Get
                If IsNothing(dataX_Val) Then Set_XVals()
                Return dataX_Val
            End Get
            Set(ByVal value As Double())
                dataX_Val = value
            End Set
        End Property
        Public Property dataY() As Double()
            Get
                If IsNothing(dataY_Val) Then Set_YVals()
                Return dataY_Val
            End Get
            Set(ByVal value As Double())
                dataY_Val = value
            End Set
        End Property
        Public Property Labels() As String()
            Get
                If IsNothing(Labels_Val) Then Set_LabelVals()
                Return Labels_Val
            End Get
            Set(ByVal value As String())
                Labels_Val = value
            End Set
        End Property

        Public Sub Set_XVals()
            Dim i As Integer
            If IsNothing(Hairpins) Then dataX_Val = Nothing : Exit Sub
            ReDim dataX_Val(UBound(Hairpins))
            For i = 0 To UBound(Hairpins)
                dataX_Val(i) = Hairpins(i).ApexPosAbs
            Next
        End Sub
        ''' <summary>
        ''' Uses GetYVal, so the values follow the series' current YCat.
        ''' </summary>
        Public Sub Set_YVals()
            Dim i As Integer
            If IsNothing(Hairpins) Then dataY_Val = Nothing : Exit Sub
            ReDim dataY_Val(UBound(Hairpins))
            For i = 0 To UBound(Hairpins)
                dataY_Val(i) = GetYVal(Hairpins(i))
            Next
        End Sub
        Public Sub Set_LabelVals()
            Dim i As Integer
            If IsNothing(Hairpins) Then Labels_Val = Nothing : Exit Sub
            ReDim Labels_Val(UBound(Hairpins))
            For i = 0 To UBound(Hairpins)
                Labels_Val(i) = Hairpins(i).Name
            Next
        End Sub
        ''' <summary>
        ''' Refreshes all three cached arrays from the current hairpins.
        ''' </summary>
        Public Function Set_Vals()
            Set_XVals()
            Set_YVals()
            Set_LabelVals()
        End Function

    End Class
    ''' <summary>
    ''' Drag rectangle in chart-image pixels. Each corner is clamped into the plot area when set,
    ''' and the getters sort the pairs, so X1 and Y1 are always the top-left and X2 and Y2 the
    ''' bottom-right, whichever way the user drags.
    ''' </summary>
    Public Class RensaTraChart_ZoomBox
        Public MyParent As RENSATRA_Chart
        Private X1_Val, X2_Val, Y1_Val, Y2_Val As Integer
        ''' <summary>
        ''' Clamps to the plot's horizontal span, so a drag that leaves the plot stops at its edge.
        ''' </summary>
        Public Function CheckX(ByVal XVal As Integer) As Integer
            If XVal < MyParent.LeftMarg Then
                Return MyParent.LeftMarg
            ElseIf XVal > MyParent.LeftMarg + MyParent.PlotWith Then
                Return MyParent.LeftMarg + MyParent.PlotWith
            Else
                Return XVal
            End If
        End Function
        Public Function CheckY(ByVal YVal As Integer) As Integer
            If YVal < MyParent.TopMarg Then
                Return MyParent.TopMarg
            ElseIf YVal > MyParent.TopMarg + MyParent.PlotHeight Then
                Return MyParent.TopMarg + MyParent.PlotHeight
            Else
                Return YVal
            End If
        End Function
        ''' <summary>
        ''' With stored X1 of 300 and X2 of 120, X1 reads 120 and X2 reads 300.
        ''' </summary>
        Public Property X1() As Integer
            Get
                If X1_Val <= X2_Val Then Return X1_Val Else Return X2_Val
            End Get
            Set(ByVal value As Integer)
                X1_Val = CheckX(value)
            End Set
        End Property
        Public Property X2() As Integer
            Get
                If X2_Val >= X1_Val Then Return X2_Val Else Return X1_Val
            End Get
            Set(ByVal value As Integer)
                X2_Val = CheckX(value)
            End Set
        End Property
        Public Property Y1() As Integer
            Get
                If Y1_Val <= Y2_Val Then Return Y1_Val Else Return Y2_Val
            End Get
            Set(ByVal value As Integer)
                Y1_Val = CheckY(value)
            End Set
        End Property
        Public Property Y2() As Integer
            Get
                If Y2_Val >= Y1_Val Then Return Y2_Val Else Return Y1_Val
            End Get
            Set(ByVal value As Integer)
                Y2_Val = CheckY(value)
            End Set
        End Property
        Public Function X() As Integer
            If X1_Val <= X2_Val Then Return X1_Val Else Return X2_Val
        End Function
        Public Function Y() As Integer
            If Y1_Val <= Y2_Val Then Return Y1_Val Else Return Y2_Val
        End Function
        ''' <summary>
        ''' Inclusive pixel count, so identical corners give a width of 1 and 120 to 300 gives 181.
        ''' </summary>
        Public Function Width() As Integer
            Return Math.Abs(X2_Val - X1_Val) + 1
        End Function
        Public Function Height() As Integer
            Return Math.Abs(Y2_Val - Y1_Val) + 1
        End Function

        Public Sub New(ByVal Parent As RENSATRA_Chart)
            MyParent = Parent
        End Sub

    End Class


    ''' <summary>
    ''' One-point series that holds a marker position and its symbol style, returned as
    ''' single-element data arrays.
    ''' </summary>
    Public Class RensaTraChart_Marker
        Public Name As String = "Marker"
        Public Symbol As Integer = 2
        Public SymbolSize As Integer = 8
        Public FillColor As Color = Color.Red
        Public EdgeColor As Color = Color.Red
        ''' <summary>
        ''' −1000 lies outside the default X window of 1 to 100 and Y window of 0 to 100.
        ''' </summary>
        Public X As Double = -1000
        Public Y As Double = -1000
        Public Function dataX() As Double()
            Dim tempData(0) As Double
            tempData(0) = X
            Return tempData
        End Function
        Public Function dataY() As Double()
            Dim tempData(0) As Double
            tempData(0) = Y
            Return tempData
        End Function
    End Class

End Class
