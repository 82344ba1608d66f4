' Rebuilds the child figures that draw a bracket-style glyph (round, curly, square, angle or bar)
' beside one or both sides of a parent figure's bounding box. UpdateParenthesis deletes the
' parent's old children and reads the box along with depth, thickness and tangent settings
' evaluated from the parent's string fields. It then picks a shape by LoopStr, and ExchangeXY
' chooses left/right or below/above placement. Each piece copies the parent's style, is computed
' with CalcPoints, joins the parent's Children and, when bAddItem is set, is inserted into the
' current page collection. An empty placeholder figure holds the parent's slot during the rebuild,
' so the pieces and then the parent are inserted in front of it before it is removed.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports System.Runtime.InteropServices

Partial Module modMain
    ''' <summary>
    ''' gg is passed ByRef but is never reassigned; only its members and children change. With
    ''' bAddItem False, every AddMfItem, AddMfItemBefore and RemoveMfItem call in this method is
    ''' skipped, so the pieces are attached to gg alone.
    ''' </summary>
    Public Sub UpdateParenthesis(ByRef gg As MfMake, Optional ByVal bAddItem As Boolean = True)
        ' Empty placeholder that only marks gg's slot in the page list while gg is out of it.
        ' Every generated piece, and finally gg itself, is inserted before it, and it is removed
        ' at the end. When bAddItem is False it is never added anywhere.
        Dim figCopy As New MfMake
        If bAddItem Then
            ' If gg already belongs to the current page, the placeholder takes its slot: it is
            ' inserted right after gg, then gg is removed, so the rebuilt group can return to the
            ' same position.
            If MfCollection(MfPage).Exists(gg.Key) Then
                AddMfItemAfter(figCopy, gg)
                RemoveMfItem(gg, False)
            Else
                ' A figure not yet on the page gets only the placeholder added here. gg itself is
                ' added at the end, directly in front of that placeholder.
                AddMfItem(figCopy)
            End If
        End If
        ' Existing children are deleted before any new piece is added, so every call rebuilds the
        ' glyph from scratch rather than appending to earlier pieces.
        gg.DeleteChildren(False)
        With gg
            ' The bounding box is read once into locals, and every piece is placed relative to it.
            ' With MinY=0 and MaxY=10, a side bracket spans y from 0 to 10 and has its midpoint at
            ' 5.
            Dim MinX As Single, MinY As Single, MaxX As Single, MaxY As Single
            MinX = .MinX
            MinY = .MinY
            MaxX = .MaxX
            MaxY = .MaxY
            ' Half the box height. It gives both the vertical midpoint (MinY + dY) and the length
            ' unit for bracket depth in the upright layout; MinY + 2*dY equals MaxY.
            Dim dY As Single = (MaxY - MinY) / 2.0!
            ' Half the box width. It plays the same two roles in the swapped layout, where the
            ' brackets lie below and above the box instead of left and right.
            Dim dX As Single = (MaxX - MinX) / 2.0!
            ' Total bracket depth as a fraction of the half-span. An expression evaluating to 20
            ' gives 0.2, so with dY=5 the outermost edge sits 5*0.2 = 1 unit beyond the box.
            Dim scalY As Single = Eval(.MaxStr).Real / 100.0!
            ' Stroke thickness as the same kind of fraction. With 5 it is 0.05, so with dY=5 the
            ' stroke is 0.25 thick and its inner edge lies at depth dY*(scalY - scalYinv) = 0.75.
            ' The curly brace does not use it.
            Dim scalYinv As Single = Eval(.MinStr).Real / 100.0!
            ' Angle offset and vector length used raw, not divided by 100, for curve tangents: on
            ' the outer curves of the round bracket and on one end of every curly-brace piece.
            Dim ArxPar As Single = Eval(.LimX1Str).Real
            Dim ArxParl As Single = Eval(.LimX2Str).Real
            ' Play the same part for the inner curves of the round bracket and for the other end
            ' of every curly-brace piece. The straight-edged shapes read none of these four
            ' values.
            Dim ArPar As Single = Eval(.LimY1Str).Real
            Dim ArParl As Single = Eval(.LimY2Str).Real
            ' LoopStr selects the glyph. Any value other than the five handled here adds no
            ' pieces, which leaves gg with no children but still puts it back on the page.
            Select Case .LoopStr
                ' Round bracket: each side is built from two three-point curves. The inner curve
                ' goes from one box corner to the other, and the outer curve comes back through a
                ' point further out, giving a crescent whose thickness at mid-height is
                ' dY*scalYinv.
                Case "("
                    ' Upright layout: the left bracket sits left of MinX and the right one right
                    ' of MaxX, both spanning MinY to MaxY. With ExchangeXY the same shapes lie
                    ' below MinY and above MaxY and span MinX to MaxX.
                    If Not .ExchangeXY Then
                        'caso normale con gli archi di cerchio
                        'arco sinistro
                        If .LeftPar Then
                            ' Inner curve, drawn bottom to top. Its middle point bulges dY*(scalY
                            ' - scalYinv) left of MinX, which is 0.75 with dY=5, scalY=0.2 and
                            ' scalYinv=0.05, leaving the stroke thickness between it and the outer
                            ' curve.
                            Dim ff As New MfMake
                            ' CopyStyle runs before the width and style assignments below, so the
                            ' fixed 0.1 width and solid line override whatever was copied from gg.
                            CopyStyle(ff, gg)
                            With ff
                                .FigType = FigTypeConstants.FIG_CURVE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MinX, MinY)
                                .AddData(MinX - dY * (scalY - scalYinv), MinY + dY)
                                .AddData(MinX, MinY + 2.0! * dY)
                                ' Start and end angles are 180 + ArPar and 360 - ArPar, which are
                                ' symmetric about 270; with ArPar=30 they are 210 and 330. ArParl
                                ' sets both vector lengths.
                                .StartVector = 180.0! + ArPar
                                .StartVecLength = ArParl
                                .EndVector = 360.0! - ArPar
                                .EndVecLength = ArParl
                                .UseVector = MfMake.VectorStyleConstants.VECTOR_START_END
                                ' CalcPoints is called only after all data points and both vectors
                                ' have been set on the piece.
                                .CalcPoints(False)
                            End With
                            ' In page mode each piece is inserted before the placeholder, so the
                            ' pieces keep their creation order in the page list and all land ahead
                            ' of gg, which is inserted before the same placeholder last.
                            If bAddItem Then
                                AddMfItemBefore(ff, figCopy)
                            End If
                            ' The Children entry and the parent link are set in both modes, so gg
                            ' holds its pieces even when they are not added to the page.
                            gg.Children.Add(ff)
                            ff.MfParent = gg
                            ' Outer curve, drawn top to bottom so that it starts where the inner
                            ' curve ended. Its middle point is dY*scalY = 1 left of MinX with the
                            ' sample numbers, making the crescent 0.25 thick at mid-height.
                            Dim ff1 As New MfMake
                            CopyStyle(ff1, gg)
                            With ff1
                                .FigType = FigTypeConstants.FIG_CURVE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MinX, MinY + 2.0! * dY)
                                .AddData(MinX - dY * scalY, MinY + dY)
                                .AddData(MinX, MinY)
                                ' Outer end angles are 180 - ArxPar and ArxPar, which are
                                ' symmetric about 90. ArxParl sets both vector lengths.
                                .StartVector = 180.0! - ArxPar
                                .StartVecLength = ArxParl
                                .EndVector = ArxPar
                                .EndVecLength = ArxParl
                                .UseVector = MfMake.VectorStyleConstants.VECTOR_START_END
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff1, figCopy)
                            End If
                            gg.Children.Add(ff1)
                            ff1.MfParent = gg
                            ' The Next/Prev links chain the inner curve to the outer curve, and
                            ' Closed is set on the head of that chain only, not on ff1.
                            ff.MfNext = ff1
                            ff1.MfPrev = ff
                            ff.Closed = True
                        End If
                        'arco destro
                        If gg.RightPar Then
                            ' Right round bracket: the same construction with the offsets added to
                            ' MaxX instead of subtracted from MinX.
                            Dim ff As New MfMake
                            CopyStyle(ff, gg)
                            With ff
                                .FigType = FigTypeConstants.FIG_CURVE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MaxX, MinY)
                                ' Inner right bulge lies at MaxX + dY*(scalY - scalYinv), which is
                                ' MaxX + 0.75 with the sample numbers.
                                .AddData(MaxX + dY * (scalY - scalYinv), MinY + dY)
                                .AddData(MaxX, MinY + 2.0! * dY)
                                ' Each angle is the matching left-side angle θ turned into 180 - θ
                                ' (mod 360). So 180 + ArPar becomes 360 - ArPar, and 360 - ArPar
                                ' becomes 180 + ArPar.
                                .StartVector = 360.0! - ArPar
                                .StartVecLength = ArParl
                                .EndVector = 180.0! + ArPar
                                .EndVecLength = ArParl
                                .UseVector = MfMake.VectorStyleConstants.VECTOR_START_END
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff, figCopy)
                            End If
                            gg.Children.Add(ff)
                            ff.MfParent = gg
                            ' Outer right curve, again drawn top to bottom, through MaxX +
                            ' dY*scalY at mid-height.
                            Dim ff1 As New MfMake
                            CopyStyle(ff1, gg)
                            With ff1
                                .FigType = FigTypeConstants.FIG_CURVE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MaxX, MinY + 2.0! * dY)
                                .AddData(MaxX + dY * scalY, MinY + dY)
                                .AddData(MaxX, MinY)
                                ' Mirrored outer angles under the same 180 - θ rule: 180 - ArxPar
                                ' becomes ArxPar, and ArxPar becomes 180 - ArxPar.
                                .StartVector = ArxPar
                                .StartVecLength = ArxParl
                                .EndVector = 180.0! - ArxPar
                                .EndVecLength = ArxParl
                                .UseVector = MfMake.VectorStyleConstants.VECTOR_START_END
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff1, figCopy)
                            End If
                            gg.Children.Add(ff1)
                            ff1.MfParent = gg
                            ' Same two-piece chain as on the left, headed by the inner curve.
                            ff.MfNext = ff1
                            ff1.MfPrev = ff
                            ff.Closed = True
                        End If
                    Else
                        'caso normale con gli archi di cerchio nel caso di scambio X con Y
                        'arco sinistro
                        If .LeftPar Then
                            ' Swapped layout, lower bracket: the points run left to right along
                            ' MinY and the bulge goes downward. Depth is measured in dX, so a box
                            ' 10 wide with scalY=0.2 gets an outer edge 1 unit below MinY.
                            Dim ff As New MfMake
                            CopyStyle(ff, gg)
                            With ff
                                .FigType = FigTypeConstants.FIG_CURVE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MinX, MinY)
                                ' The inner curve bulges dX*(scalY - scalYinv) below MinY, the
                                ' counterpart of the upright inner bulge.
                                .AddData(MinX + dX, MinY - dX * (scalY - scalYinv))
                                .AddData(MinX + 2.0! * dX, MinY)
                                ' Angles are the upright left-side angles θ turned into 270 - θ
                                ' (mod 360). So 180 + ArPar gives 90 - ArPar, and 360 - ArPar
                                ' gives 270 + ArPar.
                                .StartVector = 90.0! - ArPar
                                .StartVecLength = ArParl
                                .EndVector = 270.0! + ArPar
                                .EndVecLength = ArParl
                                .UseVector = MfMake.VectorStyleConstants.VECTOR_START_END
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff, figCopy)
                            End If
                            gg.Children.Add(ff)
                            ff.MfParent = gg
                            ' The outer lower curve runs right to left back to (MinX, MinY)
                            ' through a point dX*scalY below MinY.
                            Dim ff1 As New MfMake
                            CopyStyle(ff1, gg)
                            With ff1
                                .FigType = FigTypeConstants.FIG_CURVE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MinX + 2.0! * dX, MinY)
                                .AddData(MinX + dX, MinY - dX * scalY)
                                .AddData(MinX, MinY)
                                ' Derived from the upright outer angles by the same 270 - θ rule:
                                ' 180 - ArxPar gives 90 + ArxPar, and ArxPar gives 270 - ArxPar.
                                .StartVector = 90.0! + ArxPar
                                .StartVecLength = ArxParl
                                .EndVector = 270.0! - ArxPar
                                .EndVecLength = ArxParl
                                .UseVector = MfMake.VectorStyleConstants.VECTOR_START_END
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff1, figCopy)
                            End If
                            gg.Children.Add(ff1)
                            ff1.MfParent = gg
                            ff.MfNext = ff1
                            ff1.MfPrev = ff
                            ' As in the upright case, only the head of the two-piece chain is
                            ' marked Closed.
                            ff.Closed = True
                        End If
                        'arco destro
                        If gg.RightPar Then
                            ' Upper bracket: the lower one reflected across the horizontal and
                            ' placed on MaxY, with the bulge going upward.
                            Dim ff As New MfMake
                            CopyStyle(ff, gg)
                            With ff
                                .FigType = FigTypeConstants.FIG_CURVE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MinX, MaxY)
                                .AddData(MinX + dX, MaxY + dX * (scalY - scalYinv))
                                .AddData(MinX + 2.0! * dX, MaxY)
                                ' Written as 360 minus the lower bracket's angle, which reflects
                                ' it across the horizontal: 90 - ArPar becomes 270 + ArPar, and
                                ' 270 + ArPar becomes 90 - ArPar.
                                .StartVector = 360.0! - (90.0! - ArPar)
                                .StartVecLength = ArParl
                                .EndVector = 360.0! - (270.0! + ArPar)
                                .EndVecLength = ArParl
                                .UseVector = MfMake.VectorStyleConstants.VECTOR_START_END
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff, figCopy)
                            End If
                            gg.Children.Add(ff)
                            ff.MfParent = gg
                            Dim ff1 As New MfMake
                            CopyStyle(ff1, gg)
                            With ff1
                                .FigType = FigTypeConstants.FIG_CURVE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                ' Outer upper curve, returning right to left through a point
                                ' dX*scalY above MaxY.
                                .AddData(MinX + 2.0! * dX, MaxY)
                                .AddData(MinX + dX, MaxY + dX * scalY)
                                .AddData(MinX, MaxY)
                                ' The same 360 - θ reflection applied to the lower outer angles 90
                                ' + ArxPar and 270 - ArxPar.
                                .StartVector = 360.0! - (90.0! + ArxPar)
                                .StartVecLength = ArxParl
                                .EndVector = 360.0! - (270.0! - ArxPar)
                                .EndVecLength = ArxParl
                                .UseVector = MfMake.VectorStyleConstants.VECTOR_START_END
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff1, figCopy)
                            End If
                            gg.Children.Add(ff1)
                            ff1.MfParent = gg
                            ff.MfNext = ff1
                            ff1.MfPrev = ff
                            ff.Closed = True
                        End If
                    End If
                ' Curly brace: each side is four two-point curves chained in a loop. The loop goes
                ' from box end to tip, tip to the other box end, and back the same way. The tip
                ' lies dY*scalY out at mid-height, and scalYinv is not used.
                Case "{"
                    If Not .ExchangeXY Then
                        'caso normale con gli archi di cerchio
                        'arco sinistro
                        If .LeftPar Then
                            ' First piece runs from the bottom corner to the tip at (MinX -
                            ' dY*scalY, MinY + dY). With dY=5 and scalY=0.2, the tip is 1 unit
                            ' left of MinX at mid-height.
                            Dim ff As New MfMake
                            CopyStyle(ff, gg)
                            With ff
                                .FigType = FigTypeConstants.FIG_CURVE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MinX, MinY)
                                .AddData(MinX - dY * scalY, MinY + dY)
                                ' Outgoing pass: the box end takes ArPar/ArParl and the tip end
                                ' takes ArxPar/ArxParl. The return pieces swap these roles, so the
                                ' two passes over the same points get different end vectors.
                                .StartVector = 180.0! + ArPar
                                .StartVecLength = ArParl
                                .EndVector = 180.0! + ArxPar
                                .EndVecLength = ArxParl
                                .UseVector = MfMake.VectorStyleConstants.VECTOR_START_END
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff, figCopy)
                            End If
                            gg.Children.Add(ff)
                            ff.MfParent = gg
                            ' Second piece runs from the tip up to the top corner with the same
                            ' role split: ArxPar at the tip and ArPar at the box end.
                            Dim ff1 As New MfMake
                            CopyStyle(ff1, gg)
                            With ff1
                                .FigType = FigTypeConstants.FIG_CURVE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MinX - dY * scalY, MinY + dY)
                                .AddData(MinX, MinY + 2.0! * dY)
                                ' Leaving the tip at 360 - ArxPar and arriving at 360 - ArPar.
                                .StartVector = 360.0! - ArxPar
                                .StartVecLength = ArxParl
                                .EndVector = 360.0! - ArPar
                                .EndVecLength = ArParl
                                .UseVector = MfMake.VectorStyleConstants.VECTOR_START_END
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff1, figCopy)
                            End If
                            gg.Children.Add(ff1)
                            ff1.MfParent = gg
                            ' The return pass starts here at the top corner, now with
                            ' ArxPar/ArxParl at the box end and ArPar/ArParl at the tip.
                            Dim ff2 As New MfMake
                            CopyStyle(ff2, gg)
                            With ff2
                                .FigType = FigTypeConstants.FIG_CURVE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MinX, MinY + 2.0! * dY)
                                .AddData(MinX - dY * scalY, MinY + dY)
                                .StartVector = 180.0! - ArxPar
                                .StartVecLength = ArxParl
                                .EndVector = 180.0! - ArPar
                                .EndVecLength = ArParl
                                .UseVector = MfMake.VectorStyleConstants.VECTOR_START_END
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff2, figCopy)
                            End If
                            gg.Children.Add(ff2)
                            ff2.MfParent = gg
                            ' The last piece goes from the tip back to (MinX, MinY), the start
                            ' point of the first piece.
                            Dim ff3 As New MfMake
                            CopyStyle(ff3, gg)
                            With ff3
                                .FigType = FigTypeConstants.FIG_CURVE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MinX - dY * scalY, MinY + dY)
                                .AddData(MinX, MinY)
                                .StartVector = ArPar
                                .StartVecLength = ArParl
                                .EndVector = ArxPar
                                .EndVecLength = ArxParl
                                .UseVector = MfMake.VectorStyleConstants.VECTOR_START_END
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff3, figCopy)
                            End If
                            gg.Children.Add(ff3)
                            ff3.MfParent = gg
                            ' The four pieces are chained in creation order, and only the head is
                            ' marked Closed, as with the two-piece round bracket.
                            ff.MfNext = ff1
                            ff1.MfPrev = ff
                            ff1.MfNext = ff2
                            ff2.MfPrev = ff1
                            ff2.MfNext = ff3
                            ff3.MfPrev = ff2
                            ff.Closed = True
                        End If
                        'arco destro
                        If gg.RightPar Then
                            ' Right brace: the left-brace offsets are added to MaxX, and angles
                            ' are mapped by θ → 180 - θ (mod 360), so 180 + ArPar becomes 360 -
                            ' ArPar and 180 + ArxPar becomes 360 - ArxPar.
                            Dim ff As New MfMake
                            CopyStyle(ff, gg)
                            With ff
                                .FigType = FigTypeConstants.FIG_CURVE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MaxX, MinY)
                                .AddData(MaxX + dY * scalY, MinY + dY)
                                .StartVector = 360.0! - ArPar
                                .StartVecLength = ArParl
                                .EndVector = 360.0! - ArxPar
                                .EndVecLength = ArxParl
                                .UseVector = MfMake.VectorStyleConstants.VECTOR_START_END
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff, figCopy)
                            End If
                            gg.Children.Add(ff)
                            ff.MfParent = gg
                            ' Tip up to the top corner; 360 - ArxPar maps to 180 + ArxPar and 360
                            ' - ArPar maps to 180 + ArPar.
                            Dim ff1 As New MfMake
                            CopyStyle(ff1, gg)
                            With ff1
                                .FigType = FigTypeConstants.FIG_CURVE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MaxX + dY * scalY, MinY + dY)
                                .AddData(MaxX, MinY + 2.0! * dY)
                                .StartVector = 180.0! + ArxPar
                                .StartVecLength = ArxParl
                                .EndVector = 180.0! + ArPar
                                .EndVecLength = ArParl
                                .UseVector = MfMake.VectorStyleConstants.VECTOR_START_END
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff1, figCopy)
                            End If
                            gg.Children.Add(ff1)
                            ff1.MfParent = gg
                            ' Return pass from the top corner, with the role swap as on the left;
                            ' 180 - ArxPar maps to ArxPar.
                            Dim ff2 As New MfMake
                            CopyStyle(ff2, gg)
                            With ff2
                                .FigType = FigTypeConstants.FIG_CURVE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MaxX, MinY + 2.0! * dY)
                                .AddData(MaxX + dY * scalY, MinY + dY)
                                .StartVector = ArxPar
                                .StartVecLength = ArxParl
                                .EndVector = ArPar
                                .EndVecLength = ArParl
                                .UseVector = MfMake.VectorStyleConstants.VECTOR_START_END
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff2, figCopy)
                            End If
                            gg.Children.Add(ff2)
                            ff2.MfParent = gg
                            ' Back from the tip to (MaxX, MinY), with ArPar mapped to 180 - ArPar.
                            Dim ff3 As New MfMake
                            CopyStyle(ff3, gg)
                            With ff3
                                .FigType = FigTypeConstants.FIG_CURVE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MaxX + dY * scalY, MinY + dY)
                                .AddData(MaxX, MinY)
                                .StartVector = 180.0! - ArPar
                                .StartVecLength = ArParl
                                .EndVector = 180.0! - ArxPar
                                .EndVecLength = ArxParl
                                .UseVector = MfMake.VectorStyleConstants.VECTOR_START_END
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff3, figCopy)
                            End If
                            gg.Children.Add(ff3)
                            ff3.MfParent = gg
                            ' Same four-link chain as the left brace.
                            ff.MfNext = ff1
                            ff1.MfPrev = ff
                            ff1.MfNext = ff2
                            ff2.MfPrev = ff1
                            ff2.MfNext = ff3
                            ff3.MfPrev = ff2
                            ff.Closed = True
                        End If
                    Else
                        'caso normale con gli archi di cerchio nel caso di scambio X con Y
                        'arco sinistro
                        If .LeftPar Then
                            ' Swapped lower brace, with its tip at (MinX + dX, MinY - dX*scalY).
                            ' Angles come from the upright left brace by θ → 270 - θ, so 180 +
                            ' ArPar gives 90 - ArPar and 180 + ArxPar gives 90 - ArxPar.
                            Dim ff As New MfMake
                            CopyStyle(ff, gg)
                            With ff
                                .FigType = FigTypeConstants.FIG_CURVE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MinX, MinY)
                                .AddData(MinX + dX, MinY - dX * scalY)
                                .StartVector = 90.0! - ArPar
                                .StartVecLength = ArParl
                                .EndVector = 90.0! - ArxPar
                                .EndVecLength = ArxParl
                                .UseVector = MfMake.VectorStyleConstants.VECTOR_START_END
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff, figCopy)
                            End If
                            gg.Children.Add(ff)
                            ff.MfParent = gg
                            ' Tip to the lower right corner; 360 - ArxPar maps to 270 + ArxPar.
                            Dim ff1 As New MfMake
                            CopyStyle(ff1, gg)
                            With ff1
                                .FigType = FigTypeConstants.FIG_CURVE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MinX + dX, MinY - dX * scalY)
                                .AddData(MinX + 2.0! * dX, MinY)
                                .StartVector = 270.0! + ArxPar
                                .StartVecLength = ArxParl
                                .EndVector = 270.0! + ArPar
                                .EndVecLength = ArParl
                                .UseVector = MfMake.VectorStyleConstants.VECTOR_START_END
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff1, figCopy)
                            End If
                            gg.Children.Add(ff1)
                            ff1.MfParent = gg
                            ' Return pass from (MinX + 2*dX, MinY), with ArxPar now at the box end
                            ' as in the upright return pieces.
                            Dim ff2 As New MfMake
                            CopyStyle(ff2, gg)
                            With ff2
                                .FigType = FigTypeConstants.FIG_CURVE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MinX + 2.0! * dX, MinY)
                                .AddData(MinX + dX, MinY - dX * scalY)
                                .StartVector = 90.0! + ArxPar
                                .StartVecLength = ArxParl
                                .EndVector = 90.0! + ArPar
                                .EndVecLength = ArParl
                                .UseVector = MfMake.VectorStyleConstants.VECTOR_START_END
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff2, figCopy)
                            End If
                            gg.Children.Add(ff2)
                            ff2.MfParent = gg
                            ' Back from the tip to (MinX, MinY), closing the loop's path at the
                            ' first piece's start point.
                            Dim ff3 As New MfMake
                            CopyStyle(ff3, gg)
                            With ff3
                                .FigType = FigTypeConstants.FIG_CURVE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MinX + dX, MinY - dX * scalY)
                                .AddData(MinX, MinY)
                                .StartVector = 270.0! - ArPar
                                .StartVecLength = ArParl
                                .EndVector = 270.0! - ArxPar
                                .EndVecLength = ArxParl
                                .UseVector = MfMake.VectorStyleConstants.VECTOR_START_END
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff3, figCopy)
                            End If
                            gg.Children.Add(ff3)
                            ff3.MfParent = gg
                            ff.MfNext = ff1
                            ff1.MfPrev = ff
                            ff1.MfNext = ff2
                            ff2.MfPrev = ff1
                            ff2.MfNext = ff3
                            ff3.MfPrev = ff2
                            ff.Closed = True
                        End If
                        'arco destro
                        If gg.RightPar Then
                            ' Upper brace: the lower one reflected across the horizontal. Each
                            ' angle is 360 minus the lower brace's angle, so 90 - ArPar gives 270
                            ' + ArPar.
                            Dim ff As New MfMake
                            CopyStyle(ff, gg)
                            With ff
                                .FigType = FigTypeConstants.FIG_CURVE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MinX, MaxY)
                                .AddData(MinX + dX, MaxY + dX * scalY)
                                .StartVector = 270.0! + ArPar
                                .StartVecLength = ArParl
                                .EndVector = 270.0! + ArxPar
                                .EndVecLength = ArxParl
                                .UseVector = MfMake.VectorStyleConstants.VECTOR_START_END
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff, figCopy)
                            End If
                            gg.Children.Add(ff)
                            ff.MfParent = gg
                            ' The lower angle 270 + ArxPar becomes 90 - ArxPar at the tip here.
                            Dim ff1 As New MfMake
                            CopyStyle(ff1, gg)
                            With ff1
                                .FigType = FigTypeConstants.FIG_CURVE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MinX + dX, MaxY + dX * scalY)
                                .AddData(MinX + 2.0! * dX, MaxY)
                                .StartVector = 90.0! - ArxPar
                                .StartVecLength = ArxParl
                                .EndVector = 90.0! - ArPar
                                .EndVecLength = ArParl
                                .UseVector = MfMake.VectorStyleConstants.VECTOR_START_END
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff1, figCopy)
                            End If
                            gg.Children.Add(ff1)
                            ff1.MfParent = gg
                            ' The return pass starts at the upper right corner, with 90 + ArxPar
                            ' reflected to 270 - ArxPar.
                            Dim ff2 As New MfMake
                            CopyStyle(ff2, gg)
                            With ff2
                                .FigType = FigTypeConstants.FIG_CURVE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MinX + 2.0! * dX, MaxY)
                                .AddData(MinX + dX, MaxY + dX * scalY)
                                .StartVector = 270.0! - ArxPar
                                .StartVecLength = ArxParl
                                .EndVector = 270.0! - ArPar
                                .EndVecLength = ArParl
                                .UseVector = MfMake.VectorStyleConstants.VECTOR_START_END
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff2, figCopy)
                            End If
                            gg.Children.Add(ff2)
                            ff2.MfParent = gg
                            ' Back to (MinX, MaxY); 270 - ArPar reflects to 90 + ArPar.
                            Dim ff3 As New MfMake
                            CopyStyle(ff3, gg)
                            With ff3
                                .FigType = FigTypeConstants.FIG_CURVE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MinX + dX, MaxY + dX * scalY)
                                .AddData(MinX, MaxY)
                                .StartVector = 90.0! + ArPar
                                .StartVecLength = ArParl
                                .EndVector = 90.0! + ArxPar
                                .EndVecLength = ArxParl
                                .UseVector = MfMake.VectorStyleConstants.VECTOR_START_END
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff3, figCopy)
                            End If
                            gg.Children.Add(ff3)
                            ff3.MfParent = gg
                            ' Four-link chain again, with Closed on the head only.
                            ff.MfNext = ff1
                            ff1.MfPrev = ff
                            ff1.MfNext = ff2
                            ff2.MfPrev = ff1
                            ff2.MfNext = ff3
                            ff3.MfPrev = ff2
                            ff.Closed = True
                        End If
                    End If
                ' Square bracket: one closed straight-line polygon per side, with no tangent
                ' vectors and no Next/Prev chaining.
                Case "["
                    If Not .ExchangeXY Then
                        If .LeftPar Then
                            ' The outline's nine points trace the outer edge, then the inner
                            ' cut-out, and repeat the start point at the end.
                            Dim ff As New MfMake
                            CopyStyle(ff, gg)
                            With ff
                                .FigType = FigTypeConstants.FIG_LINE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                ' With dY=5, scalY=0.2 and scalYinv=0.05, the path goes from
                                ' (MinX, MinY) out to MinX - 1 and up to MaxY, back to MinX, down
                                ' 0.25, in to MinX - 0.75, down to MinY + 0.25, back to MinX and
                                ' down to MinY. This leaves a 0.25 back bar and two 1-long,
                                ' 0.25-thick arms.
                                .AddData(MinX, MinY)
                                .AddData(MinX - dY * scalY, MinY)
                                .AddData(MinX - dY * scalY, MinY + 2.0! * dY)
                                .AddData(MinX, MinY + 2.0! * dY)
                                .AddData(MinX, MinY + (2.0! - scalYinv) * dY)
                                .AddData(MinX - dY * (scalY - scalYinv), MinY + (2.0! - scalYinv) * dY)
                                .AddData(MinX - dY * (scalY - scalYinv), MinY + scalYinv * dY)
                                .AddData(MinX, MinY + scalYinv * dY)
                                .AddData(MinX, MinY)
                                ' Closed is set inside the With before CalcPoints here, whereas
                                ' the curve shapes set it on the chain head after their pieces are
                                ' built.
                                .Closed = True
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff, figCopy)
                            End If
                            gg.Children.Add(ff)
                            ff.MfParent = gg
                        End If
                        ' Right square bracket: the same nine points with every x offset added to
                        ' MaxX.
                        If gg.RightPar Then
                            Dim ff As New MfMake
                            CopyStyle(ff, gg)
                            With ff
                                .FigType = FigTypeConstants.FIG_LINE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MaxX, MinY)
                                .AddData(MaxX + dY * scalY, MinY)
                                .AddData(MaxX + dY * scalY, MinY + 2.0! * dY)
                                .AddData(MaxX, MinY + 2.0! * dY)
                                .AddData(MaxX, MinY + (2.0! - scalYinv) * dY)
                                .AddData(MaxX + dY * (scalY - scalYinv), MinY + (2.0! - scalYinv) * dY)
                                .AddData(MaxX + dY * (scalY - scalYinv), MinY + scalYinv * dY)
                                .AddData(MaxX, MinY + scalYinv * dY)
                                .AddData(MaxX, MinY)
                                .Closed = True
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff, figCopy)
                            End If
                            gg.Children.Add(ff)
                            ff.MfParent = gg
                        End If
                    Else
                        ' Swapped lower bracket: the same outline turned to run along MinY, with
                        ' the back bar below the box and the arms at the two ends of the width
                        ' rising to MinY. All depths are measured in dX.
                        If .LeftPar Then
                            Dim ff As New MfMake
                            CopyStyle(ff, gg)
                            With ff
                                .FigType = FigTypeConstants.FIG_LINE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MinX, MinY)
                                .AddData(MinX, MinY - dX * scalY)
                                .AddData(MinX + 2.0! * dX, MinY - dX * scalY)
                                .AddData(MinX + 2.0! * dX, MinY)
                                ' The arm width is scalYinv*dX, so a box 10 wide with
                                ' scalYinv=0.05 gets arms 0.25 wide at each end, and the cut-out
                                ' spans x from MinX + 0.25 to MaxX - 0.25.
                                .AddData(MinX + (2.0! - scalYinv) * dX, MinY)
                                .AddData(MinX + (2.0! - scalYinv) * dX, MinY - dX * (scalY - scalYinv))
                                .AddData(MinX + scalYinv * dX, MinY - dX * (scalY - scalYinv))
                                .AddData(MinX + scalYinv * dX, MinY)
                                .AddData(MinX, MinY)
                                .Closed = True
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff, figCopy)
                            End If
                            gg.Children.Add(ff)
                            ff.MfParent = gg
                        End If
                        ' Upper bracket: the lower outline reflected onto MaxY, extending upward.
                        If gg.RightPar Then
                            Dim ff As New MfMake
                            CopyStyle(ff, gg)
                            With ff
                                .FigType = FigTypeConstants.FIG_LINE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MinX, MaxY)
                                .AddData(MinX, MaxY + dX * scalY)
                                .AddData(MinX + 2.0! * dX, MaxY + dX * scalY)
                                .AddData(MinX + 2.0! * dX, MaxY)
                                .AddData(MinX + (2.0! - scalYinv) * dX, MaxY)
                                .AddData(MinX + (2.0! - scalYinv) * dX, MaxY + dX * (scalY - scalYinv))
                                .AddData(MinX + scalYinv * dX, MaxY + dX * (scalY - scalYinv))
                                .AddData(MinX + scalYinv * dX, MaxY)
                                .AddData(MinX, MaxY)
                                .Closed = True
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff, figCopy)
                            End If
                            gg.Children.Add(ff)
                            ff.MfParent = gg
                        End If
                    End If
                ' Angle bracket: a closed seven-point chevron per side, with its tip pointing away
                ' from the box at mid-span.
                Case "<"
                    If Not .ExchangeXY Then
                        If .LeftPar Then
                            Dim ff As New MfMake
                            CopyStyle(ff, gg)
                            With ff
                                .FigType = FigTypeConstants.FIG_LINE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                ' With the sample numbers the path is (MinX, MinY), (MinX - 0.25,
                                ' MinY), tip (MinX - 1, MinY + 5), (MinX - 0.25, MaxY), (MinX,
                                ' MaxY), inner notch (MinX - 0.75, MinY + 5), and back to the
                                ' start.
                                .AddData(MinX, MinY)
                                .AddData(MinX - dY * scalYinv, MinY)
                                .AddData(MinX - dY * scalY, MinY + dY)
                                .AddData(MinX - dY * scalYinv, MinY + 2.0! * dY)
                                .AddData(MinX, MinY + 2.0! * dY)
                                ' The inner notch sits dY*scalYinv short of the outer tip, so the
                                ' two strokes stay about that thick where they meet.
                                .AddData(MinX - dY * (scalY - scalYinv), MinY + dY)
                                .AddData(MinX, MinY)
                                .Closed = True
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff, figCopy)
                            End If
                            gg.Children.Add(ff)
                            ff.MfParent = gg
                        End If
                        ' Right angle bracket: the same seven points mirrored onto MaxX, so its
                        ' tip points further right.
                        If gg.RightPar Then
                            Dim ff As New MfMake
                            CopyStyle(ff, gg)
                            With ff
                                .FigType = FigTypeConstants.FIG_LINE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MaxX, MinY)
                                .AddData(MaxX + dY * scalYinv, MinY)
                                .AddData(MaxX + dY * scalY, MinY + dY)
                                .AddData(MaxX + dY * scalYinv, MinY + 2.0! * dY)
                                .AddData(MaxX, MinY + 2.0! * dY)
                                .AddData(MaxX + dY * (scalY - scalYinv), MinY + dY)
                                .AddData(MaxX, MinY)
                                .Closed = True
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff, figCopy)
                            End If
                            gg.Children.Add(ff)
                            ff.MfParent = gg
                        End If
                    Else
                        ' Swapped lower chevron: the ends lie on MinY at MinX and MaxX, and the
                        ' tip points down to MinY - dX*scalY at the horizontal middle.
                        If .LeftPar Then
                            Dim ff As New MfMake
                            CopyStyle(ff, gg)
                            With ff
                                .FigType = FigTypeConstants.FIG_LINE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MinX, MinY)
                                .AddData(MinX, MinY - dX * scalYinv)
                                .AddData(MinX + dX, MinY - dX * scalY)
                                .AddData(MinX + 2.0! * dX, MinY - dX * scalYinv)
                                .AddData(MinX + 2.0! * dX, MinY)
                                ' The inner notch is dX*(scalY - scalYinv) below MinY, 0.75 for a
                                ' box 10 wide with the sample fractions.
                                .AddData(MinX + dX, MinY - dX * (scalY - scalYinv))
                                .AddData(MinX, MinY)
                                .Closed = True
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff, figCopy)
                            End If
                            gg.Children.Add(ff)
                            ff.MfParent = gg
                        End If
                        ' Upper chevron: the lower one reflected onto MaxY, with its tip pointing
                        ' upward.
                        If gg.RightPar Then
                            Dim ff As New MfMake
                            CopyStyle(ff, gg)
                            With ff
                                .FigType = FigTypeConstants.FIG_LINE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MinX, MaxY)
                                .AddData(MinX, MaxY + dX * scalYinv)
                                .AddData(MinX + dX, MaxY + dX * scalY)
                                .AddData(MinX + 2.0! * dX, MaxY + dX * scalYinv)
                                .AddData(MinX + 2.0! * dX, MaxY)
                                .AddData(MinX + dX, MaxY + dX * (scalY - scalYinv))
                                .AddData(MinX, MaxY)
                                .Closed = True
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff, figCopy)
                            End If
                            gg.Children.Add(ff)
                            ff.MfParent = gg
                        End If
                    End If
                ' Bar: one closed rectangle per side, parallel to the box edge and separated from
                ' it by a gap.
                Case "|"
                    If Not .ExchangeXY Then
                        If .LeftPar Then
                            Dim ff As New MfMake
                            CopyStyle(ff, gg)
                            With ff
                                .FigType = FigTypeConstants.FIG_LINE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                ' x runs from MinX - dY*(scalY - scalYinv) to MinX - dY*scalY and
                                ' y covers the full box height. With the sample numbers this is a
                                ' 0.25-wide bar whose near edge is 0.75 left of the box; the fifth
                                ' point repeats the first.
                                .AddData(MinX - dY * (scalY - scalYinv), MinY)
                                .AddData(MinX - dY * (scalY - scalYinv), MaxY)
                                .AddData(MinX - dY * scalY, MaxY)
                                .AddData(MinX - dY * scalY, MinY)
                                .AddData(MinX - dY * (scalY - scalYinv), MinY)
                                .Closed = True
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff, figCopy)
                            End If
                            gg.Children.Add(ff)
                            ff.MfParent = gg
                        End If
                        ' Right bar, with the same offsets added to MaxX.
                        If gg.RightPar Then
                            Dim ff As New MfMake
                            CopyStyle(ff, gg)
                            With ff
                                .FigType = FigTypeConstants.FIG_LINE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MaxX + dY * (scalY - scalYinv), MinY)
                                .AddData(MaxX + dY * (scalY - scalYinv), MaxY)
                                .AddData(MaxX + dY * scalY, MaxY)
                                .AddData(MaxX + dY * scalY, MinY)
                                .AddData(MaxX + dY * (scalY - scalYinv), MinY)
                                .Closed = True
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff, figCopy)
                            End If
                            gg.Children.Add(ff)
                            ff.MfParent = gg
                        End If
                    Else
                        ' Swapped lower bar: a horizontal strip spanning MinX to MaxX, lying
                        ' between dX*(scalY - scalYinv) and dX*scalY below MinY.
                        If .LeftPar Then
                            Dim ff As New MfMake
                            CopyStyle(ff, gg)
                            With ff
                                .FigType = FigTypeConstants.FIG_LINE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MinX, MinY - dX * (scalY - scalYinv))
                                .AddData(MaxX, MinY - dX * (scalY - scalYinv))
                                .AddData(MaxX, MinY - dX * scalY)
                                .AddData(MinX, MinY - dX * scalY)
                                .AddData(MinX, MinY - dX * (scalY - scalYinv))
                                .Closed = True
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff, figCopy)
                            End If
                            gg.Children.Add(ff)
                            ff.MfParent = gg
                        End If
                        ' Upper bar: the same strip above MaxY.
                        If gg.RightPar Then
                            Dim ff As New MfMake
                            CopyStyle(ff, gg)
                            With ff
                                .FigType = FigTypeConstants.FIG_LINE
                                .LineWidth = 0.1!
                                .LineStyle = LineStyleConstants.Solid
                                .AddData(MinX, MaxY + dX * (scalY - scalYinv))
                                .AddData(MaxX, MaxY + dX * (scalY - scalYinv))
                                .AddData(MaxX, MaxY + dX * scalY)
                                .AddData(MinX, MaxY + dX * scalY)
                                .AddData(MinX, MaxY + dX * (scalY - scalYinv))
                                .Closed = True
                                .CalcPoints(False)
                            End With
                            If bAddItem Then
                                AddMfItemBefore(ff, figCopy)
                            End If
                            gg.Children.Add(ff)
                            ff.MfParent = gg
                        End If
                    End If
            End Select
        End With
        ' In page mode, gg goes back in front of the placeholder, which puts it after all of its
        ' generated pieces. The placeholder is then dropped, so the rebuilt group occupies the
        ' slot the placeholder held.
        If bAddItem Then
            AddMfItemBefore(gg, figCopy)
            RemoveMfItem(figCopy, False)
        End If
    End Sub
End Module
