' Sets up the fonts used for drawing and for PostScript output, and builds patterned line effects
' as point lists. Both SetFont overloads build a System.Drawing font from name, charset, point
' size and style flags, store a copy in sctl and turn another copy into a GDI handle. The Integer
' overload selects a font derived from that handle into hdc, or into hdc_ref when hdc is 0; the
' MfCompDC overload acts only when hdc is nonzero. Handles stay selected in the class fields until
' a later call with Mode 1 or 2 restores and deletes them. The saw, double and wave routines send
' computed points to AddData, and the parameter helpers consume comma-separated text passed ByRef.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Convert
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.Runtime.InteropServices


Partial Friend Class MfMake
    ''' <summary>
    ''' Font handle the Integer overload of SetFont keeps selected in the output hdc; hFontDCOld is
    ''' the handle it replaced, put back during cleanup.
    ''' </summary>
    Dim hFontDC As Integer
    Dim hFontDCOld As Integer
    ''' <summary>
    ''' Same pair for the reference DC, used when that overload is called with hdc = 0.
    ''' </summary>
    Dim hFontRef As Integer
    Dim hFontRefOld As Integer
    ''' <summary>
    ''' Handles owned by the MfCompDC overload, so its cleanup never touches the fields above.
    ''' </summary>
    Dim hFontCompDC As Integer
    Dim hFontCompDCOld As Integer


    Private Sub SetFont(ByVal hdc As Integer, ByVal hdc_ref As Integer, ByVal cs As Integer, ByVal fn As String, ByVal Mode As Integer, ByVal fontfactor As Single, ByVal fBold As Boolean, ByVal fItalic As Boolean, ByVal fUnder As Boolean, ByVal fStrike As Boolean, ByVal fWidth As Single)
        Dim hfnt As Integer
        Dim fs As FontStyle
        Dim TargetFont As Font

        ' sctl is created on first use so its Font can be disposed and replaced below.
        If sctl Is Nothing Then sctl = New MfStr

        ' Style flags are ORed together, so bold plus italic gives Bold Or Italic.
        fs = FontStyle.Regular
        If fBold Then
            fs = fs Or FontStyle.Bold
        End If
        If fItalic Then
            fs = fs Or FontStyle.Italic
        End If
        If fUnder Then
            fs = fs Or FontStyle.Underline
        End If
        If fStrike Then
            fs = fs Or FontStyle.Strikeout
        End If

        ' The previous font in sctl is disposed before being overwritten, so each call holds at
        ' most one live font there.
        If Not sctl.Font Is Nothing Then
            sctl.Font.Dispose()
        End If
        ' A name matching "@*" passes True as gdiVerticalFont, giving a vertical-text GDI font; cs
        ' is converted to the Byte charset argument.
        If fn Like "@*" Then
            ' Two separate Font objects are made: TargetFont only feeds ToHfont and is disposed at
            ' the end, while sctl keeps its own.
            TargetFont = New Font(fn, fontfactor, fs, GraphicsUnit.Point, cs, True)
            sctl.Font = New Font(fn, fontfactor, fs, GraphicsUnit.Point, cs, True)
        Else
            TargetFont = New Font(fn, fontfactor, fs, GraphicsUnit.Point, cs)
            sctl.Font = New Font(fn, fontfactor, fs, GraphicsUnit.Point, cs)
        End If

        With sctl
            .FontName = fn
            .FontCharset = cs
            .FontSize = fontfactor
            .FontStyle = fs
            .TextOutColor = TextOutColor
        End With

        ' ToHfont creates a new GDI handle owned by this Sub; every path deletes it after the
        ' branch below.
        hfnt = TargetFont.ToHfont.ToInt32

        If hdc <> 0 Then

            ' Mode 0 skips this cleanup, Mode 1 cleans up and then selects a new font, and Mode 2
            ' only cleans up. A Mode 0 call leaves the earlier hFontDC selected and never deletes it.
            If (Mode > 0) Then
                If hFontDCOld Then
                    SelectObject(hdc, hFontDCOld)
                End If
                If hFontDC Then
                    DeleteObject(hFontDC)
                End If
            End If

            hFontDC = 0
            hFontDCOld = 0
            ' The drop-shadow font is deleted whenever hdc is nonzero, whatever the Mode, and is
            ' rebuilt below only if Mode is below 2 and DropShadowMode is set.
            If hFontDropShadow Then
                DeleteObject(hFontDropShadow)
                hFontDropShadow = 0
            End If

            If (Mode < 2) Then
                ' The handle ModifyFont returns from hfnt, FontEscapement and fWidth is the one
                ' left selected; hfnt itself does not outlive this call.
                hFontDC = ModifyFont(hfnt, FontEscapement, fWidth)
                hFontDCOld = SelectObject(hdc, hFontDC)

                If DropShadowMode Then
                    hFontDropShadow = ModifyFont(hfnt, FontEscapement, fWidth)
                End If
            End If
            ' With an EPS file open, three lines are written; for example fontfactor 10 with ppEPS
            ' 2 writes "20 scalefont" after the findfont line.
            If fidEPS Then
                PrintLine(fidEPS, "/" & EPSFont(fn, cs, fBold, fItalic) + " findfont")
                PrintLine(fidEPS, fontfactor * ppEPS & " scalefont")
                PrintLine(fidEPS, "setfont")
            End If
        Else
            ' bFontRotated is cleared on every reference-DC call and set only when the 270
            ' rotation path is taken.
            bFontRotated = False
            If Mode > 0 Then
                If hFontRefOld Then
                    SelectObject(hdc_ref, hFontRefOld)
                End If
                If hFontRef Then
                    DeleteObject(hFontRef)
                End If
            End If

            hFontRef = 0
            hFontRefOld = 0

            If Mode < 2 Then
                ' hfnt is deleted at the end of this Sub. Both branches below select it back out
                ' of hdc_ref before that happens: hFontRefOld is restored, or hFontRef is selected.
                hFontRefOld = SelectObject(hdc_ref, hfnt)
                ' A rotated font is built with 270 only when FontEscapement is nonzero and
                ' pubFontCalcRotation is set; otherwise 0 is passed.
                If FontEscapement <> 0.0 Then
                    If pubFontCalcRotation Then
                        hFontRef = CreateFontFromDC(hdc_ref, 270, fWidth)
                        bFontRotated = True
                    Else
                        hFontRef = CreateFontFromDC(hdc_ref, 0, fWidth)
                    End If
                Else
                    hFontRef = CreateFontFromDC(hdc_ref, 0, fWidth)
                End If

                ' If CreateFontFromDC fails, the original font goes back into hdc_ref and
                ' hFontRefOld is zeroed so a later cleanup does not select it again.
                If hFontRef = 0 Then
                    SelectObject(hdc_ref, hFontRefOld)
                    hFontRefOld = 0
                Else
                    SelectObject(hdc_ref, hFontRef)
                End If
            End If
        End If
        ' Runs on every path, including hdc = 0 with Mode 2, so no GDI handle from ToHfont is left
        ' behind.
        DeleteObject(hfnt)
        TargetFont.Dispose()
    End Sub

    ''' <summary>
    ''' This overload keeps its own handles in hFontCompDC and hFontCompDCOld, apart from hFontDC
    ''' and hFontDCOld. It changes nothing in a DC when hdc is 0, and it does not use hdc_ref.
    ''' </summary>
    Private Sub SetFont(ByVal hdc As Integer, ByVal hdc_ref As MfCompDC, ByVal cs As Integer, ByVal fn As String, ByVal Mode As Integer, ByVal fontfactor As Single, ByVal fBold As Boolean, ByVal fItalic As Boolean, ByVal fUnder As Boolean, ByVal fStrike As Boolean, ByVal fWidth As Single)

        Dim hfnt As Integer
        Dim fs As FontStyle
        Dim TargetFont As Font

        If sctl Is Nothing Then sctl = New MfStr

        fs = FontStyle.Regular
        If (fBold) Then fs = fs Or FontStyle.Bold
        If (fItalic) Then fs = fs Or FontStyle.Italic
        If (fUnder) Then fs = fs Or FontStyle.Underline
        If (fStrike) Then fs = fs Or FontStyle.Strikeout

        If Not (sctl.Font Is Nothing) Then sctl.Font.Dispose()

        If fn Like "@*" Then
            TargetFont = New Font(fn, fontfactor, fs, GraphicsUnit.Point, cs, True)
            sctl.Font = New Font(fn, fontfactor, fs, GraphicsUnit.Point, cs, True)
        Else
            TargetFont = New Font(fn, fontfactor, fs, GraphicsUnit.Point, cs)
            sctl.Font = New Font(fn, fontfactor, fs, GraphicsUnit.Point, cs)
        End If
        With sctl
            .FontName = fn
            .FontCharset = cs
            .FontSize = fontfactor
            .FontStyle = fs
            .TextOutColor = TextOutColor
            ' Unlike the Integer overload, this one also records fWidth in sctl.
            .FontWidth = fWidth
        End With

        hfnt = TargetFont.ToHfont.ToInt32

        ' A nonzero Integer converts to True, so this is the same test as hdc <> 0.
        If hdc Then

            If Mode > 0 Then
                'Cleanup
                If hFontCompDCOld Then SelectObject(hdc, hFontCompDCOld)
                If hFontCompDC Then DeleteObject(hFontCompDC)
            End If

            ' Cleared in every Mode; with Mode 0 the previous handles are dropped without being
            ' restored or deleted.
            hFontCompDC = 0
            hFontCompDCOld = 0
            If hFontDropShadow Then
                DeleteObject(hFontDropShadow)
                hFontDropShadow = 0
            End If

            If (Mode < 2) Then
                hFontCompDC = ModifyFont(hfnt, FontEscapement, fWidth)
                hFontCompDCOld = SelectObject(hdc, hFontCompDC)

                If DropShadowMode Then
                    hFontDropShadow = ModifyFont(hfnt, FontEscapement, fWidth)
                End If
            End If

            If fidEPS Then
                PrintLine(fidEPS, "/" & EPSFont(fn, cs, fBold, fItalic) + " findfont")
                PrintLine(fidEPS, fontfactor * ppEPS & " scalefont")
                PrintLine(fidEPS, "setfont")
            End If
        End If
        ' hfnt is deleted even when hdc is 0 and nothing was selected.
        DeleteObject(hfnt)
        TargetFont.Dispose()
    End Sub

    ''' <summary>
    ''' Maps a Windows font name to a PostScript name and marks EPSFontUsed(family, style): family 0
    ''' Times, 1 Helvetica, 2 Courier, 3 Symbol; style 0 plain, 1 bold, 2 italic, 3 bold italic. For
    ''' example "Courier New" bold returns "Courier-MfComp-Bold" and sets EPSFontUsed(2, 1). The
    ''' four Japanese names and non-zero charsets map to MS fonts and mark nothing.
    ''' </summary>
    Private Function EPSFont(ByVal FontName As String, ByVal nCharset As Int16, ByVal bBold As Boolean, ByVal bItalic As Boolean) As String
        '********************************
        'Japanese
        'なし
        'English
        'getting EPS Font name
        '********************************
        Dim w As String


        Select Case FontName
            Case "Arial", "Helvetica"
                If (bBold And bItalic) Then
                    w = "Helvetica-MfComp-BoldItalic"
                    EPSFontUsed(1, 3) = True
                ElseIf (bBold) Then
                    w = "Helvetica-MfComp-Bold"
                    EPSFontUsed(1, 1) = True
                ElseIf (bItalic) Then
                    w = "Helvetica-MfComp-Italic"
                    EPSFontUsed(1, 2) = True
                Else
                    w = "Helvetica-MfComp"
                    EPSFontUsed(1, 0) = True
                End If
            Case "Courier", "Courier New"
                If (bBold And bItalic) Then
                    w = "Courier-MfComp-BoldItalic"
                    EPSFontUsed(2, 3) = True
                ElseIf (bBold) Then
                    w = "Courier-MfComp-Bold"
                    EPSFontUsed(2, 1) = True
                ElseIf (bItalic) Then
                    w = "Courier-MfComp-Italic"
                    EPSFontUsed(2, 2) = True
                Else
                    w = "Courier-MfComp"
                    EPSFontUsed(2, 0) = True
                End If
            Case "Symbol"
                w = "Symbol-MfComp"
                EPSFontUsed(3, 0) = True
            Case "ＭＳ明朝"
                w = "MS-Mincho"
            Case "ＭＳゴシック"
                w = "MS-Gothic"
            Case "ＭＳ Ｐ明朝"
                w = "MS-PMincho"
            Case "ＭＳ Ｐゴシック"
                w = "MS-PGothic"
            Case Else
                ' Any unlisted font with charset 0 falls back to a Times variant; any other
                ' charset becomes MS-Mincho regardless of bold or italic.
                If nCharset = 0 Then
                    If (bBold And bItalic) Then
                        w = "Times-MfComp-BoldItalic"
                        EPSFontUsed(0, 3) = True
                    ElseIf (bBold) Then
                        w = "Times-MfComp-Bold"
                        EPSFontUsed(0, 1) = True
                    ElseIf (bItalic) Then
                        w = "Times-MfComp-Italic"
                        EPSFontUsed(0, 2) = True
                    Else
                        w = "Times-MfComp"
                        EPSFontUsed(0, 0) = True
                    End If
                Else
                    w = "MS-Mincho"
                End If
        End Select

        EPSFont = w
    End Function


    Private Function GetParamLine(ByRef ww As String, Optional ByVal delim As String = ",") As Single
        '********************************
        'Japanese
        'なし
        'English
        'Fetch simple single param
        '********************************
        Dim i As Integer

        ' Takes the text before the first delimiter, returns the Real part of its Eval result and
        ' removes that text plus the delimiter from ww. For ww = "3,4" it returns 3 and leaves
        ' "4"; the next call returns 4 and leaves "".
        i = InStr(ww, delim)
        If (i = 0) Then
            GetParamLine = Eval(ww).Real
            ww = ""
        Else
            GetParamLine = Eval(Left(ww, i - 1)).Real
            ww = Mid(ww, i + 1)
        End If
    End Function

    Private Function GetParamString(ByRef ww As String, Optional ByVal delim As String = ",") As String
        '********************************
        'Japanese
        'なし
        'English
        'Fetch simple string param
        '********************************
        Dim i As Integer

        ' Same splitting as GetParamLine but returns the trimmed text; " a , b" returns "a" and
        ' leaves " b".
        i = InStr(ww, delim)
        If (i = 0) Then
            GetParamString = Trim(ww)
            ww = ""
        Else
            GetParamString = Trim(Left(ww, i - 1))
            ww = Mid(ww, i + 1)
        End If
    End Function

    Public Sub AddSawLine(ByVal X1 As Single, ByVal Y1 As Single, ByVal X2 As Single, ByVal Y2 As Single, ByVal Pitch As Single, ByVal nSign As Single)
        '********************************
        'Japanese
        'なし
        'English
        'Adding Saw (-v-v-v-) line to MetaFile
        '         (X1,Y1)-(X2,Y2) line
        '          / \   
        '         /   \            
        '******  /     \     ******  Pitch
        '      \/       \     /
        '       \        \   /
        '        \        \ /
        '         \      / \ (X2,Y2)
        '          \    /
        '           \  /
        '******      \/      ******
        '
        ' Normal: Pitch = 40, 30, 20
        ' Line 4.5
        '********************************
        Dim dx As Single
        Dim dy As Single
        Dim L As Single
        Dim LG As Single
        Dim dxx As Single
        Dim dyy As Single
        Dim p As Single
        Dim q As Single
        Dim rr As Single

        dx = X2 - X1
        dy = Y2 - Y1
        ' L is the segment length; a zero-length segment adds no points.
        L = Sqrt(dx * dx + dy * dy)

        If L Then
            ' (dxx, dyy) is a vector of length Pitch along the segment, so (-dyy, dxx) points
            ' across it.
            dxx = Pitch * dx / L
            dyy = Pitch * dy / L
            ' The first point sits half a pitch to the nSign side. For (0,0)-(100,0), Pitch 40,
            ' nSign 1: dxx = 40, dyy = 0, start (0,20).
            p = X1 - nSign * dyy / 2.0
            q = Y1 + nSign * dxx / 2.0
            AddData(p, q)
            rr = 1.0
            ' Each step advances Pitch along the line and flips rr between 1 and 0, alternating a
            ' full-pitch and a zero cross offset; the example gives (40,-20) then (80,20), and
            ' stops before LG = 120 passes L, so the end point itself is not added.
            While (LG <= L)
                LG = LG + Pitch
                If LG > L Then Exit While
                AddData(p + LG * dx / L + nSign * rr * dyy, q + LG * dy / L - nSign * rr * dxx)
                rr = 1.0 - rr
            End While
        End If
    End Sub

    Public Sub AddDoubleLine(ByVal X1 As Single, ByVal Y1 As Single, ByVal X2 As Single, ByVal Y2 As Single, ByVal Pitch As Single, ByVal nIndex As Integer)
        '********************************
        'Japanese
        'なし
        'English
        'Adding Double line to MetaFile
        '          Pitch
        '******===************===******
        '
        '     (X1,Y1)===========(X2,Y2)
        '******===************===******
        '
        ' Normal: Pitch = 40, 30, 20
        ' Line 3,4.5
        '********************************
        Dim dx As Single
        Dim dy As Single
        Dim L As Single
        Dim dxx As Single
        Dim dyy As Single

        dx = X2 - X1
        dy = Y2 - Y1
        L = Sqrt(dx * dx + dy * dy)

        ' Each call adds one line offset half a pitch to one side; nIndex 1 and any other value
        ' give the two sides. For (0,0)-(100,0), Pitch 40: nIndex 1 gives (0,20)-(100,20),
        ' otherwise (0,-20)-(100,-20).
        If L Then
            dxx = Pitch * dx / L
            dyy = Pitch * dy / L
            If (nIndex = 1) Then
                AddData(X1 - dyy / 2.0, Y1 + dxx / 2.0)
                AddData(X2 - dyy / 2.0, Y2 + dxx / 2.0)
            Else
                AddData(X1 + dyy / 2.0, Y1 - dxx / 2.0)
                AddData(X2 + dyy / 2.0, Y2 - dxx / 2.0)
            End If
        End If
    End Sub

    Public Sub AddWaveLine(ByVal X1 As Single, ByVal Y1 As Single, ByVal X2 As Single, ByVal Y2 As Single, ByVal Pitch As Single, ByVal nSign As Single)
        '********************************
        'Japanese
        'なし
        'English
        'Adding wave (-~-~-~-~) line to MetaFile
        '         (X1,Y1)-(X2,Y2) line
        '                  Pitch
        ' 90°     /--~.~--\*(X2,Y2)      
        '******\*/~-._,-~\*/~\*/~--\*/*  nSign = -1
        '        \*/     \/   \/   \*/
        '      (X1,Y1)  \*
        '               \   \/~-._,-~*  nSign = 1
        '                *---._,-~
        'Pitch = 40
        'Line 4
        '********************************
        Dim dx As Single
        Dim dy As Single

        Dim L As Single
        Dim LG As Single

        Dim dxx As Single
        Dim dyy As Single
        Dim w(7) As Single
        Dim p As Single
        Dim q As Single
        Dim rr As Single
        Dim ki As Single

        ' Eight cross-offset samples for one cycle; at a quarter pitch per sample a full cycle
        ' spans two pitches.
        w(0) = 0.5
        w(1) = 0.9
        w(2) = 1.0
        w(3) = 0.9
        w(4) = 0.5
        w(5) = 0.1
        w(6) = 0.0
        w(7) = 0.1

        dx = X2 - X1
        dy = Y2 - Y1
        L = Sqrt(dx * dx + dy * dy)
        If L Then
            dxx = Pitch * dx / L
            dyy = Pitch * dy / L
            ' With the half-pitch start shift, offsets run from +Pitch/2 (ki = 0) to -Pitch/2 (ki
            ' = 1); for a horizontal line with Pitch 40 and nSign 1, ki 0.5 lands on the line and
            ' ki 1.0 at y = -20.
            p = X1 - nSign * dyy / 2.0
            q = Y1 + nSign * dxx / 2.0
            rr = 0.0
            ' rr cycles 0 to 7 through Mod 8, so this test never ends the loop; only LG passing L
            ' does. Points are added at LG = 0, Pitch/4, and so on while LG is within L, so 100
            ' units at Pitch 40 give 11 points.
            While (rr <= 7)
                ki = w(rr)
                AddData(p + LG * dx / L + nSign * ki * dyy, q + LG * dy / L - nSign * ki * dxx)
                LG = LG + 0.25 * Pitch
                If LG > L Then Exit While
                rr = (rr + 1) Mod 8
            End While
        End If
    End Sub


    ''' <summary>
    ''' Trims leading spaces from ww and returns True only when text remains that does not start
    ''' with a comma. A leading comma is removed and False returned, so ",5" leaves "5"; empty input
    ''' also returns False.
    ''' </summary>
    Private Function IsParam(ByRef ww As String) As Boolean
        '********************************
        'Japanese
        'なし
        'English
        'detecting parameter
        '********************************

        ww = LTrim(ww)
        If Len(ww) Then
            If Left(ww, 1) = "," Then
                ww = Mid(ww, 2)
            Else
                IsParam = True
            End If
        End If
    End Function


End Class
