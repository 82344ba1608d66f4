' Lays out single characters, given as a code point or as one byte, on a reference device context
' and records each one with its position into sctl, moving it to a new line when wrapping is on
' and it runs past the width limit tw. When hdc is nonzero, nothing is measured: every method just
' plays back what sctl has stored onto hdc, so a caller measures first with hdc = 0 and draws
' later. Each method reads the current position before and after drawing, and hands the starting x
' back through ptprev. The line-breaking variants advance the caller's BrBase by fontfactor *
' BreakHeight for each break. Each routine exists twice, once for an Integer reference handle
' using the modMain output functions and once for an MfCompDC.
Partial Class MfMake

    ''' <summary>
    ''' Measures one character given as a code point, moves it to a new line at x = nIndent if
    ''' needed, and records it; BrBase is the running baseline that each break advances.
    ''' </summary>
    Private Sub OutUnicode(ByVal hdc As Integer, ByVal hdc_ref As Integer, ByRef ptprev As Integer, ByVal uni As Integer _
        , ByVal w As String, ByVal w0 As String, ByVal tw As Integer, ByVal wp As Boolean _
        , ByVal fk As Single, ByVal fontfactor As Single, ByVal fChar As Short _
        , ByRef BrBase As Integer, ByVal nIndent As Integer)
        Dim dxdy As Integer
        Dim pr(1) As Single
        If hdc <> 0 Then
            sctl.PlayText(hdc)
        Else
            ' When w0 equals the lower-case form of w, the code point is raised by 32 before it is
            ' measured, for example 65 becomes 97.
            If w0 = LCase(w) Then uni = uni + 32

            ' The x before drawing becomes ptprev, the start of this character; the position read
            ' after the draw is what the fit test below compares with tw.
            Call GetCurrentPositionEx2(hdc_ref, pr)
            ptprev = CInt(pr(0))
            modMain.TextOutW(hdc_ref, 0, 0, ChrW(uni), 1)

            Call GetCurrentPositionEx2(hdc_ref, pr)
            ' The character stays where it was drawn if it starts at x = 0, ends within tw, or
            ' wrapping is off, so a character at the line start is never moved even if wider than
            ' tw; otherwise the line is closed at ptprev and the character is redrawn on the next
            ' line.
            If ptprev = 0 Or pr(0) <= tw Or (wp = False) Then
                sctl.AddStr(ptprev, pr(1), "", uni, fk, False)
            Else
                sctl.AddLine(ptprev)
                ' dxdy keeps the character's vertical offset from the baseline across the break;
                ' with fk = 1 it is dropped, so the character sits on the new baseline.
                If fk = 1 Then
                    dxdy = 0
                Else
                    dxdy = pr(1) - BrBase
                End If
                ' Example: BrBase 100, fontfactor 1.5 and BreakHeight 20 give 130; the Single
                ' result is rounded into the Integer BrBase.
                BrBase = BrBase + fontfactor * BreakHeight
                ' With fChar 128 the new y is BrBase itself; otherwise FontBaseline, treated as a
                ' percentage scaled by fontfactor, is subtracted, e.g. 130 - 1.5 * 80 / 100 =
                ' 128.8, plus dxdy.
                If fChar = 128 Then
                    pr(1) = BrBase + dxdy
                Else
                    pr(1) = BrBase - fontfactor * FontBaseline / 100 + dxdy
                End If
                ' Redrawing at the indent on the new line makes the reference position, and thus
                ' the next call's ptprev, continue from the wrapped character.
                Call MoveToEx2(hdc_ref, nIndent, pr(1))
                modMain.TextOutW(hdc_ref, 0, 0, ChrW(uni), 1)
                sctl.AddStr(nIndent, pr(1), "", uni, fk, False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same layout as the Integer-handle version, but it draws through TextOut on an MfCompDC; keep
    ''' both in step when changing either.
    ''' </summary>
    Private Sub OutUnicode(ByVal hdc As Integer, ByVal hdc_ref As MfCompDC, ByRef ptprev As Integer, ByVal uni As Integer _
        , ByVal w As String, ByVal w0 As String, ByVal tw As Integer, ByVal wp As Boolean _
        , ByVal fk As Single, ByVal fontfactor As Single, ByVal fChar As Short _
        , ByRef BrBase As Integer, ByVal nIndent As Integer)
        Dim dxdy As Integer
        Dim pr(1) As Single
        If hdc <> 0 Then
            sctl.PlayText(hdc)
        Else
            If w0 = LCase(w) Then uni = uni + 32

            Call GetCurrentPositionEx2(hdc_ref, pr)
            ptprev = CInt(pr(0))
            TextOut(hdc_ref, 0, 0, ChrW(uni), 1)

            Call GetCurrentPositionEx2(hdc_ref, pr)
            If ptprev = 0 Or pr(0) <= tw Or (wp = False) Then
                sctl.AddStr(ptprev, pr(1), "", uni, fk, False)
            Else
                sctl.AddLine(ptprev)
                If fk = 1 Then
                    dxdy = 0
                Else
                    dxdy = pr(1) - BrBase
                End If
                BrBase = BrBase + fontfactor * BreakHeight
                If fChar = 128 Then
                    pr(1) = BrBase + dxdy
                Else
                    pr(1) = BrBase - fontfactor * FontBaseline / 100! + dxdy
                End If
                Call MoveToEx2(hdc_ref, nIndent, pr(1))
                TextOut(hdc_ref, 0, 0, ChrW(uni), 1)
                sctl.AddStr(nIndent, pr(1), "", uni, fk, False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Byte version of the same wrap logic: the wrapped character restarts at x = 0 rather than at
    ''' an indent, and it is recorded with Nothing as its string.
    ''' </summary>
    Private Sub OutOneByte(ByVal hdc As Integer, ByVal hdc_ref As MfCompDC, ByRef ptprev As Integer, ByVal outbyte As Byte, ByVal tw As Integer _
        , ByVal wp As Boolean, ByVal fk As Single, ByVal fontfactor As Single, ByVal fChar As Short, ByRef BrBase As Integer)
        Dim dxdy As Integer
        Dim pr(1) As Single
        If hdc <> 0 Then
            sctl.PlayText(hdc)
        Else
            Call GetCurrentPositionEx2(hdc_ref, pr)
            ptprev = CInt(pr(0))
            TextOutNum(hdc_ref, 0, 0, outbyte, 1)
            Call GetCurrentPositionEx2(hdc_ref, pr)
            If ptprev = 0 Or pr(0) <= tw Or (wp = False) Then
                sctl.AddStr(ptprev, pr(1), Nothing, outbyte, fk, False)
            Else
                sctl.AddLine(ptprev)
                If fk = 1 Then
                    dxdy = 0
                Else
                    dxdy = pr(1) - BrBase
                End If
                BrBase = BrBase + fontfactor * BreakHeight
                ' &H80S is the same 128 test as in OutUnicode, choosing whether FontBaseline is
                ' subtracted from the new baseline.
                If fChar = &H80S Then
                    pr(1) = BrBase + dxdy
                Else
                    pr(1) = BrBase - fontfactor * FontBaseline / 100! + dxdy
                End If
                Call MoveToEx2(hdc_ref, 0, pr(1))
                TextOutNum(hdc_ref, 0, 0, outbyte, 1)
                sctl.AddStr(0, pr(1), Nothing, outbyte, fk, False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Integer-handle twin of the byte version above, writing through modMain.TextOutNum.
    ''' </summary>
    Private Sub OutOneByte(ByVal hdc As Integer, ByVal hdc_ref As Integer, ByRef ptprev As Integer, ByVal outbyte As Byte, ByVal tw As Integer _
        , ByVal wp As Boolean, ByVal fk As Single, ByVal fontfactor As Single, ByVal fChar As Short, ByRef BrBase As Integer)
        Dim dxdy As Integer
        Dim pr(1) As Single
        If hdc <> 0 Then
            sctl.PlayText(hdc)
        Else
            Call GetCurrentPositionEx2(hdc_ref, pr)
            ptprev = CInt(pr(0))
            modMain.TextOutNum(hdc_ref, 0, 0, outbyte, 1)
            Call GetCurrentPositionEx2(hdc_ref, pr)
            If ptprev = 0 Or pr(0) <= tw Or (wp = False) Then
                sctl.AddStr(ptprev, pr(1), Nothing, outbyte, fk, False)
            Else
                sctl.AddLine(ptprev)
                If fk = 1 Then
                    dxdy = 0
                Else
                    dxdy = pr(1) - BrBase
                End If
                BrBase = BrBase + fontfactor * BreakHeight
                If fChar = &H80S Then
                    pr(1) = BrBase + dxdy
                Else
                    pr(1) = BrBase - fontfactor * FontBaseline / 100! + dxdy
                End If
                Call MoveToEx2(hdc_ref, 0, pr(1))
                modMain.TextOutNum(hdc_ref, 0, 0, outbyte, 1)
                sctl.AddStr(0, pr(1), Nothing, outbyte, fk, False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Simpler byte variant that keeps no baseline: a break moves down by fontfactor * BreakHeight
    ''' from the character's own y, and pchar_dummy is passed to sctl along with the byte.
    ''' </summary>
    Private Sub OutOneByte2(ByVal hdc As Integer, ByVal hdc_ref As MfCompDC, ByRef ptprev As Integer, ByVal outbyte As Byte, ByVal tw As Integer _
        , ByVal wp As Boolean, ByVal pchar_dummy As String, ByVal fk As Single, ByVal fontfactor As Single)
        Dim pr(1) As Single
        If hdc <> 0 Then
            sctl.PlayText(hdc)
        Else
            Call GetCurrentPositionEx2(hdc_ref, pr)
            ptprev = CInt(pr(0))
            TextOutNum(hdc_ref, 0, 0, outbyte, 1)
            Call GetCurrentPositionEx2(hdc_ref, pr)
            If ptprev = 0 Or pr(0) <= tw Or (wp = False) Then
                sctl.AddStr(ptprev, pr(1), pchar_dummy, outbyte, fk, False)
            Else
                sctl.AddLine(ptprev)
                ' Example: y 40, fontfactor 1 and BreakHeight 20 give 60; dxdy, fChar and
                ' FontBaseline play no part here.
                pr(1) = pr(1) + fontfactor * BreakHeight
                Call MoveToEx2(hdc_ref, 0, pr(1))
                TextOutNum(hdc_ref, 0, 0, outbyte, 1)
                sctl.AddStr(0, pr(1), pchar_dummy, outbyte, fk, False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Integer-handle twin of OutOneByte2, using modMain.TextOutNum.
    ''' </summary>
    Private Sub OutOneByte2(ByVal hdc As Integer, ByVal hdc_ref As Integer, ByRef ptprev As Integer, ByVal outbyte As Byte, ByVal tw As Integer _
        , ByVal wp As Boolean, ByVal pchar_dummy As String, ByVal fk As Single, ByVal fontfactor As Single)
        Dim pr(1) As Single
        If hdc <> 0 Then
            sctl.PlayText(hdc)
        Else
            Call GetCurrentPositionEx2(hdc_ref, pr)
            ptprev = CInt(pr(0))
            modMain.TextOutNum(hdc_ref, 0, 0, outbyte, 1)
            Call GetCurrentPositionEx2(hdc_ref, pr)
            If ptprev = 0 Or pr(0) <= tw Or (wp = False) Then
                sctl.AddStr(ptprev, pr(1), pchar_dummy, outbyte, fk, False)
            Else
                sctl.AddLine(ptprev)
                pr(1) = pr(1) + fontfactor * BreakHeight
                Call MoveToEx2(hdc_ref, 0, pr(1))
                modMain.TextOutNum(hdc_ref, 0, 0, outbyte, 1)
                sctl.AddStr(0, pr(1), pchar_dummy, outbyte, fk, False)
            End If
        End If
    End Sub

End Class
