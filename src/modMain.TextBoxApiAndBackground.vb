' Wraps Win32 edit-control messages so callers can cut, paste, undo, read and set text and the
' selection through a window handle. When pubThemed is off, it converts selection offsets between
' the control's ANSI byte positions and .NET character positions by re-reading the whole text with
' WM_GETTEXT and measuring prefixes with lstrlenA. The rest is drawing support. Page backgrounds
' try GradientFill first and fall back to hand-drawn colour bands. Fonts are rebuilt through
' LOGFONT for rotation and width, pubLogPixelsY drives point/pixel conversion, and owner-draw
' helpers paint marker bitmaps into buttons and combo box items.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Math
Imports System.Runtime.InteropServices.Marshal

Partial Module modMain


#Region "テキストオブジェクト関連"

    '切り取り
    Public Sub ApiTextCut(ByVal hWnd As Integer)
        Call SendMessageA(hWnd, WM_CUT, 0, 0)
    End Sub

    '削除
    Public Sub ApiTextDelete(ByVal hWnd As Integer)
        ' WM_CLEAR removes only the current selection; with nothing selected the text is left as
        ' it is.
        Call SendMessageA(hWnd, WM_CLEAR, 0, 0)
    End Sub

    'クリア
    Public Sub ApiTextClear(ByVal hWnd As Integer)
        ' wParam 0 and lParam -1 select the whole text, so the WM_CLEAR that follows empties the
        ' control rather than just the previous selection.
        Call SendMessageA(hWnd, EM_SETSEL, 0, -1)
        Call SendMessageA(hWnd, WM_CLEAR, 0, 0)
    End Sub

    '貼り付け
    Public Sub ApiTextPaste(ByVal hWnd As Integer)
        Call SendMessageA(hWnd, WM_PASTE, 0, 0)
    End Sub

    'すべて選択
    Public Sub ApiTextSelectAll(ByVal hWnd As Integer)
        Call SendMessageA(hWnd, EM_SETSEL, 0, -1)
    End Sub

    'テキストセット
    Public Sub ApiTextSetText(ByVal hWnd As Integer, ByVal t As String)
        ' WM_SETTEXT replaces the entire contents, unlike ApiTextReplace, which only touches the
        ' selection.
        Call SendMessageString(hWnd, WM_SETTEXT, 0, t)
    End Sub

    'テキスト置換
    Public Sub ApiTextReplace(ByVal hWnd As Integer, ByVal t As String)
        ' wParam 1 makes the replacement undoable; with an empty selection the text is inserted at
        ' the caret.
        Call SendMessageString(hWnd, EM_REPLACESEL, 1, t)
    End Sub

    '元に戻す
    Public Sub ApiTextUndo(ByVal hWnd As Integer)
        Call SendMessageA(hWnd, WM_UNDO, 0, 0)
    End Sub

    '元に戻す可能？
    Public Function ApiTextCanUndo(ByVal hWnd As Integer) As Boolean
        ' Any nonzero reply from EM_CANUNDO becomes True.
        ApiTextCanUndo = CBool(SendMessageA(hWnd, EM_CANUNDO, 0, 0))
    End Function

    '選択開始位置
    Public Function ApiTextSelStart(ByVal hWnd As Integer) As Integer
        Dim S, E, pLen, i As Integer
        Dim stxt As String

        ' EM_GETSEL writes the selection start and end offsets into S and E by reference.
        Call SendMessagePtr(hWnd, EM_GETSEL, S, E)
        ' A start of 0 needs no conversion, so the function keeps its default result of 0.
        If S Then
            If pubThemed Then
                ApiTextSelStart = S
            Else
                ' In the non-themed case the offsets count ANSI bytes, so the text is fetched
                ' (length plus one for the terminator) to map the byte offset back to a character
                ' index.
                pLen = SendMessageA(hWnd, WM_GETTEXTLENGTH, 0, 0)
                Dim sb As New StringBuilder(pLen + 1)
                Call SendMessageString(hWnd, WM_GETTEXT, pLen + 1, sb)
                stxt = sb.ToString

                ' Grows the prefix one character at a time until its ANSI byte length reaches S.
                ' For example, with "あいb" in a double-byte code page and S = 4, i = 1 gives 2
                ' bytes and i = 2 gives 4, so the result is 2.
                i = 1
                Do
                    If lstrlenA(Left$(stxt, i)) >= S Then
                        Exit Do
                    End If
                    i += 1
                Loop

                ApiTextSelStart = i
            End If
        End If
    End Function

    Public Function ApiTextGetText(ByVal hWnd As Integer) As String
        Dim pLen As Integer
        ' The buffer is one larger than the reported length to leave room for the terminating
        ' null.
        pLen = GetWindowTextLengthA(hWnd)
        Dim sb As New StringBuilder(pLen + 1)
        Call GetWindowTextA(hWnd, sb, pLen + 1)
        ApiTextGetText = sb.ToString
    End Function

    '選択の長さ
    Public Function ApiTextSelLength(ByVal hWnd As Integer) As Integer
        Dim S, E As Integer
        Dim sTxt2 As String
        Dim k, pnt1, pnt2 As Integer

        Call SendMessagePtr(hWnd, EM_GETSEL, S, E)

        ' An empty selection returns 0 without reading the text.
        If E - S = 0 Then
            ApiTextSelLength = 0
        Else
            If pubThemed Then
                ApiTextSelLength = E - S
            Else
                k = SendMessageA(hWnd, WM_GETTEXTLENGTH, 0, 0)

                Dim sb As New StringBuilder(k + 1)
                Call SendMessageString(hWnd, WM_GETTEXT, k + 1, sb)
                sTxt2 = sb.ToString

                ' Starts at an empty prefix and finds the character count whose byte length first
                ' reaches S. The second loop continues from there to E, so the difference is the
                ' selection length in characters. With "あいb", S = 2 and E = 5, pnt1 = 1 and pnt2 =
                ' 3, giving 2.
                k = 0
                Do
                    If lstrlenA(sTxt2.Substring(0, k)) >= S Then
                        Exit Do
                    End If
                    k += 1
                Loop
                pnt1 = k

                Do
                    If lstrlenA(sTxt2.Substring(0, k)) >= E Then
                        Exit Do
                    End If
                    k += 1
                Loop
                pnt2 = k

                ApiTextSelLength = pnt2 - pnt1
            End If
        End If
    End Function

    '選択テキスト
    Public Function ApiTextSelText(ByVal hWnd As Integer) As String
        Dim stxt As String
        Dim k, S, E, pLen As Integer

        Call SendMessagePtr(hWnd, EM_GETSEL, S, E)

        If E - S = 0 Then
            ApiTextSelText = ""
        Else
            pLen = SendMessageA(hWnd, WM_GETTEXTLENGTH, 0, 0)
            Dim sb As New StringBuilder(pLen + 1)
            Call SendMessageString(hWnd, WM_GETTEXT, pLen + 1, sb)
            stxt = sb.ToString

            If pubThemed Then
                ' Themed offsets are already character indexes; Mid is 1-based, hence S + 1.
                ApiTextSelText = Mid(stxt, S + 1, E - S)
            Else
                ' First drops the characters that lie before the byte offset S, so stxt then
                ' begins at the selection.
                If S Then
                    k = 1
                    Do
                        If lstrlenA(stxt.Substring(0, k)) >= S Then
                            stxt = stxt.Substring(k)
                            Exit Do
                        End If
                        k += 1
                    Loop
                End If

                ' E becomes the selection length in bytes, measured from the new start of stxt.
                E = E - S
                k = 1
                ' Keeps the shortest prefix of the remaining text whose byte length reaches the
                ' selection length.
                Do
                    If lstrlenA(stxt.Substring(0, k)) >= E Then
                        stxt = stxt.Substring(0, k)
                        Exit Do
                    End If
                    k += 1
                Loop

                ApiTextSelText = stxt
            End If
        End If

    End Function

    '選択設定
    Public Sub ApiTextSetSel(ByVal hWnd As Integer, ByVal istart As Integer, ByVal iLength As Integer)
        Dim nStart, nEnd As Integer

        ' Themed controls take character positions directly; otherwise istart and iLength are
        ' character counts that must become byte offsets.
        If pubThemed Then
            nStart = istart
            nEnd = istart + iLength
        Else
            Dim stxt As String
            Dim pLen, i As Integer
            pLen = SendMessageA(hWnd, WM_GETTEXTLENGTH, 0, 0)
            Dim sb As New StringBuilder(pLen + 1)
            Call SendMessageString(hWnd, WM_GETTEXT, pLen + 1, sb)
            stxt = sb.ToString

            ' Converts characters to bytes by measuring prefixes. With "あいb", istart 1 and iLength
            ' 2 give nStart = 2 and nEnd = 5.
            nStart = lstrlenA(stxt.Substring(0, istart))
            i = lstrlenA(stxt.Substring(0, istart + iLength))

            nEnd = i
        End If

        Call SendMessageA(hWnd, EM_SETSEL, nStart, nEnd)
        ' Scrolls so the caret at the new selection is visible.
        Call SendMessageA(hWnd, EM_SCROLLCARET, 0, 0)
    End Sub

    'テキスト長
    Public Function ApiTextLength(ByVal hWnd As Integer) As Integer
        ' WM_GETTEXTLENGTH's value is returned unconverted, so in a non-themed control it may
        ' count bytes rather than characters.
        ApiTextLength = SendMessageA(hWnd, WM_GETTEXTLENGTH, 0, 0)
    End Function

#End Region

    'レイアウト用の画像がコレクションにあればTrueを返す
    Public Function FindPicture(picName As String) As Boolean
        Dim i As Integer
        Dim s As String
        ' A stored picture name may carry a suffix after its first space. Only the part before
        ' that space is compared, so "bg 2" matches picName "bg", while a name without a space
        ' must match exactly.
        For Each o As MfPicture In MfPicCollection
            s = o.PictureName
            i = InStr(s, " ")
            If i > 0 Then
                If Left$(s, i - 1) = picName Then Return True
            Else
                If s = picName Then Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Clamps Value into the range ValueMin to ValueMax; ValueMin is checked first, so it wins if
    ''' the bounds are reversed.
    ''' </summary>
    Public Function Limit(Value As Single, ValueMin As Single, ValueMax As Single) As Single
        If Value < ValueMin Then
            Limit = ValueMin
        ElseIf Value > ValueMax Then
            Limit = ValueMax
        Else
            Limit = Value
        End If
    End Function

    Public Function Num2Str(v As Single) As String
        Dim s As String

        ' Formats with at most five decimals, so 2.5 gives "2.5" and 1.234567 gives "1.23457".
        s = Format(v, "#.#####")

        ' Removes a trailing decimal point if the pattern leaves one. An empty result, as for a
        ' value that rounds away to nothing, is then returned as "0".
        If Right(s, 1) = "." Then
            s = Left(s, Len(s) - 1)
        End If

        If s = "" Then s = "0"

        Return s

    End Function

    Public Function AlphaBlend(hDC1 As Integer, X1 As Integer, Y1 As Integer, W1 As Integer, h1 As Integer, hDC2 As Integer, X2 As Integer, Y2 As Integer, w2 As Integer, h2 As Integer, Blend As Integer) As Integer
        On Error Resume Next
        ' Errors are suppressed. If the blend call returns 0, the same source rectangle is copied
        ' with StretchBlt instead, so the image still appears, only without transparency.
        AlphaBlend = AlphaBlendAPI(hDC1, X1, Y1, W1, h1, hDC2, X2, Y2, w2, h2, Blend)

        'エラーの場合は通常描画
        If AlphaBlend = 0 Then StretchBlt(hDC1, X1, Y1, W1, h1, hDC2, X2, Y2, w2, h2, RasterOpConstants.SrcCopy)
    End Function

    '背景の描画
    Public Sub BackgroundPaint(phdc As Integer, cPage As MfPageObj, X1 As Integer, Y1 As Integer, X2 As Integer, Y2 As Integer)
        ' Errors from any GDI call are ignored and drawing continues with the next statement.
        On Error Resume Next

        Dim Gradation As Integer
        Dim GradationS2 As Integer
        Dim BrushColor As Integer
        Dim prc(3) As Integer
        Dim x As Integer
        Dim y As Integer
        Dim COL As Integer
        Dim i As Integer
        Dim Pos1 As Integer
        Dim prc2 As Integer

        Gradation = cPage.Gradation
        BrushColor = cPage.BackColor

        '単色塗り
        If Gradation = 0 Then
            ' Solid fill: right and bottom get + 1 because FillRect leaves out the rectangle's
            ' right and bottom edges, and the caller's X2 and Y2 are inclusive.
            prc2 = CreateSolidBrush(BrushColor)
            SetRect(prc(0), X1, Y1, X2 + 1, Y2 + 1)
            FillRect(phdc, prc(0), prc2)
            DeleteObject(prc2)
            Exit Sub
        End If

        Dim GradationS1 As Integer '塗り方向
        ' The ones digit picks the fill shape (1 top-bottom, 2 mirrored vertical, 3 left-right, 4
        ' mirrored horizontal). The tens digit is handed to the colour interpolation routine, and
        ' only 0 allows GradientFill. For example, 23 means shape 3 with tens digit 2.
        GradationS1 = Gradation Mod 10
        GradationS2 = Gradation \ 10
        Dim gv(3) As GRADIENTVERTEX
        Dim gr(2) As GRADIENT_RECT
        Dim eCol As Integer '終了色


        eCol = cPage.BackColor2

        Select Case GradationS1
                ' 上下
            Case 1
                ' GradientFillを使う場合
                If GradationS2 = 0 And pubUseGradientFillApi Then
                    ' Each colour is split into red (low byte), green and blue before being loaded
                    ' into the vertex.
                    gv(0).X = X1
                    gv(0).Y = Y1
                    gv(0).RedH = BrushColor And &HFF
                    gv(0).GreenH = (BrushColor And &HFF00) \ &H100
                    gv(0).BlueH = (BrushColor And &HFF0000) \ &H10000

                    gv(1).X = X2
                    gv(1).Y = Y2
                    gv(1).RedH = eCol And &HFF
                    gv(1).GreenH = (eCol And &HFF00) \ &H100
                    gv(1).BlueH = (eCol And &HFF0000) \ &H10000

                    gr(0).UpperLeft = 0
                    gr(0).LowerRight = 1
                    ' The final argument 1 asks for a vertical gradient. A nonzero return means
                    ' GradientFill drew the area, so the banded fallback below is skipped.
                    If GradientFill(phdc, gv(0), 2, gr(0), 1, 1) <> 0 Then Exit Sub
                End If

                ' 初期設定
                Pos1 = Y1
                ' Banded fallback: COL holds the colour of the band being built and Pos1 is that
                ' band's first row.
                COL = ColorInterp(BrushColor, eCol, Y1, Y2, Pos1, GradationS2)

                ' When a row's colour differs from COL, rows Pos1 through y are filled with COL,
                ' and the next band starts at y + 1. With Y1 = 0 and the colour first changing at
                ' y = 5, rows 0 to 5 are filled and Pos1 becomes 6.
                For y = Y1 To Y2
                    ' グラデーション算出
                    i = ColorInterp(BrushColor, eCol, Y1, Y2, y, GradationS2)

                    ' 前ブラシの色と異なる場合
                    If (i <> COL) Then
                        prc2 = CreateSolidBrush(COL)

                        ' 四角形の位置を設定し、ブラシを作成する
                        SetRect(prc(0), X1, Pos1, X2 + 1, y + 1)

                        ' 囲まれた部分を描画する
                        FillRect(phdc, prc(0), prc2)
                        ' Each brush is deleted right after use so that no GDI brush handle is
                        ' kept per band.
                        DeleteObject(prc2)

                        '色の更新
                        Pos1 = y + 1
                        COL = i
                    End If
                Next y

                ' Fills the rows left after the last colour change with the colour computed for
                ' Y2.
                If Y2 >= Pos1 Then
                    prc2 = CreateSolidBrush(i)
                    SetRect(prc(0), X1, Pos1, X2 + 1, Y2 + 1)
                    FillRect(phdc, prc(0), prc2)
                    DeleteObject(prc2)
                End If

                '三角
            Case 2
                ' Three vertices: the end colour at the top-left and bottom-left corners and the
                ' start colour at the right edge halfway down. Two vertical rectangles (vertices
                ' 0-1 and 1-2) therefore blend toward the middle and back out.
                If GradationS2 = 0 And pubUseGradientFillApi Then
                    gv(0).X = X1
                    gv(0).Y = Y1
                    gv(0).RedH = eCol And &HFF
                    gv(0).GreenH = (eCol And &HFF00) \ &H100
                    gv(0).BlueH = (eCol And &HFF0000) \ &H10000

                    gv(1).X = X2
                    gv(1).Y = (Y1 + Y2) \ 2
                    gv(1).RedH = BrushColor And &HFF
                    gv(1).GreenH = (BrushColor And &HFF00) \ &H100
                    gv(1).BlueH = (BrushColor And &HFF0000) \ &H10000

                    gv(2).X = X1
                    gv(2).Y = Y2
                    gv(2).RedH = eCol And &HFF
                    gv(2).GreenH = (eCol And &HFF00) \ &H100
                    gv(2).BlueH = (eCol And &HFF0000) \ &H10000

                    gr(0).UpperLeft = 0
                    gr(0).LowerRight = 1

                    gr(1).UpperLeft = 1
                    gr(1).LowerRight = 2
                    If GradientFill(phdc, gv(0), 3, gr(0), 2, 1) <> 0 Then Exit Sub
                End If

                Pos1 = Y1
                ' Same banding as the top-bottom case, but colours come from ColorInterp2.
                COL = ColorInterp2(BrushColor, eCol, Y1, Y2, Pos1, GradationS2)

                ' グラデーション算出
                For y = Y1 To Y2
                    i = ColorInterp2(BrushColor, eCol, Y1, Y2, y, GradationS2)

                    ' 前ブラシの色と異なる場合
                    If (i <> COL) Then

                        prc2 = CreateSolidBrush(COL)
                        '四角形の位置を設定し、ブラシを作成する
                        SetRect(prc(0), X1, Pos1, X2 + 1, y + 1)
                        ' 囲まれた部分を描画する
                        FillRect(phdc, prc(0), prc2)
                        DeleteObject(prc2)

                        ' 色の更新
                        Pos1 = y + 1
                        COL = i
                    End If
                Next y

                If Y2 >= Pos1 Then
                    prc2 = CreateSolidBrush(i)

                    SetRect(prc(0), X1, Pos1, X2 + 1, Y2 + 1)
                    FillRect(phdc, prc(0), prc2)
                    DeleteObject(prc2)
                End If

                '左右
            Case 3
                ' Left-right gradient uses the same two vertices as the top-bottom case.
                If GradationS2 = 0 And pubUseGradientFillApi Then
                    gv(0).X = X1
                    gv(0).Y = Y1
                    gv(0).RedH = BrushColor And &HFF
                    gv(0).GreenH = (BrushColor And &HFF00) \ &H100
                    gv(0).BlueH = (BrushColor And &HFF0000) \ &H10000

                    gv(1).X = X2
                    gv(1).Y = Y2
                    gv(1).RedH = eCol And &HFF
                    gv(1).GreenH = (eCol And &HFF00) \ &H100
                    gv(1).BlueH = (eCol And &HFF0000) \ &H10000

                    gr(0).UpperLeft = 0
                    gr(0).LowerRight = 1
                    ' The final argument 0 requests a horizontal gradient.
                    If GradientFill(phdc, gv(0), 2, gr(0), 1, 0) <> 0 Then Exit Sub
                End If

                ' Bands here are columns: Pos1 is the first x of the current band and each
                ' rectangle spans the full height.
                Pos1 = X1
                COL = ColorInterp(BrushColor, eCol, X1, X2, Pos1, GradationS2)

                For x = X1 To X2
                    i = ColorInterp(BrushColor, eCol, X1, X2, x, GradationS2)

                    ' 前ブラシの色と異なる場合
                    If (i <> COL) Then
                        prc2 = CreateSolidBrush(COL)

                        ' 四角形の位置を設定し、ブラシを作成する
                        SetRect(prc(0), Pos1, Y1, x + 1, Y2 + 1)

                        ' 囲まれた部分を描画する
                        FillRect(phdc, prc(0), prc2)
                        DeleteObject(prc2)

                        ' 色の更新
                        Pos1 = x + 1
                        COL = i
                    End If
                Next x

                If X2 >= Pos1 Then
                    prc2 = CreateSolidBrush(i)

                    SetRect(prc(0), Pos1, Y1, X2 + 1, Y2 + 1)
                    FillRect(phdc, prc(0), prc2)
                    DeleteObject(prc2)
                End If

                '菱形
            Case 4
                ' GradientFillを使う場合
                If (GradationS2 = 0 And pubUseGradientFillApi) Then
                    ' The end colour sits at the left and right edges and the start colour at the
                    ' horizontal centre. The two horizontal rectangles blend from each side toward
                    ' the middle.
                    gv(0).X = X1
                    gv(0).Y = Y1
                    gv(0).RedH = eCol And &HFF
                    gv(0).GreenH = (eCol And &HFF00) \ &H100
                    gv(0).BlueH = (eCol And &HFF0000) \ &H10000

                    gv(1).X = (X1 + X2) \ 2
                    gv(1).Y = Y2
                    gv(1).RedH = BrushColor And &HFF
                    gv(1).GreenH = (BrushColor And &HFF00) \ &H100
                    gv(1).BlueH = (BrushColor And &HFF0000) \ &H10000


                    gv(2).X = X2
                    gv(2).Y = Y1
                    gv(2).RedH = eCol And &HFF
                    gv(2).GreenH = (eCol And &HFF00) \ &H100
                    gv(2).BlueH = (eCol And &HFF0000) \ &H10000
                    gr(0).UpperLeft = 0
                    gr(0).LowerRight = 1

                    gr(1).UpperLeft = 1
                    gr(1).LowerRight = 2
                    If GradientFill(phdc, gv(0), 3, gr(0), 2, 0) <> 0 Then Exit Sub
                End If

                ' Column banding as in the left-right case, with colours from ColorInterp2.
                Pos1 = X1
                COL = ColorInterp2(BrushColor, eCol, X1, X2, Pos1, GradationS2)

                For x = X1 To X2
                    i = ColorInterp2(BrushColor, eCol, X1, X2, x, GradationS2)

                    ' 前ブラシの色と異なる場合
                    If (i <> COL) Then
                        prc2 = CreateSolidBrush(COL)

                        ' 四角形の位置を設定し、ブラシを作成する
                        SetRect(prc(0), Pos1, Y1, x + 1, Y2 + 1)

                        ' 囲まれた部分を描画する
                        FillRect(phdc, prc(0), prc2)
                        DeleteObject(prc2)

                        ' 色の更新
                        Pos1 = x + 1
                        COL = i
                    End If
                Next x

                ' Fills the columns after the last colour change with the colour computed for X2.
                If X2 >= Pos1 Then
                    prc2 = CreateSolidBrush(i)
                    SetRect(prc(0), Pos1, Y1, X2 + 1, Y2 + 1)
                    FillRect(phdc, prc(0), prc2)
                    DeleteObject(prc2)
                End If
        End Select

    End Sub


    Public Function GetFontHeight(hFont As Integer) As Integer
        Dim f As LOGFONT

        ' Reads the font's LOGFONT and returns lfHeight unchanged, so a negative value (character
        ' height rather than cell height) is passed through as it is.
        GetObjectA(hFont, 60, f.lfHeight)

        Return f.lfHeight
    End Function

    Public Function SetFontWidth(ByRef gFont As Font, fwidth As Single) As Single
        Dim f As LOGFONT
        Dim cFont As Integer

        ' ToHfont creates a GDI handle that this routine must delete itself once the LOGFONT has
        ' been read.
        cFont = gFont.ToHfont
        GetObject_Font(cFont, Len(f), f)
        ' fwidth is a percentage of the current lfWidth: 50 turns 10 into 5. A font whose lfWidth
        ' is 0 stays at 0.
        f.lfWidth = f.lfWidth * fwidth / 100
        DeleteObject(cFont)

        cFont = CreateFontIndirectA(f.lfHeight)

        ' The caller's Font is disposed and replaced through ByRef. The new handle is deleted
        ' after Font.FromHfont has built the replacement from it.
        gFont.Dispose()
        gFont = Font.FromHfont(cFont)
        DeleteObject(cFont)

        Return Nothing
    End Function

    '新しいフォントを作成する
    Public Function CreateFontFromDC(hdc As Integer, Degrees As Single, fwidth As Single) As Long
        Dim LF As LOGFONT

        ' OBJ_FONT asks for the font currently selected into hdc.
        GetObject_Font(GetCurrentObject(hdc, OBJ_FONT), Len(LF), LF)
        ' LOGFONT angles are in tenths of a degree, so 90 degrees becomes 900. Orientation is set
        ' to the same value so each glyph turns with the baseline.
        LF.lfEscapement = CInt(10 * Degrees)
        LF.lfOrientation = LF.lfEscapement

        Dim tm As TEXTMETRIC
        If fwidth <> 0 Then
            '平均文字幅を取得
            GetTextMetricsA(hdc, tm.tmHeight)
            ' fwidth is a percentage of the average character width of the font in hdc. For
            ' example, 50 with tmAveCharWidth 8 gives an lfWidth of 4.
            LF.lfWidth = tm.tmAveCharWidth * fwidth / 100
        ElseIf pubSetFontWidth Then
            GetTextMetricsA(hdc, tm.tmHeight)
            LF.lfWidth = tm.tmAveCharWidth
        End If

        ' The caller receives a new font handle and must select it and delete it.
        Return CreateFontIndirectA(LF.lfHeight)
    End Function

    '新しいフォントを作成する（回転と文字幅）
    Public Function ModifyFont(hFont As Integer, Degrees As Single, fWidth As Single) As Integer
        Dim MainDC, hOldFont As Integer
        Dim f As LOGFONT
        Dim tm As TEXTMETRIC

        ' A screen-compatible memory DC is created only so the font can be selected and its
        ' metrics read.
        MainDC = CreateCompatibleDC(0)
        hOldFont = SelectObject(MainDC, hFont)

        GetObject_Font(GetCurrentObject(MainDC, OBJ_FONT), Len(f), f)
        f.lfEscapement = CInt(10 * Degrees)
        f.lfOrientation = f.lfEscapement

        If fWidth <> 0 Then
            '平均文字幅を取得
            GetTextMetricsA(MainDC, tm.tmHeight)
            f.lfWidth = tm.tmAveCharWidth * fWidth / 100
        ElseIf pubSetFontWidth Then
            '平均文字幅を取得
            GetTextMetricsA(MainDC, tm.tmHeight)
            f.lfWidth = tm.tmAveCharWidth
        End If

        ' The original font is selected back before the DC is deleted, so hFont stays owned by the
        ' caller and is not destroyed here.
        SelectObject(MainDC, hOldFont)
        DeleteDC(MainDC)

        Return CreateFontIndirectA(f.lfHeight)
    End Function

    Public Function GetFontRotation(hdc As Integer) As Single
        Dim f As LOGFONT
        GetObject_Font(GetCurrentObject(hdc, OBJ_FONT), Len(f), f)

        ' Converts tenths of a degree back to degrees, so 450 gives 45.
        Return f.lfEscapement / 10
    End Function

    Public Function Point2PixelY(Y As Single) As Single
        ' A point is 1/72 inch. At 96 dots per inch, 12 pt becomes 16 pixels.
        Return Y / 72 * pubLogPixelsY
    End Function

    Public Function Pixel2PointY(Y As Single) As Single
        ' Inverse of Point2PixelY: at 96 dots per inch, 16 pixels give 12 pt.
        Return (Y * 72) / pubLogPixelsY
    End Function

    Public Function IRect(X1 As Single, Y1 As Single, X2 As Single, Y2 As Single) As Rectangle
        ' Orders the corners so width and height are never negative. For example, (10, 20) and (4,
        ' 5) give a rectangle at (4, 5) with size 6 by 15.
        If X1 < X2 Then
            If Y1 < Y2 Then
                IRect = New Rectangle(CInt2(X1), CInt2(Y1), CInt2(X2 - X1), CInt2(Y2 - Y1))
            Else
                IRect = New Rectangle(CInt2(X1), CInt2(Y2), CInt2(X2 - X1), CInt2(Y1 - Y2))
            End If
        ElseIf Y1 < Y2 Then
            IRect = New Rectangle(CInt2(X2), CInt2(Y1), CInt2(X1 - X2), CInt2(Y2 - Y1))
        Else
            IRect = New Rectangle(CInt2(X2), CInt2(Y2), CInt2(X1 - X2), CInt2(Y1 - Y2))
        End If
    End Function

    'ドットパターンのイメージを描画する
    Public Sub DrawButtonImage(e As System.Windows.Forms.PaintEventArgs, im As Image, colTransparent As Color, c As System.Windows.Forms.Control)

        Dim g As Graphics
        Dim imAttr As New Imaging.ImageAttributes
        Dim h As Integer
        Dim v As Integer
        Dim s As Integer
        Dim sh As Integer
        Dim i As Integer

        g = e.Graphics

        s = im.Width
        sh = im.Height
        ' Centre the image in the control.
        h = (c.ClientRectangle.Width - s) \ 2
        v = (c.ClientRectangle.Height - sh) \ 2

        ' A checked radio button, or the left mouse button being held, gives a pressed look. The
        ' image shifts 1 pixel right and down and loses 1 pixel of its right and bottom edge.
        If TypeOf c Is RadioButton AndAlso (DirectCast(c, RadioButton).Checked Or Control.MouseButtons = Windows.Forms.MouseButtons.Left) Then
            i = 1
        End If

        If c.Enabled Then
            '透過色を指定
            imAttr.SetColorKey(colTransparent, colTransparent)

            '指定した位置に作成したイメージを描画
            g.DrawImage(im, New Rectangle(h + i, v + i, s - i, sh - i), 0, 0, s - i, sh - i, GraphicsUnit.Pixel, imAttr)
        Else

            ' For a disabled control, a greyed copy is rendered into a temporary bitmap of the
            ' same size.
            Dim bmp As New Bitmap(s, sh)
            Dim g2 As Graphics

            g2 = System.Drawing.Graphics.FromImage(bmp)


            ControlPaint.DrawImageDisabled(g2, im, 0, 0, SystemColors.ButtonFace)
            g2.Dispose()
            g2 = Nothing

            Dim t As Color

            ' The top-left pixel of the greyed copy is taken as the background colour and keyed
            ' out.
            t = bmp.GetPixel(0, 0)
            imAttr.SetColorKey(t, t)

            '指定した位置に作成したイメージを描画
            g.DrawImage(bmp, New Rectangle(h + i, v + i, s - i, sh - i), 0, 0, s - i, sh - i, GraphicsUnit.Pixel, imAttr)
            bmp.Dispose()
        End If

        g = Nothing
    End Sub

    'ドットパターンのイメージを描画する
    Public Sub DrawButtonImage(e As DrawItemEventArgs, im As Image, colTransparent As Color)

        Dim g As Graphics


        Dim r As Rectangle
        Dim i As Integer
        Dim v As Integer
        Dim s As Integer
        Dim sh As Integer
        Dim h As Integer

        g = e.Graphics
        r = e.Bounds

        s = im.Width
        sh = im.Height
        ' Centres the image inside the item's bounds, offset by the bounds' own position.
        h = e.Bounds.X + (e.Bounds.Width - s) \ 2
        v = e.Bounds.Y + (e.Bounds.Height - sh) \ 2

        Dim imAttr As New Imaging.ImageAttributes
        ' i is never set in this overload, so the image is drawn at its centred position without a
        ' pressed offset.
        If (e.State And DrawItemState.Disabled) > 0 Then
            ' The item background is painted first so earlier content does not show around the
            ' image.
            g.FillRectangle(SystemBrushes.Control, e.Bounds)

            Dim bmp As New Bitmap(s, sh)
            Dim g2 As Graphics

            g2 = System.Drawing.Graphics.FromImage(bmp)

            ControlPaint.DrawImageDisabled(g2, im, 0, 0, SystemColors.ButtonFace)
            g2.Dispose()
            g2 = Nothing

            Dim c As Color

            c = bmp.GetPixel(0, 0)
            imAttr.SetColorKey(c, c)

            ' The greyed bitmap is drawn with its top-left pixel colour keyed out, as in the
            ' control overload.
            g.DrawImage(bmp, New Rectangle(h + i, v + i, s, sh), 0, 0, s, sh, GraphicsUnit.Pixel, imAttr)
            bmp.Dispose()
        Else
            ' Enabled items get the window background colour, and the image is drawn with
            ' colTransparent keyed out.
            g.FillRectangle(SystemBrushes.Window, e.Bounds)

            '透過色を指定
            imAttr.SetColorKey(colTransparent, colTransparent)

            '指定した位置に作成したイメージを描画
            g.DrawImage(im, New Rectangle(h + i, v + i, s, sh), 0, 0, s, sh, GraphicsUnit.Pixel, imAttr)
        End If

        If (e.State And SIF_TRACKPOS) > 0 Then
            r.Inflate(-1, -1)
            Dim p As New Pen(SystemColors.WindowText, 1)
            p.DashStyle = Drawing2D.DashStyle.Dot
            g.DrawRectangle(p, r)
            p.Dispose()
        End If

        g = Nothing
    End Sub

    Public Sub DrawButtonImageForMarker(e As DrawItemEventArgs, c As ComboBox, Optional nBaseIndex As Integer = 0)
        Dim nIndex As Integer
        ' nBaseIndex shifts the list index, so a combo box whose first entry is not "なし" still
        ' maps its items to the right markers.
        nIndex = e.Index + nBaseIndex

        ' Index 0 and 23 draw centred text. Indexes 1 to 22 draw a marker bitmap with white as the
        ' transparent colour. Any other index draws nothing.
        Select Case nIndex
            Case 0
                Dim s As String
                Dim sz As SizeF
                s = "なし"
                sz = e.Graphics.MeasureString(s, e.Font)
                e.Graphics.DrawString(s, e.Font, SystemBrushes.WindowText, e.Bounds.X + (e.Bounds.Width - sz.Width) / 2, e.Bounds.Y + (e.Bounds.Height - sz.Height) / 2)
            Case 1
                DrawButtonImage(e, My.Resources.MK_RECT, Color.White)
            Case 2
                DrawButtonImage(e, My.Resources.MK_CIRCLE, Color.White)
            Case 3
                DrawButtonImage(e, My.Resources.MK_TRIUP, Color.White)
            Case 4
                DrawButtonImage(e, My.Resources.MK_TRIDOWN, Color.White)
            Case 5
                DrawButtonImage(e, My.Resources.MK_TRILEFT, Color.White)
            Case 6
                DrawButtonImage(e, My.Resources.MK_TRIRIGHT, Color.White)
            Case 7
                DrawButtonImage(e, My.Resources.MK_RHOMBUS, Color.White)
            Case 8
                DrawButtonImage(e, My.Resources.MK_X, Color.White)
            Case 9
                DrawButtonImage(e, My.Resources.MK_PLUS, Color.White)
            Case 10
                DrawButtonImage(e, My.Resources.MK_DBL_CIRCLE, Color.White)
            Case 11
                DrawButtonImage(e, My.Resources.MK_CIRCLE_X, Color.White)
            Case 12
                DrawButtonImage(e, My.Resources.MK_CIRCLE_PLUS, Color.White)
            Case 13
                DrawButtonImage(e, My.Resources.MK_DBL_RECT, Color.White)
            Case 14
                DrawButtonImage(e, My.Resources.MK_RECT_X, Color.White)
            Case 15
                DrawButtonImage(e, My.Resources.MK_RECT_PLUS, Color.White)
            Case 16
                DrawButtonImage(e, My.Resources.MK_RECT_RHOMBUS, Color.White)
            Case 17
                DrawButtonImage(e, My.Resources.MK_UPENTA, Color.White)
            Case 18
                DrawButtonImage(e, My.Resources.MK_DPENTA, Color.White)
            Case 19
                DrawButtonImage(e, My.Resources.MK_LPENTA, Color.White)
            Case 20
                DrawButtonImage(e, My.Resources.MK_RPENTA, Color.White)
            Case 21
                DrawButtonImage(e, My.Resources.MK_VHEXA, Color.White)
            Case 22
                DrawButtonImage(e, My.Resources.MK_HHEXA, Color.White)
            Case 23
                Dim s As String
                Dim sz As SizeF
                s = "その他"
                sz = e.Graphics.MeasureString(s, e.Font)
                e.Graphics.DrawString(s, e.Font, SystemBrushes.WindowText, e.Bounds.X + (e.Bounds.Width - sz.Width) / 2, e.Bounds.Y + (e.Bounds.Height - sz.Height) / 2)
        End Select
    End Sub


End Module
