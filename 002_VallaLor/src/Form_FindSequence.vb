''' <summary>
''' Finds a typed sequence in the file's sequence on both strands, case ignored, and previews each
''' hit on the chart. OK returns the hit last previewed in SelStart, SelEnd (1-based, on the
''' forward strand) and SelOrient (0 forward, 1 reverse).
''' </summary>
Public Class Form_FindSequence
    Private ReadOnly MyFile As RensaTraFile
    Private Hits As New List(Of Integer())
    Public VMC As RENSATRA_Chart
    Public SelStart, SelEnd As Integer
    Public SelOrient As Byte
    Public PreviewIndex As Integer = -1

    Public Sub New(ByVal RensaTraFile As RensaTraFile)
        InitializeComponent()
        MyFile = RensaTraFile
    End Sub

    Private Sub Button_Find_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Find.Click
        Dim Query As String = TextBox_Sequence.Text.Trim
        Hits.Clear()
        Button_Next.Enabled = False
        If Query = "" Then MsgBox("Please enter a sequence to find.") : Exit Sub
        Query = UCase(RNAtoDNA(Query))
        Dim Size As Integer = MyFile.SequenceSize
        For Orient As Byte = 0 To 1
            Dim Strand As String = UCase(RNAtoDNA(MyFile.SubSequence(1, Size, Orient)))
            Dim Pos As Integer = Strand.IndexOf(Query)
            While Pos >= 0
                ' A hit on the reverse strand is given in forward positions.
                If Orient = 0 Then Hits.Add({Pos + 1, Pos + Query.Length, 0}) Else Hits.Add({Size - Pos - Query.Length + 1, Size - Pos, 1})
                Pos = Strand.IndexOf(Query, Pos + 1)
            End While
        Next
        If Hits.Count = 0 Then Label_Hit.Text = "" : MsgBox("The sequence was not found.") : Exit Sub
        Button_Next.Enabled = Hits.Count > 1
        ShowHit(0)
    End Sub

    Private Sub Button_Next_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_Next.Click
        ShowHit((PreviewIndex + 1) Mod Hits.Count)
    End Sub

    Private Sub ShowHit(ByVal Index As Integer)
        PreviewIndex = Index
        SelStart = Hits(Index)(0)
        SelEnd = Hits(Index)(1)
        SelOrient = Hits(Index)(2)
        Label_Hit.Text = "Hit " & Index + 1 & " of " & Hits.Count & ": " & SelStart & " - " & SelEnd & If(SelOrient = 0, " (Direct)", " (Reverse)")
        If Not IsNothing(VMC) Then
            VMC.SelStartPos = SelStart
            VMC.SelEndPos = SelEnd
            VMC.SelOrient = SelOrient
            VMC.DrawChart()
        End If
    End Sub
End Class
