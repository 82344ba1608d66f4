' Turns box and line tags into figures, in one of two modes chosen by whether hdc is 0. With hdc
' 0, each tag pops its start point from the pushx/pushy stack, or uses the origin when ipush is 0.
' It takes its end point from the current position of hdc_ref, shifts both points by offsets
' scaled by ff/100, and records them through sctl.AddStr. With a nonzero hdc, the two points come
' back from sctl.PlayTextLine. A fresh MfMake is then set up from the tag's width, style and pitch
' parameters and rendered into hdc.
Option Strict Off
Option Explicit On

Partial Friend Class MfMake

   ''' <summary>
   ''' Encloses the region between a pushed position and the current position in a rectangle,
   ''' outlined and optionally filled with the tag colour tc.
   ''' </summary>
   Private Sub GBoxTask(
      hdc As Integer,
      hdc_ref As Integer,
      tc As Integer,
      fk As Single,
      ff As Single,
      ByRef ww As String,
      ByRef pushx() As Integer,
      ByRef pushy() As Integer,
      ByRef ipush As Integer,
      bGFill As Boolean
   )
      Dim x1, x2, y1, y2, offx, offy As Single
      Dim basex, basey As Single
      Dim xy(,) As Single
      Dim tc2 As Byte()
      Dim ntc As Integer, lw As Single
      Dim str1, str2 As String
      offx = 0
      offy = 0
      lw = 1
      str1 = "0"
      str2 = "2"
      ' Parameters are consumed in order from ww (offx, offy, width, style, pitch), so a later
      ' value can only be given if every earlier one is present.
      If IsParam(ww) Then offx = GetParamLine(ww, ",")
      If IsParam(ww) Then offy = GetParamLine(ww, ",")
      If IsParam(ww) Then lw = GetParamLine(ww, ",")
      If IsParam(ww) Then str1 = GetParamString(ww, ",")
      If IsParam(ww) Then str2 = GetParamString(ww, ",")

      Dim pos As Single()
      ReDim pos(1)
      Dim mfc As New MfMake

      If hdc = 0 Then
         ' Popping decrements ipush before reading, so pushx(ipush) is the most recently pushed
         ' entry; with an empty stack the box is anchored at the origin.
         If ipush >= 1 Then
            ipush -= 1
            basex = pushx(ipush)
            basey = pushy(ipush)
         Else
            basex = 0
            basey = 0
         End If
         GetCurrentPositionEx2(hdc_ref, pos)
         x1 = pos(0)
         y1 = pos(1)

         ' Offsets are given in percent of ff; for example ff 12 and offx 50 give 6 units.
         offx *= ff / 100
         offy *= ff / 100
         ' Whichever corner is smaller on an axis moves down and the other moves up, so a positive
         ' offset always enlarges the box. For example, base 10, current 40 and offset 6 give 4
         ' and 46; base 40, current 10 give 46 and 4.
         If basex < x1 Then
            basex = basex - offx
            x1 = x1 + offx
         Else
            basex = basex + offx
            x1 = x1 - offx
         End If
         If basey < y1 Then
            basey = basey - offy
            y1 = y1 + offy
         Else
            basey = basey + offy
            y1 = y1 - offy
         End If

         sctl.AddStr(basex, basey, Nothing, 0, fk, False)
         sctl.AddStr(x1, y1, Nothing, 0, fk, False)
      Else
         ' x1, y1, x2 and y2 are never assigned in this branch, so the corner values used below
         ' come from this call.
         sctl.PlayTextLine(x1, y1, x2, y2)
         With mfc
            .GeometricPen = GeometricPen
            .LineColor = tc
            If bGFill Then
               .FillColor = tc
               .FillStyle = FillStyleConstants.FSSolid
            Else
               .FillStyle = FillStyleConstants.FSTransparent
            End If
            ' A zero width still draws the box when bGFill is set, because only the outline is
            ' made invisible and the solid fill remains.
            If lw = 0 Then
               .LineWidth = 1
               .LineStyle = LineStyleConstants.Invisible
            Else
               .LineWidth = lw
               Select Case str1
                  Case "1", "DASH"
                     .LineStyle = LineStyleConstants.Dash
                  Case "2", "DOT"
                     .LineStyle = LineStyleConstants.Dot
                  Case "3", "DASHDOT"
                     .LineStyle = LineStyleConstants.DashDot
                  Case "4", "DASHDOTDOT"
                     .LineStyle = LineStyleConstants.DashDotDot
                  Case "100", "C"
                     .LineStyle = LineStyleConstants.Circle
                  Case "101", "B"
                     .LineStyle = LineStyleConstants.Box
                  Case "102", "T"
                     .LineStyle = LineStyleConstants.Triangle
                  Case "103", "D"
                     .LineStyle = LineStyleConstants.Rhombus
                  Case "104", "X"
                     .LineStyle = LineStyleConstants.Cross
                  Case "105", "+"
                     .LineStyle = LineStyleConstants.Plus
                  Case Else
                     .LineStyle = LineStyleConstants.Solid
               End Select
               Select Case str2
                  Case "1", "NARROW"
                     .LinePitch = 1
                  Case "3", "WIDE"
                     .LinePitch = 3
                  Case Else
                     .LinePitch = 2
               End Select
            End If
            .ClearData()
            ' Sorting the corners makes the five points below trace one fixed corner order,
            ' whatever direction the box was recorded in.
            If x1 > x2 Then FSwap(x1, x2)
            If y1 > y2 Then FSwap(y1, y2)

            .FigType = FigTypeConstants.FIG_LINE
            ' The fifth point repeats the first, so the outline returns to its start.
            .AddData(x1, y2)
            .AddData(x2, y2)
            .AddData(x2, y1)
            .AddData(x1, y1)
            .AddData(x1, y2)
            ' This replaces the pen copied from GeometricPen above, so the box is always drawn
            ' with the rectangular pen.
            .GeometricPen = GeometricPenConstants.GPEN_RECT
            .Closed = True
            .CalcPoints(False)
            .Render(hdc, xy, tc2, ntc, False)
         End With
      End If
   End Sub

   ''' <summary>
   ''' Draws a line from a pushed position to the current position, either plain or as one of
   ''' several decorated line forms, shifted by the tag's offsets and raised by iy rows.
   ''' </summary>
   Private Sub LineTask(
      hdc As Integer,
      hdc_ref As MfCompDC,
      tc As Integer,
      fk As Single,
      ff As Single,
      ByRef ww As String,
      ByRef pushx() As Integer,
      ByRef pushy() As Integer,
      ByRef ipush As Integer,
      iy As Integer
   )
      Dim x1, x2, y1, y2, offx, offy As Single
      Dim xy(,) As Single
      Dim tc2 As Byte()
      Dim ntc As Integer, lw As Single
      Dim str1, str2 As String
      Dim iFlag As Single
      offx = 0
      offy = 0
      lw = 1
      str1 = "0"
      str2 = "2"
      If IsParam(ww) Then offx = GetParamLine(ww, ",")
      If IsParam(ww) Then offy = GetParamLine(ww, ",")
      If IsParam(ww) Then lw = GetParamLine(ww, ",")
      If IsParam(ww) Then str1 = GetParamString(ww, ",")
      If IsParam(ww) Then str2 = GetParamString(ww, ",")
      ' iFlag is read as a string and converted to Single implicitly, which Option Strict Off
      ' permits. If it is absent it stays 0, so both ends take the x offset.
      If IsParam(ww) Then iFlag = GetParamString(ww, ",")

      Dim pos As Single()
      ReDim pos(1)
      Dim mfc As New MfMake

      If hdc = 0 Then
         If ipush >= 1 Then
            ipush -= 1
            ' iFlag 1 drops the x offset at the start only. iFlag 2 drops it at the end only,
            ' iFlag 3 subtracts it at the end, and any other value adds it at both ends.
            If iFlag = 1 Then
               ' Each y value is offy percent of ff lower plus 1.5·ff per iy step. For example, ff
               ' 10, offy 20 and iy 2 give −2 + 30 = 28.
               sctl.AddStr(pushx(ipush), pushy(ipush) - offy * ff / 100 + iy * ff * 1.5, Nothing, 0, fk, False)
            Else
               sctl.AddStr(pushx(ipush) + offx * ff / 100, pushy(ipush) - offy * ff / 100 + iy * ff * 1.5, Nothing, 0, fk, False)
            End If
         Else
            If iFlag = 1 Then
               sctl.AddStr(0, -offy * ff / 100 + iy * ff * 1.5, Nothing, 0, fk, False)
            Else
               sctl.AddStr(offx * ff / 100, -offy * ff / 100 + iy * ff * 1.5, Nothing, 0, fk, False)
            End If
         End If
         GetCurrentPositionEx2(hdc_ref, pos)
         If iFlag = 2 Then
            sctl.AddStr(pos(0), pos(1) - offy * ff / 100 + iy * ff * 1.5, Nothing, 0, fk, False)
         Else
            If iFlag = 3 Then
               sctl.AddStr(pos(0) - offx * ff / 100, pos(1) - offy * ff / 100 + iy * ff * 1.5, Nothing, 0, fk, False)
            Else
               sctl.AddStr(pos(0) + offx * ff / 100, pos(1) - offy * ff / 100 + iy * ff * 1.5, Nothing, 0, fk, False)
            End If
         End If
      Else
         sctl.PlayTextLine(x1, y1, x2, y2)
         ' A zero width draws nothing at all here, unlike the box, which can still be filled.
         If lw <> 0 Then
            With mfc
               .FigType = FigTypeConstants.FIG_LINE
               .GeometricPen = GeometricPen
               .LineColor = tc
               .LineWidth = lw
               ' The decorated forms below ("10" to "14") match none of these cases, so they are
               ' drawn with a solid style.
               Select Case str1
                  Case "1", "DASH"
                     .LineStyle = LineStyleConstants.Dash
                  Case "2", "DOT"
                     .LineStyle = LineStyleConstants.Dot
                  Case "3", "DASHDOT"
                     .LineStyle = LineStyleConstants.DashDot
                  Case "4", "DASHDOTDOT"
                     .LineStyle = LineStyleConstants.DashDotDot
                  Case "100", "C"
                     .LineStyle = LineStyleConstants.Circle
                  Case "101", "B"
                     .LineStyle = LineStyleConstants.Box
                  Case "102", "T"
                     .LineStyle = LineStyleConstants.Triangle
                  Case "103", "D"
                     .LineStyle = LineStyleConstants.Rhombus
                  Case "104", "X"
                     .LineStyle = LineStyleConstants.Cross
                  Case "105", "+"
                     .LineStyle = LineStyleConstants.Plus
                  Case Else
                     .LineStyle = LineStyleConstants.Solid
               End Select
               Select Case str2
                  Case "1", "NARROW"
                     .LinePitch = 1
                  Case "3", "WIDE"
                     .LinePitch = 3
                  Case Else
                     .LinePitch = 2
               End Select

               Select Case str1
                  Case "10", "DOUBLE"
                     ' The gap is (pitch+1)·width·2/3. For example, the default pitch 2 with width
                     ' 1.5 gives 3·1.5·2/3 = 3.
                     .AddDoubleLine(x1, y1, x2, y2, (.LinePitch + 1) * .LineWidth * 2 / 3, 1)
                     .CalcPoints(False)
                     .Render(hdc, xy, tc2, ntc, False)
                     ' The data is cleared between the two strokes so the second render does not
                     ' repeat the first.
                     .ClearData()
                     .AddDoubleLine(x1, y1, x2, y2, (.LinePitch + 1) * .LineWidth * 2 / 3, 2)
                     .CalcPoints(False)
                     .Render(hdc, xy, tc2, ntc, False)
                  Case "11", "SAW"
                     .AddSawLine(x1, y1, x2, y2, (.LinePitch + 1) * .LineWidth * 2 / 3, 1)
                     .CalcPoints(False)
                     .Render(hdc, xy, tc2, ntc, False)
                  Case "12", "SAW2"
                     ' SAW2 and WAVE2 differ from SAW and WAVE only in passing −1 instead of 1 as
                     ' the last argument.
                     .AddSawLine(x1, y1, x2, y2, (.LinePitch + 1) * .LineWidth * 2 / 3, -1)
                     .CalcPoints(False)
                     .Render(hdc, xy, tc2, ntc, False)
                  Case "13", "WAVE"
                     .AddWaveLine(x1, y1, x2, y2, (.LinePitch + 1) * .LineWidth * 2 / 3, 1)
                     .CalcPoints(False)
                     .Render(hdc, xy, tc2, ntc, False)
                  Case "14", "WAVE2"
                     .AddWaveLine(x1, y1, x2, y2, (.LinePitch + 1) * .LineWidth * 2 / 3, -1)
                     .CalcPoints(False)
                     .Render(hdc, xy, tc2, ntc, False)
                  Case Else
                     ' Any other style value draws a single straight segment between the two
                     ' points.
                     .AddData(x1, y1)
                     .AddData(x2, y2)
                     .CalcPoints(False)
                     .Render(hdc, xy, tc2, ntc, False)
               End Select
            End With
         End If
      End If
   End Sub
End Class
