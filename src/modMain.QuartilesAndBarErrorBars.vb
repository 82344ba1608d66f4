' Helpers for the drawing module. They link two given figures into a closed four-part donut
' outline, build error-bar line segments for vertical and horizontal bars, and compute a median,
' quartiles and 1.5×IQR whisker limits after an in-place quicksort. The rest are small color,
' number-text, escaping, encoding and lookup utilities. Figures built here follow one pattern:
' each is inserted before mSentinel with AddMfItemBefore, styled with CopyStyle, filled with
' AddData, finished with CalcPoints and attached to a group through Children and MfParent. The
' lookups scan the per-page lists in MfCollection(iPage).
Option Strict Off
Option Explicit On

Imports System.Math

Partial Module modMain
	
	
	
	''' <summary>
	''' Builds two connector lines: m2 joins the end of m to the start of m3, and m4 joins the end
	''' of m3 back to the start of m, giving the chain m→m2→m3→m4. m2 and m4 are passed ByVal and
	''' replaced with new objects, so the caller's variables still hold their old values. All four
	''' figures become children of gg, but they enter the sentinel list only when bAddItem is True.
	''' </summary>
	Private Sub CompleteDonut(ByVal gg As MfMake, ByVal mStyle As MfMake, ByVal mSentinel As MfMake, ByVal m As MfMake, ByVal m2 As MfMake, ByVal m3 As MfMake, ByVal m4 As MfMake, ByVal bAddItem As Boolean)
		
		
		m2 = New MfMake
		CopyStyle(m2, mStyle)
		With m2
			.FigType = modMain.FigTypeConstants.FIG_LINE
			.AddData(m.TermX, m.TermY)
			.AddData(m3.StartX, m3.StartY)
			.CalcPoints()
			.MfParent = gg
		End With
		
		m4 = New MfMake
		CopyStyle(m4, mStyle)
		With m4
			.FigType = modMain.FigTypeConstants.FIG_LINE
			.AddData(m3.TermX, m3.TermY)
			.AddData(m.StartX, m.StartY)
			.CalcPoints()
			.MfParent = gg
		End With
		
		m.MfNext = m2
		m2.MfNext = m3
		m3.MfNext = m4
		m4.MfPrev = m3
		m3.MfPrev = m2
		m2.MfPrev = m
		' m is marked closed and recalculated only after the links to the connector lines are set.
		m.Closed = True
		m.CalcPoints()
		
		If bAddItem = True Then
			AddMfItemBefore(m, mSentinel)
			AddMfItemBefore(m2, mSentinel)
			AddMfItemBefore(m3, mSentinel)
			AddMfItemBefore(m4, mSentinel)
		End If
		
		Call gg.Children.Add(m)
		Call gg.Children.Add(m2)
		Call gg.Children.Add(m3)
		Call gg.Children.Add(m4)
		
	End Sub
	
	''' <summary>
	''' Clamps a color channel to 0..255, so -5 gives 0, 300 gives 255 and 128 stays 128.
	''' </summary>
	Public Function RGBElement(ByVal n As Integer) As Integer
		If n < 0 Then
			RGBElement = 0
		ElseIf n > 255 Then 
			RGBElement = 255
		Else
			RGBElement = n
		End If
	End Function
	
	''' <summary>
	''' Same clamp for a Single. CInt rounds half to even, so 2.5 gives 2 and 127.5 gives 128.
	''' </summary>
	Public Function RGBElement(ByVal v As Single) As Integer
		If v < 0! Then
			RGBElement = 0
		ElseIf v > 255! Then 
			RGBElement = 255
		Else
			RGBElement = CInt(v)
		End If
	End Function
	
	
	
	''' <summary>
	''' t is a page list wrapped in commas, such as ",3,1,". The loop rebuilds it in ascending order
	''' as ",1,3,", keeping only pages 1..501 and each page once. If the rebuilt text differs, the
	''' user is asked whether to sort: Cancel sets t to "", any answer other than Yes leaves t as it
	''' was, and Yes replaces t with the sorted list.
	''' </summary>
	Public Sub CheckPageSequential(ByRef t As String)
		
		Dim tt As String
		Dim n As Integer
		
		tt = ","
		For n = 1 To 501
			' Searching for ",n," with commas on both sides keeps 1 from matching inside ",11,".
			If InStr(t, "," & n & ",") > 0 Then
				tt = tt & n & ","
			End If
		Next 
		
		If tt <> t Then
			Select Case GMsgBox("ページが小さい順になっていません。<BR>小さい順に並べ替えて実行しますか。", MsgBoxStyle.YesNoCancel, "", Nothing, 0)
				Case MsgBoxResult.Cancel
					t = ""
					Exit Sub
				Case Is <> MsgBoxResult.Yes
					Exit Sub
			End Select
			t = tt
		End If
		
	End Sub
	
	''' <summary>
	''' Returns the decimal text of 10^i: 3 gives "1000", -3 gives "0." &amp; "00" &amp; "1" =
	''' "0.001", and 0 gives "1".
	''' </summary>
	Public Function LogStr(ByVal i As Integer) As String
		
		Select Case i
			Case Is > 0
				LogStr = "1" & StrDup(i, "0")
			Case Is < 0
				LogStr = "0." & StrDup(0 - i - 1, "0") & "1"
			Case Else
				LogStr = "1"
		End Select
		
	End Function
	
	
	''' <summary>
	''' Escapes straight double quotes, vertical bars and curly left and right quotes as backslash
	''' tokens. If Replace throws, the exception is swallowed and the function returns Nothing.
	''' </summary>
	Public Function DbqEncode(ByVal strCaption As String) As String
		
		Try
			DbqEncode = Replace(strCaption, """", "\dbq\")
			DbqEncode = Replace(DbqEncode, "|", "\vspl\")
			DbqEncode = Replace(DbqEncode, ChrW(&H201C), "\dbql\")
			DbqEncode = Replace(DbqEncode, ChrW(&H201D), "\dbqr\")
		Catch ex As Exception
		End Try
		
	End Function
	
	''' <summary>
	''' Reverses the DbqEncode tokens. It also turns \lft\ and \rgt\ into &lt; and &gt;, which
	''' DbqEncode never produces.
	''' </summary>
	Public Function DbqDecode(ByVal strCaption As String) As String
		
		Try
			DbqDecode = Replace(strCaption, "\dbq\", """")
			DbqDecode = Replace(DbqDecode, "\vspl\", "|")
			DbqDecode = Replace(DbqDecode, "\lft\", "<")
			DbqDecode = Replace(DbqDecode, "\rgt\", ">")
			DbqDecode = Replace(DbqDecode, "\dbql\", ChrW(&H201C))
			DbqDecode = Replace(DbqDecode, "\dbqr\", ChrW(&H201D))
		Catch ex As Exception
		End Try
		
	End Function
	
	''' <summary>
	''' Uses Shift_JIS when the runtime can resolve that name, and falls back to Encoding.Default
	''' when GetEncoding throws.
	''' </summary>
	Public Function EncodingShiftJIS() As System.Text.Encoding
		
		Try
			EncodingShiftJIS = System.Text.Encoding.GetEncoding("Shift_JIS")
		Catch ex As Exception
			EncodingShiftJIS = System.Text.Encoding.Default
		End Try
		
	End Function

    ''' <summary>
    ''' Sets Operated on the direct children of m only. Nested groups below them are left unchanged.
    ''' </summary>
    Public Sub GroupOperated(ByVal m As MfMake, ByVal bOperated As Boolean)

        If m.ChildrenCount() <> 0 Then
            Dim mm As MfMake
            For Each mm In m.Children
                mm.Operated = bOperated
            Next mm
        End If

    End Sub

    ''' <summary>
    ''' Returns the last top-level axis group on the page, scanning the 1-based collection from its
    ''' end. The group must span the same vertical range as m within C_INSERTLIMIT at both ends, and
    ''' its horizontal range must overlap m's. Returns Nothing when no group qualifies.
    ''' </summary>
    Public Function FindAxisY(ByVal m As MfMake, ByVal iPage As Integer) As MfMake

        Dim i As Integer
        Dim mg As MfMake

        With m
            Dim xMin As Single = .MinX()
            Dim xMax As Single = .MaxX()
            Dim yMin As Single = .MinY()
            Dim yMax As Single = .MaxY()
            For i = MfCollection(iPage).Count To 1 Step -1
                mg = MfCollection(iPage)(i)
                With mg
                    If .NoParent AndAlso .FigType = modMain.FigTypeConstants.FIG_GROUP AndAlso .FundType = GROUP_AXIS Then
                        If Math.Abs(.MinY() - yMin) <= C_INSERTLIMIT AndAlso Math.Abs(.MaxY() - yMax) <= C_INSERTLIMIT AndAlso .MinX() <= xMax AndAlso .MaxX() >= xMin Then
                            FindAxisY = mg
                            Exit Function
                        End If
                    End If
                End With
            Next
        End With

        FindAxisY = Nothing

    End Function



    ''' <summary>
    ''' Median of nCount already sorted values starting at nMinIndex. With nMinIndex 0, a count of 5
    ''' takes v(2), and a count of 4 averages v(2) and v(1).
    ''' </summary>
    Private Function Median(ByVal v() As Single, ByVal nMinIndex As Integer, ByVal nCount As Integer) As Single

        If (nCount Mod 2) = 1 Then
            Median = v(nMinIndex + ((nCount - 1) \ 2))
        Else
            Median = 0.5 * (v(nMinIndex + (nCount \ 2)) + v(nMinIndex + (nCount \ 2) - 1))
        End If

    End Function

    ''' <summary>
    ''' Sorts a(iFirst..iLast) ascending in place. The pivot is the middle element. i moves up past
    ''' smaller values and j moves down past larger ones, and the two swap until they cross. Each
    ''' side that still holds more than one element is then sorted recursively.
    ''' </summary>
    Public Sub QSort(ByRef a() As Single, ByVal iFirst As Integer, ByVal iLast As Integer) 'ソートするデータ, 最初の添字, 最後の添字

        Dim h As Single
        Dim i, j As Integer

        h = a(Int((iFirst + iLast) / 2))
        i = iFirst
        j = iLast
        Do
            Do While a(i) < h
                i = i + 1
            Loop
            Do While h < a(j)
                j = j - 1
            Loop
            If (i >= j) Then
                Exit Do
            End If
            Dim swap As Single = a(i)
            a(i) = a(j)
            a(j) = swap

            i = i + 1
            j = j - 1
        Loop
        If (iFirst < (i - 1)) Then
            QSort(a, iFirst, i - 1)
        End If
        If ((j + 1) < iLast) Then
            QSort(a, j + 1, iLast)
        End If

    End Sub


    ''' <summary>
    ''' vdata is passed ByVal, but arrays are reference types, so QSort sorts the caller's array in
    ''' place. nCalcQTL chooses the quartile rule: 0, 1, 2, or anything else.
    ''' </summary>
    Public Sub GetQuartile(ByVal vdata() As Single, ByVal vnum As Integer, _
        ByRef vvalmed As Single, ByRef vvalq1 As Single, ByRef vvalq3 As Single, ByRef vvalminlim As Single, ByRef vvalmaxlim As Single, ByVal nCalcQTL As Integer)
        Dim wk, intpart, qiqr As Single

        QSort(vdata, 0, vnum - 1)

        vvalmed = Median(vdata, 0, vnum)

        Select Case nCalcQTL
            Case 0
                'JISでの定義
                If vnum Mod 2 = 1 Then
                    vvalq1 = Median(vdata, 0, (vnum - 1) \ 2)
                    vvalq3 = (Median(vdata, (vnum + 1) \ 2, (vnum - 1) \ 2))
                Else
                    vvalq1 = Median(vdata, 0, vnum \ 2)
                    vvalq3 = Median(vdata, vnum \ 2, vnum \ 2)
                End If
            Case 1
                ' With an odd count, both halves include the median. For 7 values, q1 averages
                ' vdata(1) and vdata(2), and q3 averages vdata(4) and vdata(5). An even count is
                ' handled the same way as in case 0.
                If vnum Mod 2 = 1 Then
                    '数理統計学
                    vvalq1 = Median(vdata, 0, (vnum + 1) \ 2)
                    vvalq3 = (Median(vdata, (vnum - 1) \ 2, (vnum + 1) \ 2))
                Else
                    vvalq1 = Median(vdata, 0, vnum \ 2)
                    vvalq3 = Median(vdata, vnum \ 2, vnum \ 2)
                End If
            Case 2
                'R type 7
                wk = (vnum - 1) / 4
                intpart = Int(wk)
                If intpart = wk Then
                    vvalq1 = vdata(intpart)
                Else
                    vvalq1 = (wk - intpart) * vdata(CInt(intpart + 1)) + (intpart + 1 - wk) * vdata(CInt(intpart))
                End If
                wk = ((vnum - 1) * 3) / 4
                intpart = Int(wk)
                If intpart = wk Then
                    vvalq3 = vdata(intpart)
                Else
                    vvalq3 = (wk - intpart) * vdata(CInt(intpart + 1)) + (intpart + 1 - wk) * vdata(CInt(intpart))
                End If
            Case Else
                'Excel
                wk = (vnum + 1) / 4 - 1
                If wk < 0 Then wk = 0
                intpart = Int(wk)
                If intpart = wk Then
                    vvalq1 = vdata(intpart)
                Else
                    vvalq1 = (wk - intpart) * vdata(CInt(intpart + 1)) + (intpart + 1 - wk) * vdata(CInt(intpart))
                End If
                wk = ((vnum + 1) * 3) / 4 - 1
                intpart = Int(wk)
                If intpart = wk Then
                    vvalq3 = vdata(intpart)
                Else
                    vvalq3 = (wk - intpart) * vdata(CInt(intpart + 1)) + (intpart + 1 - wk) * vdata(CInt(intpart))
                End If
        End Select

        ' Whisker limits lie 1.5 interquartile ranges beyond the quartiles. With q1=10 and q3=20,
        ' the limits are -5 and 35.
        qiqr = vvalq3 - vvalq1
        vvalminlim = vvalq1 - 1.5 * qiqr
        vvalmaxlim = vvalq3 + 1.5 * qiqr

    End Sub

    ''' <summary>
    ''' Draws the error bar of a vertical bar centered at xmid. Style 1 draws one stem from the bar
    ''' value yv to a single end, yu1 or yu2, with a cap of half-width xsdw there. Style 2 draws a
    ''' stem from yu1 to yu2 with caps at both ends. Other style values draw nothing, and a zero
    ''' xsdw skips the caps.
    ''' </summary>
    Private Sub BarSDVert(ByVal mSentinel As MfMake, ByVal mLine As MfMake, ByVal bg As MfMake, ByVal nSdStyle As Integer, ByVal nNegative As Integer, _
    ByVal yu1 As Single, ByVal yu2 As Single, ByVal yv As Single, ByVal xmid As Single, ByVal xsdw As Single, ByVal nSD_dir As Integer)
        'ＳＤを追加

        Dim m As MfMake
        If nSdStyle = 1 Then 'ΙΙ
            m = New MfMake
            AddMfItemBefore(m, mSentinel)
            CopyStyle(m, mLine)
            With m
                .FigType = modMain.FigTypeConstants.FIG_LINE
                .AddData(xmid, yv)
                ' When nSD_dir is 0 or more, yu2 is chosen if nNegative is 128 and yu2 > yu1, or
                ' if nNegative is 0 and yu2 < yu1. Otherwise yu1 is chosen, which includes every
                ' other nNegative value. A negative nSD_dir swaps the chosen end.
                If (nNegative = 128 And yu2 > yu1) Or (nNegative = 0 And yu2 < yu1) Then
                    If nSD_dir >= 0 Then
                        .AddData(xmid, yu2)
                    Else
                        .AddData(xmid, yu1)
                    End If
                Else
                    If nSD_dir >= 0 Then
                        .AddData(xmid, yu1)
                    Else
                        .AddData(xmid, yu2)
                    End If
                End If
                .CalcPoints()
            End With
            bg.Children.Add(m)
            m.MfParent = bg
            If xsdw <> 0 Then
                m = New MfMake
                AddMfItemBefore(m, mSentinel)
                CopyStyle(m, mLine)
                With m
                    .FigType = modMain.FigTypeConstants.FIG_LINE
                    ' The cap uses the same end-selection test as the stem, so it always sits at
                    ' the stem's tip.
                    If (nNegative = 128 And yu2 > yu1) Or (nNegative = 0 And yu2 < yu1) Then
                        If nSD_dir >= 0 Then
                            .AddData(xmid - xsdw, yu2)
                            .AddData(xmid + xsdw, yu2)
                        Else
                            .AddData(xmid - xsdw, yu1)
                            .AddData(xmid + xsdw, yu1)
                        End If
                    Else
                        If nSD_dir >= 0 Then
                            .AddData(xmid - xsdw, yu1)
                            .AddData(xmid + xsdw, yu1)
                        Else
                            .AddData(xmid - xsdw, yu2)
                            .AddData(xmid + xsdw, yu2)
                        End If
                    End If
                    .CalcPoints()
                End With
                bg.Children.Add(m)
                m.MfParent = bg
            End If
        End If
        ' This style does not depend on nNegative or nSD_dir. Each line is inserted into the
        ' sentinel list before its style and points are set.
        If nSdStyle = 2 Then 'Ι + Ι
            m = New MfMake
            AddMfItemBefore(m, mSentinel)
            CopyStyle(m, mLine)
            With m
                .FigType = modMain.FigTypeConstants.FIG_LINE
                .AddData(xmid, yu1)
                .AddData(xmid, yu2)
                .CalcPoints()
            End With
            bg.Children.Add(m)
            m.MfParent = bg
            If xsdw <> 0 Then
                m = New MfMake
                AddMfItemBefore(m, mSentinel)
                CopyStyle(m, mLine)
                With m
                    .FigType = modMain.FigTypeConstants.FIG_LINE
                    .AddData(xmid - xsdw, yu1)
                    .AddData(xmid + xsdw, yu1)
                    .CalcPoints()
                End With
                bg.Children.Add(m)
                m.MfParent = bg
                m = New MfMake
                AddMfItemBefore(m, mSentinel)
                CopyStyle(m, mLine)
                With m
                    .FigType = modMain.FigTypeConstants.FIG_LINE
                    .AddData(xmid - xsdw, yu2)
                    .AddData(xmid + xsdw, yu2)
                    .CalcPoints()
                End With
                bg.Children.Add(m)
                m.MfParent = bg
            End If
        End If

    End Sub

    ''' <summary>
    ''' Horizontal counterpart of BarSDVert. The stem runs along ymid from xv, and the caps of
    ''' half-height ysdw are vertical.
    ''' </summary>
    Private Sub BarSDHorz(ByVal mSentinel As MfMake, ByVal mLine As MfMake, ByVal bg As MfMake, ByVal nSdStyle As Integer, ByVal nNegative As Integer, _
    ByVal xu1 As Single, ByVal xu2 As Single, ByVal xv As Single, ByVal ymid As Single, ByVal ysdw As Single, ByVal nSD_dir As Integer)
        'ＳＤを追加

        Dim m As MfMake
        If nSdStyle = 1 Then 'ｰ
            m = New MfMake
            AddMfItemBefore(m, mSentinel)
            CopyStyle(m, mLine)
            With m
                .FigType = modMain.FigTypeConstants.FIG_LINE
                .AddData(xv, ymid)
                ' Here the comparisons are reversed from the vertical case. yu2's counterpart xu2
                ' is chosen when nNegative is 128 and xu2 < xu1, or when nNegative is 0 and xu2 >
                ' xu1. A negative nSD_dir swaps the end.
                If (nNegative = 128 And xu2 < xu1) Or (nNegative = 0 And xu2 > xu1) Then
                    If nSD_dir >= 0 Then
                        .AddData(xu2, ymid)
                    Else
                        .AddData(xu1, ymid)
                    End If
                Else
                    If nSD_dir >= 0 Then
                        .AddData(xu1, ymid)
                    Else
                        .AddData(xu2, ymid)
                    End If
                End If
                .CalcPoints()
            End With
            bg.Children.Add(m)
            m.MfParent = bg
            If ysdw <> 0 Then
                m = New MfMake
                AddMfItemBefore(m, mSentinel)
                CopyStyle(m, mLine)
                With m
                    .FigType = modMain.FigTypeConstants.FIG_LINE
                    If (nNegative = 128 And xu2 < xu1) Or (nNegative = 0 And xu2 > xu1) Then
                        If nSD_dir >= 0 Then
                            .AddData(xu2, ymid - ysdw)
                            .AddData(xu2, ymid + ysdw)
                        Else
                            .AddData(xu1, ymid - ysdw)
                            .AddData(xu1, ymid + ysdw)
                        End If
                    Else
                        If nSD_dir >= 0 Then
                            .AddData(xu1, ymid - ysdw)
                            .AddData(xu1, ymid + ysdw)
                        Else
                            .AddData(xu2, ymid - ysdw)
                            .AddData(xu2, ymid + ysdw)
                        End If
                    End If
                    .CalcPoints()
                End With
                bg.Children.Add(m)
                m.MfParent = bg
            End If
        End If
        ' Full bar from xu2 to xu1, with a cap at each end when ysdw is nonzero.
        If nSdStyle = 2 Then 'ｰ + ｰ
            m = New MfMake
            AddMfItemBefore(m, mSentinel)
            CopyStyle(m, mLine)
            With m
                .FigType = modMain.FigTypeConstants.FIG_LINE
                .AddData(xu2, ymid)
                .AddData(xu1, ymid)
                .CalcPoints()
            End With
            bg.Children.Add(m)
            m.MfParent = bg
            If ysdw <> 0 Then
                m = New MfMake
                AddMfItemBefore(m, mSentinel)
                CopyStyle(m, mLine)
                With m
                    .FigType = modMain.FigTypeConstants.FIG_LINE
                    .AddData(xu2, ymid - ysdw)
                    .AddData(xu2, ymid + ysdw)
                    .CalcPoints()
                End With
                bg.Children.Add(m)
                m.MfParent = bg
                m = New MfMake
                AddMfItemBefore(m, mSentinel)
                CopyStyle(m, mLine)
                With m
                    .FigType = modMain.FigTypeConstants.FIG_LINE
                    .AddData(xu1, ymid - ysdw)
                    .AddData(xu1, ymid + ysdw)
                    .CalcPoints()
                End With
                bg.Children.Add(m)
                m.MfParent = bg
            End If
        End If

    End Sub

    ''' <summary>
    ''' Truncates toward zero: 2.7 gives 2 and -2.7 gives -2.
    ''' </summary>
    Public Function IntPM(ByVal d As Double) As Integer
        IntPM = Sign(d) * Int(Abs(d))
    End Function

    ''' <summary>
    ''' c packs red in the low byte, green in the next and blue in the third. Each channel is
    ''' multiplied by x and passed through Limit with the bounds 0 and 255. For example,
    ''' RGB(200,100,50) with x=0.5 gives channel values 100, 50 and 25 before RGB repacks them.
    ''' </summary>
    Public Function Darken(ByVal c As Integer, ByVal x As Single) As Integer
        Dim r As Integer
        Dim g As Integer
        Dim b As Integer
        r = Limit((c And &HFF&) * x, 0, 255)
        g = Limit(((c And &HFF00&) \ &H100&) * x, 0, 255)
        b = Limit(((c And &HFF0000) \ &H10000) * x, 0, 255)
        Darken = RGB(r, g, b)
    End Function

    ''' <summary>
    ''' Returns the first figure on the page, scanning from the start, whose ObjectName matches
    ''' SourceName ignoring case. Figures with an empty or Nothing name are skipped, and the
    ''' function returns Nothing when nothing matches.
    ''' </summary>
    Public Function FindSourceTable(ByVal iPage As Integer, ByVal SourceName As String) As MfMake


        Dim m As MfMake

        For Each m In MfCollection(iPage)
            With m
                If Not (String.IsNullOrEmpty(.ObjectName)) AndAlso .ObjectName.ToUpper = SourceName.ToUpper Then
                    FindSourceTable = m
                    Exit Function
                End If
            End With
        Next m

        FindSourceTable = Nothing

    End Function

    ''' <summary>
    ''' Text color for a label: the window text color when enabled, gray text when disabled.
    ''' </summary>
    Public Function LabelForeColor(ByVal bEnabled As Boolean) As System.Drawing.Color

        If bEnabled = True Then
            LabelForeColor = System.Drawing.SystemColors.WindowText
        Else
            LabelForeColor = System.Drawing.SystemColors.GrayText
        End If

    End Function

    ''' <summary>
    ''' Background for a text box: the window color when enabled, the control color when disabled.
    ''' </summary>
    Public Function TextBackColor(ByVal bEnabled As Boolean) As System.Drawing.Color

        If bEnabled = True Then
            TextBackColor = System.Drawing.SystemColors.Window
        Else
            TextBackColor = System.Drawing.SystemColors.Control
        End If

    End Function


End Module
