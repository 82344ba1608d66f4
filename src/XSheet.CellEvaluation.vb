' Evaluates the text of one sheet cell into the string shown for it, and recurses into each cell
' the text refers to. Text without a leading "=" or ".=" goes straight to Eval. Formulas are
' worked through in stages: a quoted string or a bare R/C reference is resolved directly, and each
' recognised function call is handed to its helper, whose result is spliced back into the formula
' before it is evaluated again. Inline references are then replaced by their values, and the
' remaining arithmetic goes to Eval. Brace literals such as {1,2;3,4} are spread across
' neighbouring cells by writing "=MAT(=RrCc)value" entries into dt that name the anchor cell, and
' a cell holding such an entry reads its value back through the =MAT( branch. Failures come back
' as text that begins with an asterisk, most levels pass that text up unchanged, and recursion
' depth is capped at 120.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class XSheet
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' nIndexC and nIndexR are zero-based column and row indexes, because the R/C labels built
    ''' below add 1 to them. nDepth counts the recursion chain. A negative nDepth or a negative
    ''' nIndexC skips the ce lookup and restarts the count at zero. The result is always a string: a
    ''' value, a spread marker of the form ".={...}", or an asterisk-prefixed error text.
    ''' </summary>
    Public Function CellEval(ByVal m_org As String, ByVal nIndexC As Integer, ByVal nIndexR As Integer, ByVal nDepth As Integer) As String
        ' Any runtime error in the body, for example CDbl on a referenced value that is not
        ' numeric, jumps to Err_ and becomes "*ERR2*" followed by the error message.
        On Error GoTo Err_

        ' Paths that end with "Return CellEval" before anything has been assigned, such as an
        ' empty helper result, therefore yield an empty string rather than Nothing.
        CellEval = ""
        If m_org Is Nothing Then m_org = ""

        ' With the narrow option on, wide characters are converted before any parsing, so the
        ' later matches on "=", "R", "C" and digits also see the narrow forms.
        If pubXSheetNarrow Then
            ' Text containing a double quote goes to SafeNarrow instead of the blanket StrConv
            ' below, so quoted literals are handled by that routine.
            If m_org.IndexOf(Chr(34)) >= 0 Then
                ' Otherwise StrConv runs only when lstrlenA reports more ANSI bytes than
                ' characters, meaning at least one character is double-byte.
                m_org = SafeNarrow(m_org)
            ElseIf lstrlenA(m_org) > VB.Len(m_org) Then
                m_org = VB.StrConv(m_org, VbStrConv.Narrow, 0)
            End If
        End If

        ' A non-empty ce entry for this cell is returned as is, and no evaluation takes place. The
        ' check needs a valid column index and a non-negative depth.
        If nDepth >= 0 AndAlso nIndexC >= 0 Then
            If Not String.IsNullOrEmpty(ce(nIndexC, nIndexR)) Then
                Return ce(nIndexC, nIndexR)
            End If
        Else
            ' Callers that pass a negative depth or a negative column index restart the depth
            ' count here.
            nDepth = 0
        End If

        ' Error texts start with an asterisk and are returned untouched, so an error from a
        ' referenced cell flows up to every formula that uses it.
        If IsStartWithAsterisk(m_org) Then
            Return m_org
        End If

        ' nDepth is passed ByVal, so the cap limits the length of one chain of nested calls and
        ' not the total number of calls. A chain of references 121 deep returns the marker below.
        nDepth += 1
        If nDepth > 120 Then
            Return "*参照超過*"
        End If

        ' Under Option Strict Off the Integer length acts as a Boolean, so the removal is skipped
        ' only for empty text. The replacement ignores letter case because of CompareMethod.Text.
        If m_org.Length Then
            m_org = Replace(m_org, "<NOCLIP>", "", 1, -1, CompareMethod.Text)
        End If

        Dim sTmp As String
        Dim nF As Integer
        Dim bDup As Boolean
        ' "=<...>" pulls text from a text source. MfSource is used when set, and MfActive
        ' otherwise.
        If IsStartWithEqual(m_org) Then
            sTmp = m_org.Substring(1).Trim()
            If IsAngleBracketed(sTmp) Then
                If MfSource Is Nothing Then

                    'direct from MfActive
                    sTmp = CopyTextOut(MfActive, sTmp)
                Else

                    'direct from MfSource
                    sTmp = CopyTextOut(MfSource, sTmp)
                End If

                ' Single-line, single-column text is the cell's value directly and gets no further
                ' evaluation.
                If sTmp.IndexOf("<BR>", StringComparison.Ordinal) < 0 AndAlso sTmp.IndexOf("<TAB>", StringComparison.Ordinal) < 0 Then
                    Return sTmp
                Else
                    ' Multi-line or tabbed text is turned into a brace literal for spreading:
                    ' "a<TAB>b<BR>c" becomes "={a,b;c}", so tabs separate columns and line breaks
                    ' separate rows.
                    m_org = "={" & sTmp.Replace("<BR>", ";").Replace("<TAB>", ",") & "}"
                    ' Setting bDup makes the spreading code copy each element literally (after
                    ' RemoveDoubleQuote) instead of evaluating it.
                    bDup = True
                End If
            End If
        End If

        ' sTmp is the upper-case working copy used for matching and most arguments. m_org keeps
        ' the original case for the arguments that need it (IF, IFS, CHOOSE, REP, ROWINDEXOF,
        ' COLINDEXOF, COUNTOF). The two strings are edited in step below.
        sTmp = m_org.ToUpper()

        ' Starting at 1 makes the first search begin at position 2, so Mid(sTmp, nF - 1, 1) below
        ' never reads position 0.
        nF = 1
        Do
            nF = InStr(nF + 1, sTmp, "J")
            If nF = 0 Then
                Exit Do
            End If

            ' A J directly after a digit is an imaginary suffix. For example "=3+2j" becomes
            ' "=3+2*1j" in both copies, so Eval receives an explicit multiplication.
            If Mid(sTmp, nF - 1, 1) Like "#" Then
                sTmp = VB.Left(sTmp, nF - 1) & "*1j" & Mid(sTmp, nF + 1)
                m_org = VB.Left(m_org, nF - 1) & "*1j" & Mid(m_org, nF + 1)
            End If

            ' After a replacement, nF + 2 points at the inserted lowercase "j", and the next
            ' search starts after it. The binary InStr search for "J" does not match the lowercase
            ' j either.
            nF += 2
        Loop

        Dim nStart As Integer
        ' nStart records the prefix length: 1 for "=", 2 for ".=", and 0 for plain text. Later it
        ' is reused as a position by several branches.
        If IsStartWithEqual(sTmp) Then
            nStart = 1
        ElseIf sTmp.StartsWith(".=", StringComparison.Ordinal) Then
            nStart = 2
        End If

        If nStart = 0 Then
            ' Plain text is evaluated as an expression on its upper-case form. Nothing here
            ' resolves references or functions.
            Dim evalReturn = Eval(sTmp)
            If evalReturn.Imag = 0 Then
                CellEval = evalReturn.Real
            Else
                ' Complex results are formatted so they can be parsed again. Real 3 with Imag -2
                ' gives "3-2*1j", because the negative number brings its own sign, while Imag 2
                ' gives "3+2*1j".
                If evalReturn.Imag < 0 Then
                    CellEval = evalReturn.Real & evalReturn.Imag & "*1j"
                Else
                    CellEval = evalReturn.Real & "+" & evalReturn.Imag & "*1j"
                End If
            End If

            ' A non-zero EvalError turns the result into "*ERR3*". Otherwise the formatted value
            ' already assigned to CellEval is returned.
            If EvalError() = 0 Then
                Exit Function
            Else
                Return "*ERR3*"
            End If
        End If

        Dim sVar As String
        Dim nG As Integer
        Dim nH As Integer
        Dim sSeg As String
        Dim sR As String
        Dim sA As String
        Dim sRest As String
        Dim nKind As Integer

        ' sVar is the formula body after its "=" or ".=" prefix, taken from m_org so quoted text
        ' keeps its case.
        sVar = m_org.Substring(nStart).TrimStart()

        ' A body that is wholly double-quoted is a literal, and its inner text is returned without
        ' evaluation.
        If IsDoubleQuoted(sVar) Then
            Return sVar.Substring(1, sVar.Length - 2)
        ElseIf IsBraced(sVar) Then
            ' Only a "=" formula spreads a brace literal. With ".=" the literal is handed back to
            ' the caller as ".={...}" (see below) so that Rprocn can spread it.
            If nStart = 1 Then
                sVar = sVar.Substring(1, sVar.Length - 2)
                ' Doubled braces "{{...}}" mark literal elements: they are dequoted and not
                ' evaluated.
                If IsBraced(sVar) Then
                    sVar = sVar.Substring(1, sVar.Length - 2)
                    bDup = True
                End If

                nG = 0
                nH = 0
                Do
                    ' As used here, FindSemicolonDQ and FindCommaDQ return the 1-based position of
                    ' the next separator, or 0 when there is none. The name suggests separators
                    ' inside double quotes are skipped. Each outer pass takes one row, and each
                    ' inner pass takes one column.
                    nStart = FindSemicolonDQ(sVar)
                    If nStart = 0 Then
                        sA = sVar
                    Else
                        sA = sVar.Substring(0, nStart - 1)
                        sVar = sVar.Substring(nStart)
                    End If

                    nH = 0
                    Do
                        nF = FindCommaDQ(sA)
                        If nF = 0 Then
                            ' Element (0,0) belongs to this cell, so it becomes the return value,
                            ' evaluated recursively unless bDup is set.
                            If nG = 0 AndAlso nH = 0 Then
                                If bDup Then
                                    CellEval = RemoveDoubleQuote(sA)
                                Else
                                    CellEval = CellEval(sA, nIndexC, nIndexR, nDepth)
                                End If
                            Else
                                ' Elements that would fall outside nColCount by nRowCount are not
                                ' written and are silently dropped.
                                If nIndexC + nH < nColCount AndAlso nIndexR + nG < nRowCount Then
                                    If bDup Then
                                        ' Each other element is written into dt with a tag naming
                                        ' the anchor. For an anchor at column index 0, row index
                                        ' 1, "={1,2;3,4}" writes "=MAT(=R2C1)2" to (1,1),
                                        ' "=MAT(=R2C1)3" to (0,2) and "=MAT(=R2C1)4" to (1,2).
                                        dt(nIndexC + nH, nIndexR + nG) = "=MAT(=R" & nIndexR + 1 & "C" & nIndexC + 1 & ")" & RemoveDoubleQuote(sA)
                                    Else
                                        dt(nIndexC + nH, nIndexR + nG) = "=MAT(=R" & nIndexR + 1 & "C" & nIndexC + 1 & ")" & sA
                                    End If
                                    de(nIndexC + nH, nIndexR + nG) = CellState.NORMAL
                                End If
                            End If

                            Exit Do
                        Else
                            If nG = 0 AndAlso nH = 0 Then
                                If bDup Then
                                    CellEval = RemoveDoubleQuote(sA.Substring(0, nF - 1))
                                Else
                                    CellEval = CellEval(sA.Substring(0, nF - 1), nIndexC, nIndexR, nDepth)
                                End If
                            Else
                                If nIndexC + nH < nColCount AndAlso nIndexR + nG < nRowCount Then
                                    If bDup Then
                                        dt(nIndexC + nH, nIndexR + nG) = "=MAT(=R" & nIndexR + 1 & "C" & nIndexC + 1 & ")" & RemoveDoubleQuote(sA.Substring(0, nF - 1))
                                    Else
                                        dt(nIndexC + nH, nIndexR + nG) = "=MAT(=R" & nIndexR + 1 & "C" & nIndexC + 1 & ")" & sA.Substring(0, nF - 1)
                                    End If
                                    de(nIndexC + nH, nIndexR + nG) = CellState.NORMAL
                                End If
                            End If

                            ' The element and its comma are dropped, and nH moves to the next
                            ' column.
                            sA = sA.Substring(nF)

                            nH += 1
                        End If
                    Loop

                    ' The row loop continues while a semicolon was found, so the row after the
                    ' last semicolon is the final one.
                    nG += 1
                Loop While nStart

                Return CellEval
            Else
                ' Returns the literal unchanged with its ".=" prefix. Rprocn recognises this shape
                ' and spreads it at the outer level.
                Return ".=" & sVar
            End If
        Else
            sR = sVar.ToUpper()
            ' A body that starts with R followed by "[" or a digit may be a whole-formula cell
            ' reference such as "R3C2" or "R[1]C[-1]".
            If sR Like "R[[]*" OrElse sR Like "R#*" Then
                ' IndexOf plus one turns the zero-based result into a 1-based position, so 0 means
                ' no C was found and the test below fails.
                nF = 1 + sR.IndexOf("C", StringComparison.Ordinal)
                If nF Then
                    If Mid(sR, nF + 1, 1) = "[" Then
                        ' Relative column form: the reference must close with "]" and have only
                        ' spaces after it. Otherwise the text is treated as an expression further
                        ' down.
                        nF = InStr(nF + 2, sR, "]")
                        If nF AndAlso VB.Len(Trim(Mid(sR, nF + 1))) = 0 Then

                            ' As used here, GetRowColIndex resolves the reference against this
                            ' cell and returns the target column in nH and the target row in nG.
                            GetRowColIndex(sR, nIndexC, nIndexR, nH, nG)

                            ' A cell that refers to itself gets PARAM_SELFREF instead of recursing
                            ' until the depth cap.
                            If nH = nIndexC AndAlso nG = nIndexR Then
                                Return PARAM_SELFREF
                            End If

                            ' A non-empty ce entry for the target is used directly.
                            If Not String.IsNullOrEmpty(ce(nH, nG)) Then
                                Return ce(nH, nG)
                            End If
                            ' The target's text is evaluated only when it starts with "=". Other
                            ' text is taken as the value, unchanged.
                            sSeg = dt(nH, nG)
                            If IsStartWithEqual(sSeg) Then
                                sA = CellEval(sSeg, nH, nG, nDepth)
                            Else
                                sA = sSeg
                            End If
                            ' The result is stored in ce at the target's coordinates, so the check
                            ' above finds it on later lookups.
                            ce(nH, nG) = sA
                            Return sA
                        End If
                    Else
                        ' Absolute column form: the digits after C are skipped, and the reference
                        ' qualifies only if nothing but spaces follows them.
                        nF += 1

                        Do While Mid(sR, nF, 1) Like "#"
                            nF += 1
                        Loop

                        If VB.Len(Trim(Mid(sR, nF))) = 0 Then
                            GetRowColIndex(sR, nIndexC, nIndexR, nH, nG)

                            If nH = nIndexC AndAlso nG = nIndexR Then
                                Return PARAM_SELFREF
                            End If

                            If Not String.IsNullOrEmpty(ce(nH, nG)) Then
                                Return ce(nH, nG)
                            End If

                            sSeg = dt(nH, nG)
                            If IsStartWithEqual(sSeg) Then
                                sA = CellEval(sSeg, nH, nG, nDepth)
                            Else
                                sA = sSeg
                            End If
                            ce(nH, nG) = sA

                            Return sA
                        End If
                    End If
                End If
            End If

            ' Function dispatch runs only when the formula contains "(". Names are tried in a
            ' fixed order, and some names end inside longer ones (IF( in COUNTIF(, COV( in MCOV(,
            ' CONOVER( in DCONOVER(, SUM( in XSUMSQ( is not one, but CORREL( in PCORREL( is).
            ' Which branch fires for those therefore depends on how GetInStr matches, and new
            ' names must be placed with this in mind.
            If sTmp.IndexOf("(", StringComparison.Ordinal) >= 0 Then
                ' As used here, GetInStr returns the 1-based position of the name in nStart. It
                ' also sets nF to the first character of the argument text and nG to the closing
                ' parenthesis. The test "> 1" requires the name to come after the "=" prefix.
                nStart = GetInStr(sTmp, "IF(", nF, nG)
                If nStart > 1 Then
                    ' IF takes its arguments from m_org, so string comparisons inside it keep
                    ' their original case.
                    sSeg = Mid(m_org, nF, nG - nF)
                    sA = equIf(sSeg, nIndexC, nIndexR, nDepth)
                    ' An empty helper result returns the still-empty CellEval. An asterisk result
                    ' is passed up as an error.
                    If VB.Len(sA) <= 0 Then
                        Return CellEval
                    End If
                    If IsStartWithAsterisk(sA) Then
                        Return sA
                    End If

                    ' sR is the text before the call and sRest the text after its closing
                    ' parenthesis. For "=1+IF(...)*2" with a helper result of 5, the formula is
                    ' re-evaluated as "=1+5*2".
                    sR = Trim(VB.Left(sTmp, nStart - 1))
                    sRest = Trim(Mid(sTmp, nG + 1))

                    ' When the call is the whole formula, its result is returned directly, without
                    ' another pass.
                    If VB.Len(sR) = 0 OrElse sR = "=" Then
                        If VB.Len(sRest) = 0 Then
                            Return sA
                        End If
                    End If
                    Return CellEval(sR & sA & sRest, nIndexC, nIndexR, nDepth)
                End If

                nStart = GetInStr(sTmp, "IFS(", nF, nG)
                If nStart > 1 Then
                    sSeg = Mid(m_org, nF, nG - nF)
                    sA = equIfs(sSeg, nIndexC, nIndexR, nDepth)
                    If VB.Len(sA) <= 0 Then
                        Return CellEval
                    End If
                    If IsStartWithAsterisk(sA) Then
                        Return sA
                    End If

                    sR = Trim(VB.Left(sTmp, nStart - 1))
                    sRest = Trim(Mid(sTmp, nG + 1))

                    If VB.Len(sR) = 0 OrElse sR = "=" Then
                        If VB.Len(sRest) = 0 Then
                            Return sA
                        End If
                    End If
                    Return CellEval(sR & sA & sRest, nIndexC, nIndexR, nDepth)
                End If

                nStart = GetInStr(sTmp, "CHOOSE(", nF, nG)
                If nStart > 1 Then
                    sSeg = Mid(m_org, nF, nG - nF)
                    sA = equChoose(sSeg, nIndexC, nIndexR, nDepth)
                    If VB.Len(sA) <= 0 Then
                        Return CellEval
                    End If
                    If IsStartWithAsterisk(sA) Then
                        Return sA
                    End If

                    sR = Trim(VB.Left(sTmp, nStart - 1))
                    sRest = Trim(Mid(sTmp, nG + 1))

                    If VB.Len(sR) = 0 OrElse sR = "=" Then
                        If VB.Len(sRest) = 0 Then
                            Return sA
                        End If
                    End If
                    Return CellEval(sR & sA & sRest, nIndexC, nIndexR, nDepth)
                End If

                nStart = GetInStr(sTmp, "REP(", nF, nG)
                If nStart > 1 Then
                    sSeg = Mid(m_org, nF, nG - nF)
                    sA = equRep(sSeg, nIndexC, nIndexR, nDepth)
                    If VB.Len(sA) <= 0 Then
                        Return CellEval
                    End If
                    If IsStartWithAsterisk(sA) Then
                        Return sA
                    End If

                    sR = Trim(VB.Left(sTmp, nStart - 1))
                    sRest = Trim(Mid(sTmp, nG + 1))

                    If VB.Len(sR) = 0 OrElse sR = "=" Then
                        If VB.Len(sRest) = 0 Then
                            Return sA
                        End If
                    End If
                    Return CellEval(sR & sA & sRest, nIndexC, nIndexR, nDepth)
                End If

                nStart = GetInStr(sTmp, "ISBLANK(", nF, nG)
                If nStart > 1 Then
                    ' From here on most functions take their arguments from the upper-case sTmp.
                    ' Their results go through Rproc, which splices a scalar back in, or Rprocn,
                    ' which also accepts a brace-literal result.
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equIsBlank(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "ISEMPTY(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equIsEmpty(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "ISERROR(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equIsError(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "COUNT(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equCount(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "MEAN(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equOneRangeFuncs(sSeg, nIndexC, nIndexR, nDepth, OneRangeFuncs.fnMean, False, False)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "SUM(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equOneRangeFuncs(sSeg, nIndexC, nIndexR, nDepth, OneRangeFuncs.fnSum, False, False)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "VAR(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equOneRangeFuncs(sSeg, nIndexC, nIndexR, nDepth, OneRangeFuncs.fnVar, False, False)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "VARP(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equOneRangeFuncs(sSeg, nIndexC, nIndexR, nDepth, OneRangeFuncs.fnVarP, False, False)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "STD(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equStd(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "STDP(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equStdP(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "SEM(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equOneRangeFuncs(sSeg, nIndexC, nIndexR, nDepth, OneRangeFuncs.fnSem, False, False)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "MAX(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equOneRangeFuncs(sSeg, nIndexC, nIndexR, nDepth, OneRangeFuncs.fnMax, False, False)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "MIN(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equOneRangeFuncs(sSeg, nIndexC, nIndexR, nDepth, OneRangeFuncs.fnMin, False, False)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "SUMSQ(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equOneRangeFuncs(sSeg, nIndexC, nIndexR, nDepth, OneRangeFuncs.fnSumSq, False, False)
                    GoTo Rproc
                End If

                ' The rank functions end at Rprocn because their result may be a brace literal to
                ' be spread, like the matrix, multiple-comparison and filter functions below.
                nStart = GetInStr(sTmp, "RANKA(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equRank(sSeg, nIndexC, nIndexR, nDepth, 0)
                    GoTo Rprocn
                End If

                nStart = GetInStr(sTmp, "RANKD(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equRank(sSeg, nIndexC, nIndexR, nDepth, 1)
                    GoTo Rprocn
                End If

                nStart = GetInStr(sTmp, "MEDIAN(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equOneRangeFuncs(sSeg, nIndexC, nIndexR, nDepth, OneRangeFuncs.fnMedian, False, False)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "SUMSQDEV(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equOneRangeFuncs(sSeg, nIndexC, nIndexR, nDepth, OneRangeFuncs.fnSumSqDev, False, False)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "SUMPROD(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equSumProd(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "SUMPRODDEV(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equSumProdDev(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "MEANSQ(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equOneRangeFuncs(sSeg, nIndexC, nIndexR, nDepth, OneRangeFuncs.fnMeanSq, False, False)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "CORREL(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equTwoRangeFuncs(sSeg, nIndexC, nIndexR, nDepth, TwoRangeFuncs.fnCorrel, True)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "SLOPE(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equTwoRangeFuncs(sSeg, nIndexC, nIndexR, nDepth, TwoRangeFuncs.fnSlope, True)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "INTERCEPT(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equTwoRangeFuncs(sSeg, nIndexC, nIndexR, nDepth, TwoRangeFuncs.fnIntercept, True)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "COV(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equTwoRangeFuncs(sSeg, nIndexC, nIndexR, nDepth, TwoRangeFuncs.fnCov, False)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "COVP(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equTwoRangeFuncs(sSeg, nIndexC, nIndexR, nDepth, TwoRangeFuncs.fnCovP, False)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "PAIREDT(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equTwoRangeFuncs(sSeg, nIndexC, nIndexR, nDepth, TwoRangeFuncs.fnPairedT, True)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "ONET(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equOneT(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "UNPAIREDT(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equUnpairedFuncs(sSeg, nIndexC, nIndexR, nDepth, UnpairedFuncs.fnUnpairedT, True)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "WELCHT(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equUnpairedFuncs(sSeg, nIndexC, nIndexR, nDepth, UnpairedFuncs.fnWelchT, True)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "FTEST(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equUnpairedFuncs(sSeg, nIndexC, nIndexR, nDepth, UnpairedFuncs.fnFTest, True)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "JBTEST(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equJBtest(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "DPTEST(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equDAgostino(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "SWTEST(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equShapiroWilk(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "MANNWHITNEY(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equMannWhitney(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "WILCOXON(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equWilcoxon(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "FRIEDMAN(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equFriedman(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "KRUSKALW(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equKruskalWallis(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "CONOVER(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equConover(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rprocn
                End If

                nStart = GetInStr(sTmp, "DCONOVER(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equDurbinConover(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rprocn
                End If

                nStart = GetInStr(sTmp, "DUNN(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equDunn(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rprocn
                End If

                nStart = GetInStr(sTmp, "HOLM(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equHolm(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rprocn
                End If

                nStart = GetInStr(sTmp, "ANOVA(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equANOVA(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rprocn
                End If

                nStart = GetInStr(sTmp, "ANOVA2W(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equANOVA2W(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rprocn
                End If

                nStart = GetInStr(sTmp, "TUKEY(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equTukey(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rprocn
                End If

                nStart = GetInStr(sTmp, "DUNNETT(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equDunnett(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rprocn
                End If

                nStart = GetInStr(sTmp, "LEVENE(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equLevene(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rprocn
                End If

                nStart = GetInStr(sTmp, "GGEPSILON(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equMCov(sSeg, nIndexC, nIndexR, nDepth, 1)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "PCORREL(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equTwoRangeFuncs(sSeg, nIndexC, nIndexR, nDepth, TwoRangeFuncs.fnPCorrel, True)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "QUARTILE(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equQuartile(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rprocn
                End If

                nStart = GetInStr(sTmp, "PERCENTILE(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equPercentile(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "XSUMSQ(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equXSumSq(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "XYSUMPROD(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equXYSumProd(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "ADD(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equOneRangeFuncs(sSeg, nIndexC, nIndexR, nDepth, OneRangeFuncs.fnAdd, False, True)
                    ' An empty result would reach CDbl("") in Rproc and raise an error, so it
                    ' returns the empty CellEval instead.
                    If VB.Len(sA) Then GoTo Rproc
                    Return CellEval
                End If

                nStart = GetInStr(sTmp, "SUB(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equOneRangeFuncs(sSeg, nIndexC, nIndexR, nDepth, OneRangeFuncs.fnSub, False, True)
                    If VB.Len(sA) Then GoTo Rproc
                    Return CellEval
                End If

                nStart = GetInStr(sTmp, "MUL(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equOneRangeFuncs(sSeg, nIndexC, nIndexR, nDepth, OneRangeFuncs.fnMul, False, True)
                    If VB.Len(sA) Then GoTo Rproc
                    Return CellEval
                End If

                nStart = GetInStr(sTmp, "DIV(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equOneRangeFuncs(sSeg, nIndexC, nIndexR, nDepth, OneRangeFuncs.fnDiv, False, True)
                    If VB.Len(sA) Then GoTo Rproc
                    Return CellEval
                End If

                nStart = GetInStr(sTmp, "POW(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equOneRangeFuncs(sSeg, nIndexC, nIndexR, nDepth, OneRangeFuncs.fnPow, False, True)
                    If VB.Len(sA) Then GoTo Rproc
                    Return CellEval
                End If

                nStart = GetInStr(sTmp, "BLANK(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equBlankCount(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "ROWINDEX(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    ' ROWINDEX() and COLINDEX() accept no arguments: any text between the
                    ' parentheses gives PARAM_INVALID.
                    If VB.Len(sSeg) Then
                        Return PARAM_INVALID
                    End If
                    ' The zero-based row index becomes a 1-based number. A cell at row index 4
                    ' gives "5".
                    sA = CStr(nIndexR + 1)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "COLINDEX(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    If VB.Len(sSeg) Then
                        Return PARAM_INVALID
                    End If
                    sA = CStr(nIndexC + 1)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "ROWINDEXOF(", nF, nG)
                If nStart > 1 Then
                    ' These three functions read their argument text from m_org, so search text
                    ' keeps its case.
                    sSeg = m_org.Substring(nF - 1, nG - nF)
                    sA = equIndexOf(sSeg, nIndexC, nIndexR, nDepth, 0)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "COLINDEXOF(", nF, nG)
                If nStart > 1 Then
                    sSeg = m_org.Substring(nF - 1, nG - nF)
                    sA = equIndexOf(sSeg, nIndexC, nIndexR, nDepth, 1)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "COUNTOF(", nF, nG)
                If nStart > 1 Then
                    sSeg = m_org.Substring(nF - 1, nG - nF)
                    sA = equCountOf(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "COUNTIF(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equCountIf(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "CELL(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    ' The CELL result is returned as is. It is not spliced back into the
                    ' surrounding formula.
                    Return equCell(sSeg, nIndexC, nIndexR, nDepth)
                End If

                nStart = GetInStr(sTmp, "SKEW(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equOneRangeFuncs(sSeg, nIndexC, nIndexR, nDepth, OneRangeFuncs.fnSkew, False, False)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "SKEWP(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equOneRangeFuncs(sSeg, nIndexC, nIndexR, nDepth, OneRangeFuncs.fnSkewP, False, False)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "KURT(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equOneRangeFuncs(sSeg, nIndexC, nIndexR, nDepth, OneRangeFuncs.fnKurt, False, False)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "KURTP(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equOneRangeFuncs(sSeg, nIndexC, nIndexR, nDepth, OneRangeFuncs.fnKurtP, False, False)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "BUTTER(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equButter(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rprocn
                End If

                nStart = GetInStr(sTmp, "SGOLAY(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equSGolay(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rprocn
                End If

                nStart = GetInStr(sTmp, "OPNTSNA(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equUnpairedFuncs(sSeg, nIndexC, nIndexR, nDepth, UnpairedFuncs.fnOpntSNA, True)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "OPNTAP(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equUnpairedFuncs(sSeg, nIndexC, nIndexR, nDepth, UnpairedFuncs.fnOpntAP, True)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "OPNTGAIN(", nF, nG)
                If nStart > 1 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equUnpairedFuncs(sSeg, nIndexC, nIndexR, nDepth, UnpairedFuncs.fnOpntGain, True)
                    GoTo Rproc
                End If

                nStart = GetInStr(sTmp, "COMPLEX(", nF, nG)
                ' COMPLEX, P_T and P_F accept a match at position 1 ("> 0"), unlike the other
                ' names, which need a preceding prefix.
                If nStart > 0 Then
                    sSeg = sTmp.Substring(nF - 1, nG - nF)
                    sA = equComplex(sSeg, nIndexC, nIndexR, nDepth)
                    GoTo Rproc
                End If

                ' P_T and P_F are recognised only when pubEvalVersion is 0.
                If pubEvalVersion = 0 Then
                    nStart = GetInStr(sTmp, "P_T(", nF, nG)
                    If nStart > 0 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equProbT(sSeg, nIndexC, nIndexR, nDepth)
                        GoTo Rproc
                    End If

                    nStart = GetInStr(sTmp, "P_F(", nF, nG)
                    If nStart > 0 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equProbF(sSeg, nIndexC, nIndexR, nDepth)
                        GoTo Rproc
                    End If
                End If

                ' The matrix group is tried only when an M appears somewhere before a "(".
                If sTmp Like "*M*(*" Then
                    ' A spread element "=MAT(=RrCc)value" first evaluates its anchor. This can
                    ' rewrite this cell's dt entry before the entry is read back.
                    If sTmp.StartsWith("=MAT(", StringComparison.Ordinal) Then
                        ' nG is the 1-based position of the first ")". For "=MAT(=R2C1)3", nG is
                        ' 11, sSeg is "=R2C1", and the value read back is "3".
                        nG = 1 + sTmp.IndexOf(")", StringComparison.Ordinal)
                        sSeg = Mid(sTmp, 6, nG - 6)
                        sA = CellEval(sSeg, nIndexC, nIndexR, nDepth)
                        ' If the anchor fails, this cell shows "*MAT ERR*" and its dt entry keeps
                        ' only the anchor tag, so its stale element value is dropped.
                        If sA Like "[*]*" Then
                            CellEval = "*MAT ERR*"
                            dt(nIndexC, nIndexR) = "=MAT(" & sSeg & ")"
                            Exit Function
                        End If
                        ' The element text after the tag is returned as stored, with no further
                        ' evaluation. An empty dt entry gives "".
                        If Not String.IsNullOrEmpty(dt(nIndexC, nIndexR)) Then
                            Return Mid(dt(nIndexC, nIndexR), nG + 1)
                        End If

                        Return ""
                    End If

                    nStart = GetInStr(sTmp, "MINV(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMInv(sSeg, nIndexC, nIndexR, nDepth)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MADD(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMAdd(sSeg, nIndexC, nIndexR, nDepth)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MSUB(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMSub(sSeg, nIndexC, nIndexR, nDepth)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MMUL(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMMul(sSeg, nIndexC, nIndexR, nDepth)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MTRANSPOSE(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMTrp(sSeg, nIndexC, nIndexR, nDepth)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MDIAG(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMDiag(sSeg, nIndexC, nIndexR, nDepth)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MDETERM(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMDeterm(sSeg, nIndexC, nIndexR, nDepth)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MELMUL(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMElMul(sSeg, nIndexC, nIndexR, nDepth)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MELDIV(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMElDiv(sSeg, nIndexC, nIndexR, nDepth)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MELPOW(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMElPow(sSeg, nIndexC, nIndexR, nDepth)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MELFUNC(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMELFunc(sSeg, nIndexC, nIndexR, nDepth)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MSOLVE(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMSolve(sSeg, nIndexC, nIndexR, nDepth)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MBINDCOL(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMBindC(sSeg, nIndexC, nIndexR, nDepth)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MBINDROW(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMBindR(sSeg, nIndexC, nIndexR, nDepth)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MFLIPLR(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMFlipLR(sSeg, nIndexC, nIndexR, nDepth)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MFLIPUD(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMFlipUD(sSeg, nIndexC, nIndexR, nDepth)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MEIGENJ(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMEigJ(sSeg, nIndexC, nIndexR, nDepth)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MEIGENQR(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMEigQR(sSeg, nIndexC, nIndexR, nDepth)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MEIGENP(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMEigPower(sSeg, nIndexC, nIndexR, nDepth, 0)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MEIGENPV(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMEigPower(sSeg, nIndexC, nIndexR, nDepth, 1)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MEIGENVECTOR(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMEigVector(sSeg, nIndexC, nIndexR, nDepth)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MCOL(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMCol(sSeg, nIndexC, nIndexR, nDepth)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MROW(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMRow(sSeg, nIndexC, nIndexR, nDepth)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MIDENT(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMIdentity(sSeg, nIndexC, nIndexR, nDepth)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MONES(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMFill(sSeg, nIndexC, nIndexR, nDepth, 1)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MZEROS(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMFill(sSeg, nIndexC, nIndexR, nDepth, 0)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MFILL(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMFill(sSeg, nIndexC, nIndexR, nDepth, 2)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MTOROW(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMToRow(sSeg, nIndexC, nIndexR, nDepth)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MTOCOL(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMToCol(sSeg, nIndexC, nIndexR, nDepth)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MRESHAPE(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMReshape(sSeg, nIndexC, nIndexR, nDepth)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MRANK(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMRank(sSeg, nIndexC, nIndexR, nDepth)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MCOV(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMCov(sSeg, nIndexC, nIndexR, nDepth, 0)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MCORREL(", nF, nG)
                    If nStart > 1 Then
                        sSeg = sTmp.Substring(nF - 1, nG - nF)
                        sA = equMCov(sSeg, nIndexC, nIndexR, nDepth, 2)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MTRIU(", nF, nG)
                    If nStart > 1 Then
                        sSeg = Mid(sTmp, nF, nG - nF)
                        sA = equMTri(sSeg, nIndexC, nIndexR, nDepth, 0)
                        GoTo Rprocn
                    End If

                    nStart = GetInStr(sTmp, "MTRID(", nF, nG)
                    If nStart > 1 Then
                        sSeg = Mid(sTmp, nF, nG - nF)
                        sA = equMTri(sSeg, nIndexC, nIndexR, nDepth, 1)
                        GoTo Rprocn
                    End If
                End If
            End If

            ' The last stage finds each R that begins an inline reference, replaces the reference
            ' with the referenced cell's value, and hands the reference-free text to Eval.
            nF = 1
            Do
                ' The search starts at position 2, so position 1 (the "=") is never taken for a
                ' reference. After a substitution the next search begins just after the inserted
                ' value.
                nF = InStr(nF + 1, sTmp, "R")
                If nF = 0 Then
                    ' Mid(sTmp, 2) drops the single leading "=" before Eval runs. An Eval error
                    ' here is reported as "*ERR1*" with the error text.
                    Dim evalReturn = Eval(Mid(sTmp, 2))
                    If evalReturn.Imag = 0 Then
                        CellEval = CStr(evalReturn.Real)
                    Else
                        If evalReturn.Imag < 0 Then
                            CellEval = evalReturn.Real & evalReturn.Imag & "*1j"
                        Else
                            CellEval = evalReturn.Real & "+" & evalReturn.Imag & "*1j"
                        End If
                    End If

                    If EvalError() = 0 Then
                        Exit Function
                    Else
                        Return "*ERR1*" & EvalErrorText()
                    End If
                Else
                    ' The R counts as a reference only when the character before it matches the
                    ' CHAR_TERM pattern and the character after it is "[" or a digit. This keeps
                    ' letters inside names from being read as references.
                    If Mid(sTmp, nF - 1, 1) Like CHAR_TERM Then
                        sSeg = Mid(sTmp, nF + 1, 1)
                        If sSeg = "[" OrElse sSeg Like "#" Then
                            sR = Mid(sTmp, nF)
                            nG = InStr(sR, "C")
                            If nG Then
                                If Mid(sR, nG + 1, 1) = "[" Then
                                    ' For "R[1]C[-1]+3", C is at 5 and the closing "]" at 9, so
                                    ' the first 9 characters are parsed as the reference. Without
                                    ' a closing "]" nothing is replaced.
                                    nG = InStr(nG + 2, sR, "]")
                                    If nG Then
                                        ' nStart receives the target row here. The value set by
                                        ' the dispatch is no longer needed on this path.
                                        GetRowColIndex(sR.Substring(0, nG), nIndexC, nIndexR, nH, nStart)

                                        If nH = nIndexC AndAlso nStart = nIndexR Then
                                            Return PARAM_SELFREF
                                        End If

                                        ' The target's text is evaluated through CellEval, which
                                        ' does its own ce check on entry. Nothing is written to ce
                                        ' on this path.
                                        sA = CellEval(dt(nH, nStart), nH, nStart, nDepth)
                                        If IsStartWithAsterisk(sA) Then
                                            Return sA
                                        ElseIf sA Like "*j" Then
                                            sA = "(" & sA & ")"
                                        ElseIf CDbl(sA) < 0 Then
                                            sA = "(" & sA & ")"
                                        End If

                                        ' Mid(sTmp, nF + nG) starts just after the closing "]", so
                                        ' only the reference text is replaced.
                                        sTmp = sTmp.Substring(0, nF - 1) & sA & Mid(sTmp, nF + nG)
                                    End If
                                Else
                                    ' Absolute column: nG is moved past the digits after C. For
                                    ' "R2C13*4" it stops at 6, and the reference is the first 5
                                    ' characters.
                                    nG += 1
                                    Do While Mid(sR, nG, 1) Like "#"
                                        nG += 1
                                    Loop

                                    GetRowColIndex(sR.Substring(0, nG - 1), nIndexC, nIndexR, nH, nStart)

                                    If nH = nIndexC AndAlso nStart = nIndexR Then
                                        Return PARAM_SELFREF
                                    End If

                                    sA = CellEval(dt(nH, nStart), nH, nStart, nDepth)

                                    If IsStartWithAsterisk(sA) Then
                                        Return sA
                                    ElseIf sA Like "*j" Then
                                        sA = "(" & sA & ")"
                                    ElseIf CDbl(sA) < 0 Then
                                        sA = "(" & sA & ")"
                                    End If

                                    ' nF + nG - 1 is the first character after the column digits,
                                    ' so the rest of the formula is kept.
                                    sTmp = sTmp.Substring(0, nF - 1) & sA & Mid(sTmp, nF + nG - 1)
                                End If
                            End If
                        End If
                    End If
                End If
            Loop
        End If

' Rproc splices a scalar helper result over the call text, which runs from nStart up to the
' closing parenthesis at nG, and evaluates the result again.
Rproc:
        If IsStartWithAsterisk(sA) Then
            Return sA
        End If

        ' A complex result is parenthesised, so "=2*SUMX" style surroundings multiply the whole
        ' a+bj value.
        If sA Like "*j" Then
            Return CellEval(sTmp.Substring(0, nStart - 1) & "(" & sA & ")" & sTmp.Substring(nG).TrimStart(), nIndexC, nIndexR, nDepth)
        Else
            ' Non-numeric helper results make CDbl raise, which ends in "*ERR2*". Negative results
            ' are wrapped in parentheses for the same reason as inline references.
            If CDbl(sA) >= 0 Then
                Return CellEval(sTmp.Substring(0, nStart - 1) & sA & sTmp.Substring(nG).TrimStart(), nIndexC, nIndexR, nDepth)
            Else
                Return CellEval(sTmp.Substring(0, nStart - 1) & "(" & sA & ")" & sTmp.Substring(nG).TrimStart(), nIndexC, nIndexR, nDepth)
            End If
        End If

' Rprocn splices a result that may be a brace literal. Matrix results must be spread from this
' cell rather than evaluated as arithmetic.
Rprocn:
        If IsStartWithAsterisk(sA) Then
            Return sA
        End If

        ' Adding "." turns the "=" formula into ".=", so a brace literal produced by the recursive
        ' call comes back as ".={...}" instead of being spread inside that call.
        If IsStartWithEqual(sTmp) Then
            nKind = 0
            sR = CellEval("." & sTmp.Substring(0, nStart - 1) & sA & sTmp.Substring(nG).TrimStart(), nIndexC, nIndexR, nDepth)
        Else
            ' A formula that already starts with ".=" is passed on unchanged, so a brace result
            ' keeps flowing up to the caller that added the dot.
            nKind = 1
            sR = CellEval(sTmp.Substring(0, nStart - 1) & sA & sTmp.Substring(nG).TrimStart(), nIndexC, nIndexR, nDepth)
        End If

        ' Only the call that added the dot spreads the literal. Stripping ".={" and "}" from
        ' ".={1,2;3,4}" leaves "1,2;3,4".
        If sR Like ".={*}" AndAlso nKind = 0 Then
            sVar = sR.Substring(3, sR.Length - 4)

            ' An inner pair of braces marks the elements as literals, as in the first spreading
            ' block.
            If IsBraced(sVar) Then
                bDup = True
                sVar = sVar.Substring(1, sVar.Length - 2)
            End If

            nG = 0
            nH = 0
            Do
                ' The separator positions and the MAT tags follow the first spreading block, with
                ' three differences: an empty first element is skipped, the text "NAN" is kept
                ' without evaluation, and the first element past the column or row limit ends that
                ' row.
                nStart = FindSemicolonDQ(sVar)
                If nStart = 0 Then
                    sSeg = sVar
                Else
                    sSeg = sVar.Substring(0, nStart - 1)
                    sVar = sVar.Substring(nStart)
                End If

                nH = 0
                Do
                    nF = FindCommaDQ(sSeg)
                    If nF = 0 Then
                        If nG = 0 AndAlso nH = 0 Then
                            If bDup Then
                                CellEval = RemoveDoubleQuote(sSeg)
                            Else
                                ' An empty single element exits the column loop and leaves
                                ' CellEval empty.
                                If VB.Len(sSeg) = 0 Then
                                    Exit Do
                                ElseIf sSeg = "NAN" Then
                                    CellEval = sSeg
                                Else
                                    CellEval = CellEval(sSeg, nIndexC, nIndexR, nDepth)
                                End If
                            End If
                        Else
                            ' Once the element's column or row passes nColCount or nRowCount, the
                            ' rest of this row is dropped.
                            If nIndexC + nH >= nColCount OrElse nIndexR + nG >= nRowCount Then
                                Exit Do
                            End If

                            ' Each element is written with the anchor tag, and de is set to
                            ' CellState.NORMAL for the written cell.
                            If bDup Then
                                dt(nIndexC + nH, nIndexR + nG) = "=MAT(=R" & nIndexR + 1 & "C" & nIndexC + 1 & ")" & RemoveDoubleQuote(sSeg)
                            Else
                                dt(nIndexC + nH, nIndexR + nG) = "=MAT(=R" & nIndexR + 1 & "C" & nIndexC + 1 & ")" & sSeg
                            End If
                            de(nIndexC + nH, nIndexR + nG) = CellState.NORMAL
                        End If

                        Exit Do
                    Else
                        sA = sSeg.Substring(0, nF - 1)
                        If nG = 0 AndAlso nH = 0 Then
                            If bDup Then
                                CellEval = RemoveDoubleQuote(sA)
                            ElseIf VB.Len(sA) = 0 Then
                            ElseIf sA = "NAN" Then
                                CellEval = sA
                            Else
                                CellEval = CellEval(sA, nIndexC, nIndexR, nDepth)
                            End If
                        Else
                            If nIndexC + nH < nColCount AndAlso nIndexR + nG < nRowCount Then
                                If bDup Then
                                    dt(nIndexC + nH, nIndexR + nG) = "=MAT(=R" & nIndexR + 1 & "C" & nIndexC + 1 & ")" & RemoveDoubleQuote(sA)
                                Else
                                    dt(nIndexC + nH, nIndexR + nG) = "=MAT(=R" & nIndexR + 1 & "C" & nIndexC + 1 & ")" & sA
                                End If
                                de(nIndexC + nH, nIndexR + nG) = CellState.NORMAL
                            End If
                        End If

                        sSeg = sSeg.Substring(nF)

                        nH += 1
                    End If
                Loop

                nG += 1
            Loop While nStart

            ' The return value is the (0,0) element, evaluated as described above.
            Return CellEval
        Else
            ' When the dotted evaluation gave no brace literal, the rebuilt formula is evaluated
            ' again without the added dot, and that result is returned.
            Return CellEval(sTmp.Substring(0, nStart - 1) & sA & sTmp.Substring(nG).TrimStart(), nIndexC, nIndexR, nDepth)
        End If

Err_:
        ' Runtime errors become "*ERR2*" plus the error description. The asterisk prefix lets
        ' callers treat this as an error.
        Return "*ERR2*" & Err.Description
    End Function

End Class
