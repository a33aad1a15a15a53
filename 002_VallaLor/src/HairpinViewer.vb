''' <summary>
''' Shows the secondary structure of the selected hairpin as a picture inside a chart container box,
''' drawn with GDI+. Setting SelHP or TrimSize asks RNAFolder (in RNAplot mode) for layout
''' coordinates and base-pair lists, caches them in PS_Coordinates and PS_Pairs, then renders them.
''' With AutoDraw off, or before the container has a size, the cache is cleared and the drawing
''' waits for a double-click. Resizing redraws from the cache without folding again, and a
''' right-click offers copying the picture.
''' </summary>
Public Class HairpinViewer
    Friend WithEvents Container As ChartContainerBox
    Friend WithEvents ImageBox As PictureBox
    ''' <summary>
    ''' When False, changing SelHP or TrimSize only clears the image and cached arrays; a
    ''' double-click then folds and draws on demand.
    ''' </summary>
    Public AutoDraw As Boolean = True
    Private TrimSize_Val As Integer
    Private SelHP_Val As RensaTraFile.Hairpin
    'Track Event for Click
    Public Event Click(ByVal sender As Object, ByVal e As System.EventArgs)
    'Track Event for Double Click
    Public Event DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Coordinates use row 0 for X and row 1 for Y, with one column per nucleotide; pairs use rows
    ''' 0 and 1 for the 1-based positions of the two partners. DrawStructure draws nothing unless
    ''' both are set.
    ''' </summary>
    Public PS_Coordinates As Object(,), PS_Pairs As Object(,)
    Public RNAFolder As RNAFolderClass
    Friend WithEvents HPI_MI_CopyImage As New MenuItem("Copy Picture")
    Private HPI_ImageMenu As New ContextMenu
    Private Sub HPI_MI_CopyImage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HPI_MI_CopyImage.Click
        ' Passing True keeps the picture on the clipboard after the application exits.
        Clipboard.SetDataObject(ImageBox.Image, True)
    End Sub
    Public Sub New(ByVal ContBox As ChartContainerBox, ByVal ImBox As PictureBox, Optional ByVal RNAFold As RNAFolderClass = Nothing)
        Container = ContBox
        ImageBox = ImBox
        ' Without a supplied folder, a fresh one built with an empty string is used, so RNAFolder
        ' is never Nothing.
        If IsNothing(RNAFold) Then
            RNAFold = New RNAFolderClass("")
        End If
        RNAFolder = RNAFold
        ' Set on whichever folder is used, including one the caller passes in.
        RNAFolder.SavePostScript = True
    End Sub
    Public Sub Reset()
        ' The setters may skip their clearing when the value is unchanged, so the explicit resets
        ' below make sure the cache and image are always cleared.
        SelHP = Nothing
        TrimSize = 0
        PS_Coordinates = Nothing
        PS_Pairs = Nothing
        ImageBox.Image = Nothing
    End Sub
    Public Property SelHP() As RensaTraFile.Hairpin
        Get
            Return SelHP_Val
        End Get
        Set(ByVal value As RensaTraFile.Hairpin)
            ' This compares references, so assigning the same hairpin object again does not
            ' redraw, even if its data changed.
            If Not SelHP_Val Is value Then
                SelHP_Val = value
                ' The fold runs only when the container has a real size; a zero-sized container
                ' takes the clearing branch instead.
                If AutoDraw AndAlso Container.Width > 0 AndAlso Container.Height > 0 Then
                    GetHPStructure()
                    DrawStructure()
                Else
                    ImageBox.Image = Nothing
                    PS_Coordinates = Nothing
                    PS_Pairs = Nothing
                End If
            End If
        End Set
    End Property
    Public Property TrimSize() As Integer
        Get
            Return TrimSize_Val
        End Get
        Set(ByVal value As Integer)
            ' Negative trims are clamped to 0, which means the full hairpin.
            If value < 0 Then
                value = 0
            End If
            If value <> TrimSize_Val Then
                TrimSize_Val = value
                If AutoDraw AndAlso Not IsNothing(SelHP) Then
                    GetHPStructure()
                    DrawStructure()
                Else
                    ImageBox.Image = Nothing
                    PS_Coordinates = Nothing
                    PS_Pairs = Nothing
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' The picture box keeps a 5-pixel margin on each side, 10 pixels at the top and 5 at the
    ''' bottom. It is redrawn from the cached arrays without folding again.
    ''' </summary>
    Private Sub Container_DoneResizing() Handles Container.DoneResizing
        ImageBox.Left = 5
        ImageBox.Top = 10
        ImageBox.Width = Container.Width - 10
        ImageBox.Height = Container.Height - 15
        If Not IsNothing(PS_Coordinates) AndAlso Not IsNothing(PS_Pairs) Then
            DrawStructure()
        End If
    End Sub

    Public Sub GetHPStructure()
        If IsNothing(SelHP) Then
            Exit Sub
        End If
        ' Clearing the entries first makes Entries(0), read below, the entry added by this call.
        RNAFolder.Entries = Nothing
        Dim FoldStr, Seq As String
        ' TrimFoldStr returns the trimmed fold string, a 1-based start and a length. Mid cuts the
        ' matching stretch of the sequence; for example, start 3 and length 20 keep characters 3
        ' to 22, so the sequence and fold string stay the same length.
        If TrimSize > 0 Then
            Dim HPStr = SelHP.TrimFoldStr(TrimSize)
            FoldStr = HPStr(0)
            Dim HPStart As Integer = HPStr(1)
            Dim HPLen As Integer = HPStr(2)
            Seq = Mid(SelHP.Sequence(False), HPStart, HPLen)
        Else
            Seq = SelHP.Sequence(False)
            FoldStr = SelHP.FoldString
        End If

        RNAFolder.AddEntry(Seq, FoldStr)
        RNAFolder.FoldModule = RNAFoldModule.RNAplot
        RNAFolder.Analyze()
        PS_Coordinates = RNAFolder.Entries(0).PS_Coordinates
        PS_Pairs = RNAFolder.Entries(0).PS_Pairs
    End Sub
    Public Sub DrawStructure()
        ' Any missing input or a zero-sized box blanks the image instead of drawing.
        If IsNothing(SelHP) OrElse IsNothing(PS_Coordinates) OrElse IsNothing(PS_Pairs) Then
            ImageBox.Image = Nothing
            Exit Sub
        End If
        If ImageBox.Width = 0 OrElse ImageBox.Height = 0 Then
            ImageBox.Image = Nothing
            Exit Sub
        End If
        ' A new bitmap is made at the box's current size for each draw.
        Dim ImBitmap As New System.Drawing.Bitmap(ImageBox.Width, ImageBox.Height)
        Dim Drawn As System.Drawing.Bitmap = DrawStructure(PS_Coordinates, PS_Pairs, ImBitmap)
        ' If drawing failed, the unused bitmap is freed here and the box is set to Nothing.
        If IsNothing(Drawn) Then ImBitmap.Dispose()
        Dim OldImage As System.Drawing.Image = ImageBox.Image
        ImageBox.Image = Drawn
        ' The old image is disposed only after the swap, so the box never shows a disposed bitmap.
        If Not IsNothing(OldImage) AndAlso OldImage IsNot Drawn Then OldImage.Dispose()
    End Sub
    Private Sub ImageBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImageBox.Click
        RaiseEvent Click(Me, e)
    End Sub
    Private Sub ImageBox_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImageBox.DoubleClick
        RaiseEvent DoubleClick(Me, e)
        ' The event is raised before folding, and the structure is computed only if it is not
        ' cached yet. This is how a hairpin left undrawn by AutoDraw gets shown.
        If IsNothing(PS_Coordinates) Or IsNothing(PS_Pairs) Then
            GetHPStructure()
        End If
        DrawStructure()
    End Sub
    Private Function DrawStructure(ByVal CoordArr As Object, ByVal PairArr As Object, ByVal Canvas As System.Drawing.Bitmap, Optional ByVal HighNucs() As Object = Nothing, Optional ByVal ScoreHighlights As Boolean = True) As System.Drawing.Bitmap

        Dim ImBitmap As System.Drawing.Bitmap = Canvas
        Dim H As Integer = ImBitmap.Height
        Dim W As Integer = ImBitmap.Width
        If H = 0 OrElse W = 0 Then Return Nothing
        If IsNothing(CoordArr) Or IsNothing(PairArr) Then Return Nothing
        Dim G As System.Drawing.Graphics = Nothing
        Dim BpPen As System.Drawing.Pen = Nothing
        Dim PairPen As System.Drawing.Pen = Nothing
        Dim HighBrush As System.Drawing.SolidBrush = Nothing
        Dim WhiteBrush As System.Drawing.SolidBrush = Nothing

        Try


            ' Despite the names, after this loop Xmin and Ymin hold the largest X and Y, and Xmax
            ' and Ymax hold the smallest.
            Dim Xmin As Integer = CoordArr(0, 0)
            Dim Xmax As Integer = CoordArr(0, 0)
            Dim Ymin As Integer = CoordArr(1, 1)
            Dim Ymax As Integer = CoordArr(1, 1)
            For I As Integer = 0 To UBound(CoordArr, 2)
                If CoordArr(0, I) > Xmin Then Xmin = CoordArr(0, I)
                If CoordArr(0, I) < Xmax Then Xmax = CoordArr(0, I)
                If CoordArr(1, I) > Ymin Then Ymin = CoordArr(1, I)
                If CoordArr(1, I) < Ymax Then Ymax = CoordArr(1, I)
            Next
            Dim Xr As Integer = Xmin - Xmax
            Dim Yr As Integer = Ymin - Ymax
            Dim Xarea As Single = (ImBitmap.Width - 10) / Xr
            Dim Yarea As Single = (ImBitmap.Height - 10) / Yr
            Dim Zoom As Single, H0, W0 As Integer
            ' The smaller scale lets the whole structure fit both ways. For example, on a 210x110
            ' canvas with an X range of 100 and a Y range of 20, Xarea is 2 and Yarea is 5, so
            ' Zoom is 2.
            If Xarea <= Yarea Then
                Zoom = Xarea
            ElseIf Xarea > Yarea Then
                Zoom = Yarea
            End If
            ' The space left over on each axis is split evenly to center the picture. In the
            ' example above, W0 = (200-200)/2 = 0 and H0 = (100-40)/2 = 30.
            W0 = (ImBitmap.Width - 10 - Xr * Zoom) / 2
            H0 = (ImBitmap.Height - 10 - Yr * Zoom) / 2
            Dim Xp, Yp As Single
            For I As Integer = 0 To UBound(CoordArr, 2)
                Xp = CoordArr(0, I) + Math.Abs(Xmax)
                Xp = Xp * Zoom
                Yp = CoordArr(1, I) + Math.Abs(Ymax)
                Yp = Yp * Zoom
                ' The scaled pixel positions are written back into the same array, so
                ' PS_Coordinates holds canvas positions once this has run.
                CoordArr(0, I) = ((CoordArr(0, I) - Xmax) * Zoom + 5) + W0
                CoordArr(1, I) = ((CoordArr(1, I) - Ymax) * Zoom + 5) + H0
            Next

            G = System.Drawing.Graphics.FromImage(ImBitmap)
            BpPen = New System.Drawing.Pen(System.Drawing.Color.Black, 1)
            PairPen = New System.Drawing.Pen(System.Drawing.Color.Red, 1)
            HighBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Red)
            WhiteBrush = New System.Drawing.SolidBrush(System.Drawing.Color.White)
            G.FillRectangle(WhiteBrush, 0, 0, ImBitmap.Width, ImBitmap.Height)
            Dim X1, X2, Y1, Y2 As Integer
            ' Consecutive nucleotides are joined in black to trace the backbone.
            For I As Integer = 0 To UBound(CoordArr, 2) - 1
                X1 = Math.Round(CoordArr(0, I), 0)
                Y1 = Math.Round(CoordArr(1, I), 0)
                X2 = Math.Round(CoordArr(0, I + 1), 0)
                Y2 = Math.Round(CoordArr(1, I + 1), 0)
                G.DrawLine(BpPen, X1, Y1, X2, Y2)
            Next
            ' Pair positions are 1-based, hence the -1 when indexing coordinate columns. Each base
            ' pair is drawn as a red line.
            For I As Integer = 0 To UBound(PairArr, 2)
                X1 = Math.Round(CoordArr(0, (PairArr(0, I) - 1)), 0)
                Y1 = Math.Round(CoordArr(1, (PairArr(0, I) - 1)), 0)
                X2 = Math.Round(CoordArr(0, (PairArr(1, I) - 1)), 0)
                Y2 = Math.Round(CoordArr(1, (PairArr(1, I) - 1)), 0)
                G.DrawLine(PairPen, X1, Y1, X2, Y2)
            Next
            ' Optional highlighted nucleotides, also 1-based, are marked with 6-pixel red dots
            ' centered on their positions.
            If Not IsNothing(HighNucs) Then
                Dim PenBrush As New SolidBrush(Color.Red)
                For I As Integer = 0 To UBound(HighNucs)
                    X1 = Math.Round(CoordArr(0, HighNucs(I) - 1), 0)
                    Y1 = Math.Round(CoordArr(1, HighNucs(I) - 1), 0)
                    G.FillEllipse(HighBrush, X1 - 3, Y1 - 3, 6, 6)
                Next
                PenBrush.Dispose()
            End If
            Return Canvas
        Catch ex As Exception
            Return Nothing
        Finally
            If Not IsNothing(G) Then G.Dispose()
            If Not IsNothing(BpPen) Then BpPen.Dispose()
            If Not IsNothing(PairPen) Then PairPen.Dispose()
            If Not IsNothing(HighBrush) Then HighBrush.Dispose()
            If Not IsNothing(WhiteBrush) Then WhiteBrush.Dispose()
        End Try
    End Function

    Private Sub ImageBox_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ImageBox.MouseUp
        ' The menu appears only when there is a picture to copy, and it opens at the click point.
        If e.Button = MouseButtons.Right AndAlso Not IsNothing(ImageBox.Image) Then
            Dim imageMenu As ContextMenu = HPI_ImageMenu
            imageMenu.MenuItems.Add(HPI_MI_CopyImage)
            Dim p As Point = New Point
            p.X = e.X
            p.Y = e.Y
            imageMenu.Show(ImageBox, p)
        End If
    End Sub
End Class
