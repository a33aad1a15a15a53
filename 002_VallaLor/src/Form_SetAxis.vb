''' <summary>
''' Dialog that edits the minimum and maximum of a chart axis. The constructor stores the axis and
''' whether its absolute bounds apply, and Load copies the axis limits into MinVal, MaxVal and the
''' two text boxes. Apply runs CheckTextBox on each box: it reverts rejected text to the last
''' accepted value and records accepted values. Apply then checks the span against MinRange and
''' writes the limits back to the axis. Cancel closes the dialog without touching the axis.
''' </summary>
Public Class Form_SetAxis
    ''' <summary>
    ''' Last accepted values; CheckTextBox restores a box from these when its text is rejected.
    ''' </summary>
    Public MinVal, MaxVal As Double
    ''' <summary>
    ''' When set, each box's value is checked against both AbsMin and AbsMax, not only its own
    ''' bound.
    ''' </summary>
    Public Apply_AbsMin, Apply_AbsMax As Boolean
    Public MyAxis As RENSATRA_Chart.RensaTraChart_Axis

    Public Sub New(ByVal Axis As RENSATRA_Chart.RensaTraChart_Axis, Optional ByVal ApplyAbsMin As Boolean = True, Optional ByVal ApplyAbsMax As Boolean = True)

        ' 此為設計工具所需的呼叫。
        InitializeComponent()

        ' 在 InitializeComponent() 之後加入任何初始設定。
        MyAxis = Axis
        Apply_AbsMin = ApplyAbsMin
        Apply_AbsMax = ApplyAbsMax
    End Sub

    Private Sub Form_SetAxis_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If MyAxis.Name <> "" Then
            Me.Text = ("Set " & MyAxis.Name)
        End If
        Me.MaxVal = MyAxis.MaxVal
        Me.MinVal = MyAxis.MinVal

        Me.TextBox_Min.Text = CStr(MyAxis.MinVal)
        Me.TextBox_Max.Text = CStr(MyAxis.MaxVal)
    End Sub

    ''' <summary>
    ''' Returns True only when sender is one of the two boxes and its text is numeric and within the
    ''' enabled bounds; accepted text is rewritten from Val, so "007" becomes "7".
    ''' </summary>
    Private Function CheckTextBox(ByVal sender As TextBox) As Boolean
        CheckTextBox = False
        If sender Is Me.TextBox_Max Then
            If Not IsNumeric(Me.TextBox_Max.Text) Then
                Me.TextBox_Max.Text = CStr(MaxVal)
                Return (False)
            End If
            If (Me.Apply_AbsMax AndAlso Val(Me.TextBox_Max.Text) > MyAxis.AbsMax) Then
                Me.TextBox_Max.Text = CStr(MaxVal)
                Return (False)
            End If
            If (Me.Apply_AbsMin AndAlso Val(Me.TextBox_Max.Text) < MyAxis.AbsMin) Then
                Me.TextBox_Max.Text = CStr(MaxVal)
                Return (False)
            End If
            Me.TextBox_Max.Text = CStr(Val(Me.TextBox_Max.Text))
            MaxVal = Val(Me.TextBox_Max.Text)
            Return True
        ElseIf sender Is Me.TextBox_Min Then
            If Not IsNumeric(Me.TextBox_Min.Text) Then
                Me.TextBox_Min.Text = CStr(MinVal)
                Return (False)
            End If
            If (Me.Apply_AbsMin AndAlso Val(Me.TextBox_Min.Text) < MyAxis.AbsMin) Then
                Me.TextBox_Min.Text = CStr(MinVal)
                Return (False)
            End If
            If (Me.Apply_AbsMax AndAlso Val(Me.TextBox_Min.Text) > MyAxis.AbsMax) Then
                Me.TextBox_Min.Text = CStr(MinVal)
                Return (False)
            End If
            Me.TextBox_Min.Text = CStr(Val(Me.TextBox_Min.Text))
            MinVal = Val(Me.TextBox_Min.Text)
            Return True
        End If
        Return (False)
    End Function

    Private Sub TextBox_Max_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Max.TextChanged

    End Sub

    Private Sub TextBox_Min_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_Min.TextChanged

    End Sub

    Private Sub Button_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Cancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Return

    End Sub

    Private Sub Button_Apply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Apply.Click
        ' Or does not short-circuit, so both boxes are checked and reverted even if the first
        ' fails; the dialog stays open.
        If Not CheckTextBox(Me.TextBox_Min) Or Not CheckTextBox(Me.TextBox_Max) Then
            Return
        End If
        ' Abs lets reversed entries pass; with MinRange 5, min 10 and max 12 give 2 < 5, so the
        ' dialog closes as Cancel and the axis is unchanged.
        If (Math.Abs(Me.MaxVal - Me.MinVal) < MyAxis.MinRange) Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Return
        End If
        ' CInt rounds to whole numbers, and reversed entries are swapped, so min 50 and max 10 set
        ' MinVal 10 and MaxVal 50.
        If (Me.MinVal <= Me.MaxVal) Then
            MyAxis.MinVal = CInt(Me.MinVal)
            MyAxis.MaxVal = CInt(Me.MaxVal)
        Else
            MyAxis.MaxVal = CInt(Me.MinVal)
            MyAxis.MinVal = CInt(Me.MaxVal)
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
