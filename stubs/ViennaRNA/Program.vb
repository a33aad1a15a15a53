' Stand-in for ViennaRNA's RNAfold.exe and RNAplot.exe, which no registry here serves. It is not
' ViennaRNA's energy model: it folds each sequence with a small dynamic program of its own (GC, AU and
' GU pairs, hairpin loops of at least 3, a simple stacking sum) and lays structures out as loops and
' stems. Called as RNAplot.exe it writes RF_<n>_ss.ps files; under any other name it folds.
Module Program

    Private ReadOnly Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

    Function Main(Args As String()) As Integer
        Dim Plot = Path.GetFileNameWithoutExtension(Environment.GetCommandLineArgs()(0)).ToLower = "rnaplot"
        Dim NoLP = Array.IndexOf(Args, "-noLP") >= 0
        Dim Header As String = Nothing
        Dim Line = Console.ReadLine()
        While Line IsNot Nothing
            If Line.StartsWith(">") Then
                Header = Line
            ElseIf Line.Trim <> "" Then
                Dim Seq = Line.Trim
                If Plot Then
                    WritePlot(Header.Substring(1).Trim, Seq, Console.ReadLine().Trim)
                Else
                    Dim Energy As Integer
                    Dim Struct = Fold(Seq, NoLP, Energy)
                    If Header IsNot Nothing Then Console.WriteLine(Header)
                    Console.WriteLine(Seq)
                    Console.WriteLine(Struct & " (" & (Energy / 100).ToString("0.00", Inv) & ")")
                End If
                Header = Nothing
            End If
            Line = Console.ReadLine()
        End While
        Return 0
    End Function

    ''' <summary>Stacking energy (1/100 kcal/mol) of a pair's kind: GC 3, AU 2, GU 1, else 0.</summary>
    Private Function PairKind(A As Char, B As Char) As Integer
        Select Case A & B
            Case "GC", "CG" : Return 3
            Case "AU", "UA" : Return 2
            Case "GU", "UG" : Return 1
        End Select
        Return 0
    End Function

    Private Const LoopPenalty As Integer = 300
    Private Const MinLoop As Integer = 3
    Private Const Inf As Integer = 1000000

    ''' <summary>
    ''' W(i, j): best energy of i..j. V(i, j): best energy of i..j closed by the pair i-j. A helix
    ''' adds -(kind + kind of the pair inside it) * 50 per stack; every loop costs LoopPenalty.
    ''' With NoLP a helix is entered from a loop only through a stacked pair, so none is isolated.
    ''' </summary>
    Function Fold(Seq As String, NoLP As Boolean, ByRef Energy As Integer) As String
        Dim S = Seq.ToUpper.Replace("T"c, "U"c).ToCharArray
        Dim N = S.Length
        Dim W(N, N), V(N, N), EN(N - 1)() As Integer
        For I = 0 To N - 1 : EN(I) = New Integer(N - 1) {} : Next
        For Span = 0 To N - 1
            For I = 0 To N - 1 - Span
                Dim J = I + Span
                V(I, J) = Inf
                If J - I > MinLoop AndAlso PairKind(S(I), S(J)) > 0 Then
                    V(I, J) = LoopPenalty + W(I + 1, J - 1)
                    If Stacks(S, I, J) Then V(I, J) = Math.Min(V(I, J), V(I + 1, J - 1) + StackEnergy(S, I, J))
                End If
                EN(I)(J) = Entry(S, V, I, J, NoLP)
                If Span <= MinLoop Then Continue For
                Dim Best As Integer = W(I + 1, J)
                Dim Row = EN(I)
                For K = I + MinLoop + 1 To J - 1
                    If Row(K) < Inf Then
                        Dim E As Integer = Row(K) + W(K + 1, J)
                        If E < Best Then Best = E
                    End If
                Next
                If Row(J) < Best Then Best = Row(J)
                W(I, J) = Best
            Next
        Next
        Dim Res(N - 1) As Char
        For X = 0 To N - 1 : Res(X) = "."c : Next
        If N > 0 Then TraceW(S, W, V, 0, N - 1, NoLP, Res)
        Energy = If(N > 0, W(0, N - 1), 0)
        Return New String(Res)
    End Function

    Private Function Stacks(S As Char(), I As Integer, J As Integer) As Boolean
        Return J - I - 2 > MinLoop AndAlso PairKind(S(I + 1), S(J - 1)) > 0
    End Function

    Private Function StackEnergy(S As Char(), I As Integer, J As Integer) As Integer
        Return -(PairKind(S(I), S(J)) + PairKind(S(I + 1), S(J - 1))) * 50
    End Function

    ''' <summary>Energy of a helix that starts at the pair I-K seen from a loop.</summary>
    Private Function Entry(S As Char(), V As Integer(,), I As Integer, K As Integer, NoLP As Boolean) As Integer
        If V(I, K) >= Inf Then Return Inf
        If Not NoLP Then Return V(I, K)
        If Not Stacks(S, I, K) OrElse V(I + 1, K - 1) >= Inf Then Return Inf
        Return V(I + 1, K - 1) + StackEnergy(S, I, K)
    End Function

    Private Sub TraceW(S As Char(), W As Integer(,), V As Integer(,), I As Integer, J As Integer, NoLP As Boolean, Res As Char())
        If J - I <= MinLoop Then Exit Sub
        If W(I, J) = W(I + 1, J) Then TraceW(S, W, V, I + 1, J, NoLP, Res) : Exit Sub
        For K = I + MinLoop + 1 To J
            Dim E = Entry(S, V, I, K, NoLP)
            If E < Inf AndAlso W(I, J) = E + If(K < J, W(K + 1, J), 0) Then
                If NoLP Then
                    Res(I) = "("c : Res(K) = ")"c
                    TraceV(S, W, V, I + 1, K - 1, NoLP, Res)
                Else
                    TraceV(S, W, V, I, K, NoLP, Res)
                End If
                If K < J Then TraceW(S, W, V, K + 1, J, NoLP, Res)
                Exit Sub
            End If
        Next
    End Sub

    Private Sub TraceV(S As Char(), W As Integer(,), V As Integer(,), I As Integer, J As Integer, NoLP As Boolean, Res As Char())
        Res(I) = "("c : Res(J) = ")"c
        If Stacks(S, I, J) AndAlso V(I, J) = V(I + 1, J - 1) + StackEnergy(S, I, J) Then
            TraceV(S, W, V, I + 1, J - 1, NoLP, Res)
        Else
            TraceW(S, W, V, I + 1, J - 1, NoLP, Res)
        End If
    End Sub

    ''' <summary>
    ''' Writes Name_ss.ps with the bases' coordinates and the pairs. Each loop is a regular polygon
    ''' of unit sides, each helix goes straight out from its loop, and the outer loop is a line.
    ''' </summary>
    Sub WritePlot(Name As String, Seq As String, Struct As String)
        Dim N = Struct.Length
        Dim Partner(N - 1) As Integer
        Dim Open As New Stack(Of Integer)
        For I = 0 To N - 1
            Partner(I) = -1
            If Struct(I) = "("c Then Open.Push(I)
            If Struct(I) = ")"c AndAlso Open.Count > 0 Then
                Dim P = Open.Pop : Partner(I) = P : Partner(P) = I
            End If
        Next
        Dim X(N - 1), Y(N - 1) As Double
        Dim Pos As Double = 0
        Dim K = 0
        While K < N
            If Partner(K) > K Then
                X(K) = Pos : X(Partner(K)) = Pos + 1
                PlaceHelix(Partner, X, Y, K, Partner(K), 0, 1)
                Pos += 2 : K = Partner(K) + 1
            Else
                X(K) = Pos : Pos += 1 : K += 1
            End If
        End While

        Dim SW As New StreamWriter(Name & "_ss.ps", False)
        SW.NewLine = vbCrLf
        SW.WriteLine("%!PS-Adobe-3.0 EPSF-3.0")
        SW.WriteLine("%%Title: " & Name)
        SW.WriteLine("/sequence (" & Seq & ") def")
        SW.WriteLine("/coor [")
        For I = 0 To N - 1
            SW.WriteLine("[" & (X(I) * 15).ToString("0.000", Inv) & " " & (Y(I) * 15).ToString("0.000", Inv) & "]")
        Next
        SW.WriteLine("] def")
        SW.WriteLine("/pairs [")
        For I = 0 To N - 1
            If Partner(I) > I Then SW.WriteLine("[" & (I + 1) & " " & (Partner(I) + 1) & "]")
        Next
        SW.WriteLine("] def")
        SW.WriteLine("showpage")
        SW.Close()
    End Sub

    ''' <summary>
    ''' The pair A-B is placed. The helix goes on in direction (DX, DY) while the pairs stack, then
    ''' the loop inside is laid out around a polygon and each helix leaving it is placed in turn.
    ''' </summary>
    Private Sub PlaceHelix(Partner As Integer(), X As Double(), Y As Double(), A As Integer, B As Integer, DX As Double, DY As Double)
        While A + 1 < B - 1 AndAlso Partner(A + 1) = B - 1
            X(A + 1) = X(A) + DX : Y(A + 1) = Y(A) + DY
            X(B - 1) = X(B) + DX : Y(B - 1) = Y(B) + DY
            A += 1 : B -= 1
        End While
        Dim Members As New List(Of Integer) From {A}
        Dim K = A + 1
        While K < B
            Members.Add(K)
            If Partner(K) > K Then Members.Add(Partner(K)) : K = Partner(K)
            K += 1
        End While
        Members.Add(B)
        Dim M = Members.Count
        Dim R = 0.5 / Math.Sin(Math.PI / M)
        Dim CX = (X(A) + X(B)) / 2 + DX * R * Math.Cos(Math.PI / M)
        Dim CY = (Y(A) + Y(B)) / 2 + DY * R * Math.Cos(Math.PI / M)
        Dim TA = Math.Atan2(Y(A) - CY, X(A) - CX)
        Dim Diff = TA - Math.Atan2(Y(B) - CY, X(B) - CX)
        While Diff > Math.PI : Diff -= 2 * Math.PI : End While
        While Diff <= -Math.PI : Diff += 2 * Math.PI : End While
        Dim StepA = Math.Sign(Diff) * 2 * Math.PI / M
        For I = 1 To M - 2
            X(Members(I)) = CX + R * Math.Cos(TA + I * StepA)
            Y(Members(I)) = CY + R * Math.Sin(TA + I * StepA)
        Next
        For I = 1 To M - 2
            Dim P = Members(I)
            If Partner(P) > P AndAlso Partner(P) < B Then
                Dim MX = (X(P) + X(Partner(P))) / 2 - CX, MY = (Y(P) + Y(Partner(P))) / 2 - CY
                Dim L = Math.Sqrt(MX * MX + MY * MY)
                PlaceHelix(Partner, X, Y, P, Partner(P), MX / L, MY / L)
            End If
        Next
    End Sub

End Module
