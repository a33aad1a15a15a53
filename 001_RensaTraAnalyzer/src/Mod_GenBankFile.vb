' Parses GenBank flat-file text from a StreamReader in two kinds of pieces: labelled header
' blocks, and single features from the feature table with their location segments and qualifiers.
' Each function takes an optional lead line and returns the line that stopped it as the last array
' element, so the caller must pass that line into the next call or it is lost. Reading also stops
' at a line starting with ORIGIN, which is handed back the same way.
Option Strict Off
Option Explicit On

Imports System.IO

Module Mod_GenBankFile
    ''' <summary>
    ''' Returns a three-element string array: the label (upper-cased, trimmed first LeftMarg
    ''' columns), the value text, and the stopping line. With LeftMarg 12, "DEFINITION  Foo" then "
    ''' bar" gives "DEFINITION" and "Foo bar". An empty LeadLine counts as absent, so a fresh line
    ''' is read.
    ''' </summary>
    Public Function Read_GenBankBlock(ByVal SR As IO.StreamReader, ByVal LeftMarg As Integer, Optional ByVal LeadLine As String = "")
        Dim Line As String
        If LeadLine = "" Then
            Line = SR.ReadLine
        Else
            Line = LeadLine
        End If

        Dim Second As String

        Dim RetArr(2) As String
        Dim LTmp As String

        ' Line is Nothing at end of stream, which ends the block like ORIGIN does.
        Do While (Not Line Is Nothing) AndAlso (Left(Line, 6) <> "ORIGIN")
            LTmp = UCase(Trim(Left(Line, LeftMarg)))
            Second = Mid(Line, LeftMarg + 1)
            If LTmp <> "" Then
                ' A second labelled line ends this block; it stays in Line and is returned in
                ' RetArr(2).
                If RetArr(0) <> "" Then
                    Exit Do
                Else
                    RetArr(0) = LTmp
                End If
            ElseIf LTmp = "" Then
                ' Unlabelled lines before any label are skipped without adding text.
                If RetArr(0) = "" Then
                    Line = SR.ReadLine
                    Continue Do
                ElseIf RetArr(0) <> "" Then
                    ' Continuation lines are joined to the value with one space.
                    RetArr(1) = RetArr(1) & " "
                End If
            End If
            RetArr(1) = RetArr(1) & Second
            Line = SR.ReadLine
        Loop
        RetArr(2) = Line
        Read_GenBankBlock = RetArr
    End Function

    ''' <summary>
    ''' Returns a two-element array: the parsed feature, or Nothing if it has no segments, and the
    ''' stopping line, which may be the next feature's first line.
    ''' </summary>
    Public Function Read_GenBankFeature(ByVal SR As IO.StreamReader, ByVal LeftMarg As Integer, Optional ByVal LeadLine As String = "")
        Dim Line As String
        If LeadLine = "" Then
            Line = SR.ReadLine
        Else
            Line = LeadLine
        End If

        Dim Second As String

        Dim AProperty As GenBankFile.GenBankFeature.GBFeat_Property
        Dim ASegment As GenBankFile.GenBankFeature.GBFeat_Segment
        Dim AFeat As New GenBankFile.GenBankFeature
        Dim RetArr(1) As Object
        Dim LTmp As String

        Dim SSt, SEd As Object
        Do While (Not Line Is Nothing) AndAlso (Left(Line, 6) <> "ORIGIN")
            LTmp = UCase(Trim(Left(Line, LeftMarg)))
            Second = Mid(Line, LeftMarg + 1)
            If LTmp <> "" Then
                AFeat.Type = LTmp
                ' Orientation is 1 when the location text contains "complement" in any letter
                ' case, else 0.
                If InStr(Second, "complement", CompareMethod.Text) > 0 Then
                    AFeat.Orientation = 1
                Else
                    AFeat.Orientation = 0
                End If
                ' Location continuation lines are joined; Line is left at the next unread line.
                Line = SR.ReadLine
                Do While (Not Line Is Nothing) AndAlso (Left(Line, 6) <> "ORIGIN")
                    ' The location ends at a labelled line or at a qualifier line starting with
                    ' "/".
                    If Trim(Left(Line, LeftMarg)) <> "" OrElse Left(Mid(Line, LeftMarg + 1), 1) = "/" Then Exit Do
                    Second &= Trim(Mid(Line, LeftMarg + 1))
                    Line = SR.ReadLine
                Loop
                AFeat.LocStr = Second
                ' Stripping the operators leaves comma-separated ranges:
                ' "complement(join(<1..100,200..>300))" becomes "1..100,200..300", giving segments
                ' 1-100 and 200-300.
                Second = UCase(Second).Replace("COMPLEMENT", "").Replace("JOIN", "").Replace("(", "").Replace(")", "").Replace(">", "").Replace("<", "")
                Dim Strings() As String = Split(Second, ",")
                For Each Strn As String In Strings
                    If InStr(Strn, "..") = 0 Then
                        ' A lone position such as "5" becomes a segment with start and end both 5.
                        SSt = Val(Strn)
                        SEd = Val(Strn)
                    Else
                        SSt = Val(Split(Strn, "..")(0))
                        SEd = Val(Split(Strn, "..")(1))
                    End If
                    ASegment = AFeat.AddSegment(Nothing)
                    ASegment.StartPos = SSt
                    ASegment.EndPos = SEd
                Next
                ' Only the first labelled line is taken, so each call yields one feature.
                Exit Do
            End If
            Line = SR.ReadLine
        Loop

        'Feature details
        If AFeat.Type <> "" Then

            ' Line already holds the first line after the location.
            Do While (Not Line Is Nothing) AndAlso (Left(Line, 6) <> "ORIGIN")

                LTmp = UCase(Trim(Left(Line, LeftMarg)))
                Second = Mid(Line, LeftMarg + 1)

                If LTmp = "" Then
                    If Left(Second, 1) = "/" Then
                        AProperty = AFeat.AddProperty(Nothing)
                        ' The qualifier name is the text before "=" with slashes removed;
                        ' "/pseudo" with no "=" gets empty text.
                        AProperty.Type = Split(Second, "=")(0).Replace("/", "")
                        If InStr(Second, "=") > 0 Then
                            Second = Mid(Second, InStr(Second, "=") + 1)
                        Else
                            Second = ""
                        End If
                        If InStr(Second, Chr(34)) > 0 Then
                            Second = Second.Replace(Chr(34), "")
                        Else
                            Second = Second.Replace("\", "")
                        End If
                        AProperty.Text = Second
                        Line = SR.ReadLine
                        Do Until IsNothing(Line)
                            If Left(Line, 6) = "ORIGIN" Then Exit Do
                            LTmp = UCase(Trim(Left(Line, LeftMarg)))
                            Second = Mid(Line, LeftMarg + 1)
                            If LTmp <> "" Then Exit Do
                            If Left(Second, 1) = "/" Then Exit Do
                            ' Continuation text is appended with no separating space, after the
                            ' same quote or backslash removal as the first line.
                            If InStr(Second, Chr(34)) > 0 Then
                                Second = Second.Replace(Chr(34), "")
                            Else
                                Second = Second.Replace("\", "")
                            End If
                            AProperty.Text &= Second
                            Line = SR.ReadLine
                        Loop

                    Else
                        ' Unlabelled lines not starting with "/" are skipped.
                        Line = SR.ReadLine
                    End If
                Else
                    ' A labelled line starts the next feature and is returned in RetArr(1) unread.
                    Exit Do
                End If

            Loop
            ' RelSegments is computed only when segments were added; otherwise RetArr(0) stays
            ' Nothing.
            If Not IsNothing(AFeat.Segments) Then
                AFeat.RelSegments = AFeat.Get_RelSegments()
                RetArr(0) = AFeat
            End If
        End If
        RetArr(1) = Line
        Return RetArr
    End Function
End Module
