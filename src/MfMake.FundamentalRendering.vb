Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Drawing.Drawing2D

Partial Friend Class MfMake

#Region "Render Fundamental"

    Private Function RenderFundamental(ByRef phdc As Int32) As Boolean
        'Returns true if the fundamental was passed to RenderAsLineObject()
        'for rendering and that routine completed successfully.

        'It handles several different kinds of fundamentals.
        'FundType of "string" means can NEVER render - is text
        If m_FundType = "string" Then
            ' Text fundamentals are never drawn here, whatever their line or fill style.
            Return False
        End If

        ' Only with the SW border allowed or a line style at BIN100 or above is line rendering
        ' considered. Otherwise the shape path below draws the outline.
        If AllowSWBorder OrElse LineStyle >= BIN100 Then
            ' axisarea and table never go to line rendering. Thin, none and none-dash outlines
            ' stay in shape mode even when the outer test passes.
            If FundType <> "axisarea" AndAlso FundType <> "table" AndAlso m_LineStyle <> modMain.LineStyleConstants.Solid AndAlso m_LineStyle <> modMain.LineStyleConstants.Invisible AndAlso m_LineStyle <> modMain.LineStyleConstants.InsideSolid Then
                Return RenderAsLineObject(phdc)
            End If
        End If

        'Become Shape mode here and beyond.
        Dim r_Scale As Single = pubRenderScaling 'Scale factor for unit metafile.
        Dim LineWidthScaled As Single      'Use correctly scaled width of line.
        ' Page drawing scales line width by pubPageLineScaling instead of pubRenderScaling.
        ' Example: LineWidth 2 with a factor of 1.5 gives 3.
        If pubPageDrawing Then
            'Use alternate scaling factor when drawing onto page.
            LineWidthScaled = LineWidth * pubPageLineScaling
        Else
            LineWidthScaled = LineWidth * r_Scale
        End If
        'Make sure line at least 1 unit in both shape and page drawing
        'widths.
        If LineWidthScaled < 1 Then LineWidthScaled = 1

        ' Saved so every combined shape can force GPEN_NONE or GPEN_FLAT for its overlay shape and
        ' then restore the caller's pen before leaving the case.
        Dim HoldOp As Int32 = GeometricPen

        Dim DrawDirect As Boolean = False
        ' Or, not OrElse, so GetObjectType is always called. Metafile DCs, line conversion and
        ' metafile rendering get plain GDI calls on the hdc. Everything else is drawn through a
        ' GDI+ Graphics built on the same hdc.
        If GetObjectType(phdc) = modMain.GDI_OBJECT_TYPE.OBJ_METADC Or pubInConvertToLine Or pubRenderMetafile Then DrawDirect = True
        Select Case FundType
            Case "rect"
                If DrawDirect Then
                    ' The hdc overload of DrawRect takes an extra trailing 0 that the Graphics
                    ' overload does not.
                    DrawRect(phdc, r_Scale, LineWidthScaled, False, 0)
                Else
                    'Else output with GDI+ command(s) to existing pDC.
                    Using g As Graphics = Graphics.FromHdc(phdc)
                        ' The Using disposes the Graphics when the shape is done, before the next
                        ' fundamental is rendered on this hdc.
                        DrawRect(g, r_Scale, LineWidthScaled, False)
                    End Using
                End If
            Case "ellipse"
                If DrawDirect Then
                    DrawEllipse(phdc, r_Scale, LineWidthScaled)
                Else
                    Using g As Graphics = Graphics.FromHdc(phdc)
                        DrawEllipse(g, r_Scale, LineWidthScaled)
                    End Using
                End If
            Case "oellipse"
                If DrawDirect Then
                    DrawOEllipse(phdc, r_Scale, LineWidthScaled, False)
                Else
                    Using g As Graphics = Graphics.FromHdc(phdc)
                        DrawOEllipse(g, r_Scale, LineWidthScaled, False)
                    End Using
                End If
            Case "rrect"
                If DrawDirect Then
                    DrawRoundRect(phdc, r_Scale, LineWidthScaled)
                Else
                    Using g As Graphics = Graphics.FromHdc(phdc)
                        DrawRoundRect(g, r_Scale, LineWidthScaled)
                    End Using
                End If
            Case "tridown"
                If DrawDirect Then
                    DrawTriangleDown(phdc, r_Scale, LineWidthScaled)
                Else
                    Using g As Graphics = Graphics.FromHdc(phdc)
                        DrawTriangleDown(g, r_Scale, LineWidthScaled)
                    End Using
                End If
            Case "triup"
                If DrawDirect Then
                    DrawTriangleUp(phdc, r_Scale, LineWidthScaled)
                Else
                    Using g As Graphics = Graphics.FromHdc(phdc)
                        DrawTriangleUp(g, r_Scale, LineWidthScaled)
                    End Using
                End If
            Case "trileft"
                If DrawDirect Then
                    DrawTriangleLeft(phdc, r_Scale, LineWidthScaled)
                Else
                    Using g As Graphics = Graphics.FromHdc(phdc)
                        DrawTriangleLeft(g, r_Scale, LineWidthScaled)
                    End Using
                End If
            Case "triright"
                If DrawDirect Then
                    DrawTriangleRight(phdc, r_Scale, LineWidthScaled)
                Else
                    Using g As Graphics = Graphics.FromHdc(phdc)
                        DrawTriangleRight(g, r_Scale, LineWidthScaled)
                    End Using
                End If
            Case "rhombus"
                If DrawDirect Then
                    DrawRhombus(phdc, r_Scale, LineWidthScaled, False)
                Else
                    Using g As Graphics = Graphics.FromHdc(phdc)
                        DrawRhombus(g, r_Scale, LineWidthScaled, False)
                    End Using
                End If
            Case "product"
                If DrawDirect Then
                    DrawProduct(phdc, r_Scale, LineWidthScaled, False, False)
                Else
                    Using g As Graphics = Graphics.FromHdc(phdc)
                        DrawProduct(g, r_Scale, LineWidthScaled, False, False)
                    End Using
                End If
            Case "cross"
                If DrawDirect Then
                    DrawCross(phdc, r_Scale, LineWidthScaled, False)
                Else
                    Using g As Graphics = Graphics.FromHdc(phdc)
                        DrawCross(g, r_Scale, LineWidthScaled, False)
                    End Using
                End If
            ' rectarea is skipped when pubHideRectArea is set, and returns False like the other
            ' shapes.
            Case "rectarea"
                'Do not draw this rect. - handled by axisrectangle bkgnd.
                If pubHideRectArea Then
                    Exit Select
                End If
                ' rectarea always draws through the hdc, whatever DrawDirect says.
                DrawRectArea(phdc, r_Scale)
            Case "dbl_ellipse"
                If DrawDirect Then
                    'For common fill on two ellipses mode.
                    DrawEllipse(phdc, r_Scale, LineWidthScaled)
                    ' With transparent fill the second ellipse keeps the current shadow mode, so
                    ' both ellipses can cast one.
                    If FillStyle = modMain.FillStyleConstants.FSTransparent Then
                        DrawEllipse(phdc, r_Scale, LineWidthScaled, True)
                    Else
                        ' With a fill, the second ellipse is drawn with shadows off so only the
                        ' first casts one. The mode is restored before leaving the case.
                        Dim HoldShadowMode As Int32 = DropShadowMode
                        DropShadowMode = modMain.DropShadowModeConstants.DSNone
                        DrawEllipse(phdc, r_Scale, LineWidthScaled, True)
                        DropShadowMode = HoldShadowMode
                    End If
                Else
                    Using g As Graphics = Graphics.FromHdc(phdc)
                        DrawEllipse(g, r_Scale, LineWidthScaled)
                        If FillStyle = modMain.FillStyleConstants.FSTransparent Then
                            DrawEllipse(g, r_Scale, LineWidthScaled, True)
                        Else
                            Dim HoldShadowMode As Int32 = DropShadowMode
                            DropShadowMode = modMain.DropShadowModeConstants.DSNone
                            DrawEllipse(g, r_Scale, LineWidthScaled, True)
                            DropShadowMode = HoldShadowMode
                        End If
                    End Using
                End If
            Case "ellipse_product"
                If DrawDirect Then
                    'Example of two shapes (here an ellipse and a product)
                    'on top of each other.
                    If FillStyle = modMain.FillStyleConstants.FSTransparent Then
                        ' A nonzero hRgnDropShadowGroup converts to True under Option Strict Off.
                        ' So while a group region is held, or when no shadow is wanted, the two
                        ' shapes draw as is and no second two-phase shadow is started.
                        If DropShadowMode = modMain.DropShadowModeConstants.DSNone OrElse hRgnDropShadowGroup Then
                            DrawEllipse(phdc, r_Scale, LineWidthScaled)
                            GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                            DrawProduct(phdc, r_Scale, LineWidthScaled, True, True)
                            GeometricPen = HoldOp
                        Else
                            'We are in drop shadow mode.
                            'Do this by toggling pubWaitForDropShadowGroup
                            'and using hRgnDropShadowGroup to capture current
                            'clipping region adjusted relative to the shapes.
                            pubWaitForDropShadowGroup = True
                            ' The region starts empty (0,0,0,0), so the shadow base holds only
                            ' what the following draw calls add while pubWaitForDropShadowGroup is
                            ' set. It must exist before the first draw call of this pass.
                            hRgnDropShadowGroup = CreateRectRgn(0, 0, 0, 0)

                            'Draw only the fill region.
                            DrawEllipse(phdc, r_Scale, LineWidthScaled)
                            'Draw only the transparent component with no fill.
                            GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                            DrawProduct(phdc, r_Scale, LineWidthScaled, True, True)
                            GeometricPen = HoldOp
                            'Now turn off the wait mode and call
                            'DropShadowHrgn() with base of shadow in hRgnDropShadowGroup.
                            pubWaitForDropShadowGroup = False
                            ' The wait flag is cleared before this call and the handle is still
                            ' the captured region. The shadow is painted after the capture pass
                            ' and before the visible pass, so the second pass's shapes cover it.
                            DropShadowHrgn(phdc, hRgnDropShadowGroup, r_Scale,
                            DropShadowMode, DropShadowWidth, DropShadowColor,
                            DropShadowDistance, DropShadowAngle)
                            'shadow has been drawn so clear handle to base
                            'region now and resume drop shadow mode.
                            hRgnDropShadowGroup = 0
                            ' The visible pass runs with the flag set again but with
                            ' hRgnDropShadowGroup at 0. The flag is cleared right after, so shapes
                            ' rendered later do not start grouping.
                            pubWaitForDropShadowGroup = True
                            DrawEllipse(phdc, r_Scale, LineWidthScaled)
                            GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                            DrawProduct(phdc, r_Scale, LineWidthScaled, True, True)
                            GeometricPen = HoldOp
                            'toggle off drop shadow group to prevent later 
                            'begins while not in first phase.
                            pubWaitForDropShadowGroup = False
                        End If
                    Else
                        ' Filled case: the ellipse casts its own shadow. The product is then drawn
                        ' with shadows off and no geometric pen, so only one shadow appears and no
                        ' two-phase grouping is used.
                        DrawEllipse(phdc, r_Scale, LineWidthScaled)
                        ' Save and restore around the product only, so the ellipse above has
                        ' already used the caller's shadow mode.
                        Dim HoldShadowMode As Int32 = DropShadowMode
                        DropShadowMode = modMain.DropShadowModeConstants.DSNone
                        GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                        DrawProduct(phdc, r_Scale, LineWidthScaled, True, True)
                        GeometricPen = HoldOp
                        DropShadowMode = HoldShadowMode
                    End If
                Else
                    If FillStyle = modMain.FillStyleConstants.FSTransparent Then
                        ' Same decision as the direct branch. A nonzero group handle or DSNone
                        ' takes the plain path with no shadow phases.
                        If DropShadowMode = modMain.DropShadowModeConstants.DSNone OrElse hRgnDropShadowGroup Then
                            'draw as is - no shadow effects.
                            Using g As Graphics = Graphics.FromHdc(phdc)
                                DrawEllipse(g, r_Scale, LineWidthScaled)
                                GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                                DrawProduct(g, r_Scale, LineWidthScaled, True, True)
                                GeometricPen = HoldOp
                            End Using
                        Else
                            'We are in drop shadow mode.
                            'Do this by toggling pubWaitForDropShadowGroup
                            'and using hRgnDropShadowGroup to capture current
                            'clipping region adjusted relative to the shapes.
                            pubWaitForDropShadowGroup = True
                            ' The capture pass uses the hdc overloads even in this GDI+ branch.
                            ' Only the visible pass below wraps a Graphics, and it is disposed
                            ' before the flag is cleared.
                            hRgnDropShadowGroup = CreateRectRgn(0, 0, 0, 0)

                            'Draw only the fill region.
                            DrawEllipse(phdc, r_Scale, LineWidthScaled)
                            'Draw only the transparent component with no fill.
                            GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                            DrawProduct(phdc, r_Scale, LineWidthScaled, True, True)
                            GeometricPen = HoldOp
                            'Now turn off the wait mode and call
                            'DropShadowHrgn() with base of shadow in hRgnDropShadowGroup.
                            pubWaitForDropShadowGroup = False
                            ' Shadow first, then the shapes in the Graphics pass below, so the
                            ' shapes end up on top of it.
                            DropShadowHrgn(phdc, hRgnDropShadowGroup, r_Scale,
                            DropShadowMode, DropShadowWidth, DropShadowColor,
                            DropShadowDistance, DropShadowAngle)
                            'shadow has been drawn so clear handle to base
                            'region now and resume drop shadow mode.
                            hRgnDropShadowGroup = 0
                            pubWaitForDropShadowGroup = True
                            Using g As Graphics = Graphics.FromHdc(phdc)
                                DrawEllipse(g, r_Scale, LineWidthScaled)
                                GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                                DrawProduct(g, r_Scale, LineWidthScaled, True, True)
                                GeometricPen = HoldOp
                            End Using
                            'toggle off drop shadow group to prevent later 
                            'begins while not in first phase.
                            pubWaitForDropShadowGroup = False
                        End If
                    Else
                        ' Declared outside the Using but only set after the ellipse is drawn, so
                        ' the ellipse keeps the caller's shadow mode.
                        Dim HoldShadowMode As Int32
                        Using g As Graphics = Graphics.FromHdc(phdc)
                            DrawEllipse(g, r_Scale, LineWidthScaled)
                            HoldShadowMode = DropShadowMode
                            DropShadowMode = modMain.DropShadowModeConstants.DSNone
                            GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                            DrawProduct(g, r_Scale, LineWidthScaled, True, True)
                            GeometricPen = HoldOp
                            ' Restored inside the Using, before the Graphics is disposed.
                            DropShadowMode = HoldShadowMode
                        End Using
                    End If
                End If
            ' Same structure as ellipse_product, with a cross overlay drawn with GPEN_NONE.
            Case "ellipse_cross"
                If DrawDirect Then
                    'Example of two shapes (here an ellipse and a cross)
                    'on top of each other.
                    If FillStyle = modMain.FillStyleConstants.FSTransparent Then
                        If DropShadowMode = modMain.DropShadowModeConstants.DSNone OrElse hRgnDropShadowGroup Then
                            DrawEllipse(phdc, r_Scale, LineWidthScaled)
                            GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                            DrawCross(phdc, r_Scale, LineWidthScaled, True)
                            GeometricPen = HoldOp
                        Else
                            'We are in drop shadow mode.
                            'Do this by toggling pubWaitForDropShadowGroup
                            'and using hRgnDropShadowGroup to capture current
                            'clipping region adjusted relative to the shapes.
                            pubWaitForDropShadowGroup = True
                            ' Empty base region for the capture pass of the ellipse and cross.
                            hRgnDropShadowGroup = CreateRectRgn(0, 0, 0, 0)

                            'Draw only the fill region.
                            DrawEllipse(phdc, r_Scale, LineWidthScaled)
                            'Draw only the transparent component with no fill.
                            GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                            DrawCross(phdc, r_Scale, LineWidthScaled, True)
                            GeometricPen = HoldOp
                            'Now turn off the wait mode and call
                            'DropShadowHrgn() with base of shadow in hRgnDropShadowGroup.
                            pubWaitForDropShadowGroup = False
                            ' The cross and ellipse are painted over this shadow by the second
                            ' pass.
                            DropShadowHrgn(phdc, hRgnDropShadowGroup, r_Scale,
                            DropShadowMode, DropShadowWidth, DropShadowColor,
                            DropShadowDistance, DropShadowAngle)
                            'shadow has been drawn so clear handle to base
                            'region now and resume drop shadow mode.
                            hRgnDropShadowGroup = 0
                            pubWaitForDropShadowGroup = True
                            DrawEllipse(phdc, r_Scale, LineWidthScaled)
                            GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                            DrawCross(phdc, r_Scale, LineWidthScaled, True)
                            GeometricPen = HoldOp
                            'toggle off drop shadow group to prevent later 
                            'begins while not in first phase.
                            pubWaitForDropShadowGroup = False
                        End If
                    Else
                        DrawEllipse(phdc, r_Scale, LineWidthScaled)
                        Dim HoldShadowMode As Int32 = DropShadowMode
                        DropShadowMode = modMain.DropShadowModeConstants.DSNone
                        GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                        DrawCross(phdc, r_Scale, LineWidthScaled, True)
                        GeometricPen = HoldOp
                        DropShadowMode = HoldShadowMode
                    End If
                Else
                    If FillStyle = modMain.FillStyleConstants.FSTransparent Then
                        If DropShadowMode = modMain.DropShadowModeConstants.DSNone OrElse hRgnDropShadowGroup Then
                            'draw as is - no shadow effects.
                            Using g As Graphics = Graphics.FromHdc(phdc)
                                DrawEllipse(g, r_Scale, LineWidthScaled)
                                GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                                DrawCross(g, r_Scale, LineWidthScaled, True)
                                GeometricPen = HoldOp
                            End Using
                        Else
                            'We are in drop shadow mode.
                            'Do this by toggling pubWaitForDropShadowGroup
                            'and using hRgnDropShadowGroup to capture current
                            'clipping region adjusted relative to the shapes.
                            pubWaitForDropShadowGroup = True
                            ' Capture pass uses the hdc overloads. The Graphics is only created
                            ' for the visible pass.
                            hRgnDropShadowGroup = CreateRectRgn(0, 0, 0, 0)

                            'Draw only the fill region.
                            DrawEllipse(phdc, r_Scale, LineWidthScaled)
                            'Draw only the transparent component with no fill.
                            GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                            DrawCross(phdc, r_Scale, LineWidthScaled, True)
                            GeometricPen = HoldOp
                            'Now turn off the wait mode and call
                            'DropShadowHrgn() with base of shadow in hRgnDropShadowGroup.
                            pubWaitForDropShadowGroup = False
                            DropShadowHrgn(phdc, hRgnDropShadowGroup, r_Scale,
                            DropShadowMode, DropShadowWidth, DropShadowColor,
                            DropShadowDistance, DropShadowAngle)
                            'shadow has been drawn so clear handle to base
                            'region now and resume drop shadow mode.
                            hRgnDropShadowGroup = 0
                            pubWaitForDropShadowGroup = True
                            Using g As Graphics = Graphics.FromHdc(phdc)
                                DrawEllipse(g, r_Scale, LineWidthScaled)
                                GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                                DrawCross(g, r_Scale, LineWidthScaled, True)
                                GeometricPen = HoldOp
                            End Using
                            'toggle off drop shadow group to prevent later 
                            'begins while not in first phase.
                            pubWaitForDropShadowGroup = False
                        End If
                    Else
                        Dim HoldShadowMode As Int32
                        Using g As Graphics = Graphics.FromHdc(phdc)
                            DrawEllipse(g, r_Scale, LineWidthScaled)
                            ' Shadow mode is turned off only for the cross and restored before the
                            ' Graphics is disposed.
                            HoldShadowMode = DropShadowMode
                            DropShadowMode = modMain.DropShadowModeConstants.DSNone
                            GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                            DrawCross(g, r_Scale, LineWidthScaled, True)
                            GeometricPen = HoldOp
                            DropShadowMode = HoldShadowMode
                        End Using
                    End If
                End If
            ' Same pattern as dbl_ellipse. The second rectangle casts a shadow only when the fill
            ' is transparent.
            Case "dbl_rect"
                If DrawDirect Then
                    DrawRect(phdc, r_Scale, LineWidthScaled, False, 0)
                    'For common fill on two rectangles mode.
                    If FillStyle = modMain.FillStyleConstants.FSTransparent Then
                        DrawRect(phdc, r_Scale, LineWidthScaled, True, 0)
                    Else
                        ' Shadow mode is held and restored so only the first rectangle casts a
                        ' shadow on a filled pair.
                        Dim HoldShadowMode As Int32 = DropShadowMode
                        DropShadowMode = modMain.DropShadowModeConstants.DSNone
                        DrawRect(phdc, r_Scale, LineWidthScaled, True, 0)
                        DropShadowMode = HoldShadowMode
                    End If
                Else
                    Using g As Graphics = Graphics.FromHdc(phdc)
                        DrawRect(g, r_Scale, LineWidthScaled, False)
                        If FillStyle = modMain.FillStyleConstants.FSTransparent Then
                            DrawRect(g, r_Scale, LineWidthScaled, True)
                        Else
                            Dim HoldShadowMode As Int32 = DropShadowMode
                            DropShadowMode = modMain.DropShadowModeConstants.DSNone
                            DrawRect(g, r_Scale, LineWidthScaled, True)
                            DropShadowMode = HoldShadowMode
                        End If
                    End Using
                End If
            ' Same two-phase shadow sequence as ellipse_product, with a rectangle as the base
            ' shape. DrawProduct gets False as its last argument here, where ellipse_product
            ' passes True.
            Case "rect_product"
                If DrawDirect Then
                    'Example of two shapes (here a rectangle and a product)
                    'on top of each other.
                    If FillStyle = modMain.FillStyleConstants.FSTransparent Then
                        ' A nonzero group handle or DSNone draws the pair plainly, with no shadow
                        ' phases.
                        If DropShadowMode = modMain.DropShadowModeConstants.DSNone OrElse hRgnDropShadowGroup Then
                            DrawRect(phdc, r_Scale, LineWidthScaled, False, 0)
                            GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                            DrawProduct(phdc, r_Scale, LineWidthScaled, True, False)
                            GeometricPen = HoldOp
                        Else
                            'We are in drop shadow mode.
                            'Do this by toggling pubWaitForDropShadowGroup
                            'and using hRgnDropShadowGroup to capture current
                            'clipping region adjusted relative to the shapes.
                            pubWaitForDropShadowGroup = True
                            ' Empty region, filled by the capture pass that follows.
                            hRgnDropShadowGroup = CreateRectRgn(0, 0, 0, 0)

                            'Draw only the fill region.
                            DrawRect(phdc, r_Scale, LineWidthScaled, False, 0)
                            'Draw only the transparent component with no fill.
                            GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                            DrawProduct(phdc, r_Scale, LineWidthScaled, True, False)
                            GeometricPen = HoldOp
                            'Now turn off the wait mode and call
                            'DropShadowHrgn() with base of shadow in hRgnDropShadowGroup.
                            pubWaitForDropShadowGroup = False
                            ' Shadow drawn between the capture and visible passes, so the shapes
                            ' cover it.
                            DropShadowHrgn(phdc, hRgnDropShadowGroup, r_Scale,
                            DropShadowMode, DropShadowWidth, DropShadowColor,
                            DropShadowDistance, DropShadowAngle)
                            'shadow has been drawn so clear handle to base
                            'region now and resume drop shadow mode.
                            hRgnDropShadowGroup = 0
                            pubWaitForDropShadowGroup = True
                            DrawRect(phdc, r_Scale, LineWidthScaled, False, 0)
                            GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                            DrawProduct(phdc, r_Scale, LineWidthScaled, True, False)
                            GeometricPen = HoldOp
                            'toggle off drop shadow group to prevent later 
                            'begins while not in first phase.
                            pubWaitForDropShadowGroup = False
                        End If
                    Else
                        DrawRect(phdc, r_Scale, LineWidthScaled, False, 0)
                        Dim HoldShadowMode As Int32 = DropShadowMode
                        DropShadowMode = modMain.DropShadowModeConstants.DSNone
                        GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                        DrawProduct(phdc, r_Scale, LineWidthScaled, True, False)
                        GeometricPen = HoldOp
                        DropShadowMode = HoldShadowMode
                    End If
                Else
                    If FillStyle = modMain.FillStyleConstants.FSTransparent Then
                        If DropShadowMode = modMain.DropShadowModeConstants.DSNone OrElse hRgnDropShadowGroup Then
                            'draw as is - no shadow effects.
                            Using g As Graphics = Graphics.FromHdc(phdc)
                                DrawRect(g, r_Scale, LineWidthScaled, False)
                                GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                                DrawProduct(g, r_Scale, LineWidthScaled, True, False)
                                GeometricPen = HoldOp
                            End Using
                        Else
                            'We are in drop shadow mode.
                            'Do this by toggling pubWaitForDropShadowGroup
                            'and using hRgnDropShadowGroup to capture current
                            'clipping region adjusted relative to the shapes.
                            pubWaitForDropShadowGroup = True
                            ' Capture pass through the hdc. Only the visible pass below uses a
                            ' Graphics.
                            hRgnDropShadowGroup = CreateRectRgn(0, 0, 0, 0)

                            'Draw only the fill region.
                            DrawRect(phdc, r_Scale, LineWidthScaled, False, 0)
                            'Draw only the transparent component with no fill.
                            GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                            DrawProduct(phdc, r_Scale, LineWidthScaled, True, False)
                            GeometricPen = HoldOp
                            'Now turn off the wait mode and call
                            'DropShadowHrgn() with base of shadow in hRgnDropShadowGroup.
                            pubWaitForDropShadowGroup = False
                            DropShadowHrgn(phdc, hRgnDropShadowGroup, r_Scale,
                            DropShadowMode, DropShadowWidth, DropShadowColor,
                            DropShadowDistance, DropShadowAngle)
                            'shadow has been drawn so clear handle to base
                            'region now and resume drop shadow mode.
                            hRgnDropShadowGroup = 0
                            pubWaitForDropShadowGroup = True
                            Using g As Graphics = Graphics.FromHdc(phdc)
                                DrawRect(g, r_Scale, LineWidthScaled, False)
                                GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                                DrawProduct(g, r_Scale, LineWidthScaled, True, False)
                                GeometricPen = HoldOp
                            End Using
                            'toggle off drop shadow group to prevent later 
                            'begins while not in first phase.
                            pubWaitForDropShadowGroup = False
                        End If
                    Else
                        Dim HoldShadowMode As Int32
                        Using g As Graphics = Graphics.FromHdc(phdc)
                            DrawRect(g, r_Scale, LineWidthScaled, False)
                            ' Held after the rectangle is drawn, so only the product is drawn with
                            ' shadows off.
                            HoldShadowMode = DropShadowMode
                            DropShadowMode = modMain.DropShadowModeConstants.DSNone
                            GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                            DrawProduct(g, r_Scale, LineWidthScaled, True, False)
                            GeometricPen = HoldOp
                            DropShadowMode = HoldShadowMode
                        End Using
                    End If
                End If
            ' Same two-phase structure as rect_product, with a cross overlay.
            Case "rect_cross"
                If DrawDirect Then
                    'Example of two shapes (here a rectangle and a cross)
                    'on top of each other.
                    If FillStyle = modMain.FillStyleConstants.FSTransparent Then
                        If DropShadowMode = modMain.DropShadowModeConstants.DSNone OrElse hRgnDropShadowGroup Then
                            DrawRect(phdc, r_Scale, LineWidthScaled, False, 0)
                            GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                            DrawCross(phdc, r_Scale, LineWidthScaled, True)
                            GeometricPen = HoldOp
                        Else
                            'We are in drop shadow mode.
                            'Do this by toggling pubWaitForDropShadowGroup
                            'and using hRgnDropShadowGroup to capture current
                            'clipping region adjusted relative to the shapes.
                            pubWaitForDropShadowGroup = True
                            ' Empty base region, filled by the capture pass.
                            hRgnDropShadowGroup = CreateRectRgn(0, 0, 0, 0)

                            'Draw only the fill region.
                            DrawRect(phdc, r_Scale, LineWidthScaled, False, 0)
                            'Draw only the transparent component with no fill.
                            GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                            DrawCross(phdc, r_Scale, LineWidthScaled, True)
                            GeometricPen = HoldOp
                            'Now turn off the wait mode and call
                            'DropShadowHrgn() with base of shadow in hRgnDropShadowGroup.
                            pubWaitForDropShadowGroup = False
                            ' Shadow drawn between the two passes.
                            DropShadowHrgn(phdc, hRgnDropShadowGroup, r_Scale,
                            DropShadowMode, DropShadowWidth, DropShadowColor,
                            DropShadowDistance, DropShadowAngle)
                            'shadow has been drawn so clear handle to base
                            'region now and resume drop shadow mode.
                            hRgnDropShadowGroup = 0
                            pubWaitForDropShadowGroup = True
                            DrawRect(phdc, r_Scale, LineWidthScaled, False, 0)
                            GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                            DrawCross(phdc, r_Scale, LineWidthScaled, True)
                            GeometricPen = HoldOp
                            'toggle off drop shadow group to prevent later 
                            'begins while not in first phase.
                            pubWaitForDropShadowGroup = False
                        End If
                    Else
                        DrawRect(phdc, r_Scale, LineWidthScaled, False, 0)
                        Dim HoldShadowMode As Int32 = DropShadowMode
                        DropShadowMode = modMain.DropShadowModeConstants.DSNone
                        GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                        DrawCross(phdc, r_Scale, LineWidthScaled, True)
                        GeometricPen = HoldOp
                        DropShadowMode = HoldShadowMode
                    End If
                Else
                    If FillStyle = modMain.FillStyleConstants.FSTransparent Then
                        If DropShadowMode = modMain.DropShadowModeConstants.DSNone OrElse hRgnDropShadowGroup Then
                            'draw as is - no shadow effects.
                            Using g As Graphics = Graphics.FromHdc(phdc)
                                DrawRect(g, r_Scale, LineWidthScaled, False)
                                GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                                DrawCross(g, r_Scale, LineWidthScaled, True)
                                GeometricPen = HoldOp
                            End Using
                        Else
                            'We are in drop shadow mode.
                            'Do this by toggling pubWaitForDropShadowGroup
                            'and using hRgnDropShadowGroup to capture current
                            'clipping region adjusted relative to the shapes.
                            pubWaitForDropShadowGroup = True
                            ' Capture pass through the hdc. The visible pass uses a Graphics.
                            hRgnDropShadowGroup = CreateRectRgn(0, 0, 0, 0)

                            'Draw only the fill region.
                            DrawRect(phdc, r_Scale, LineWidthScaled, False, 0)
                            'Draw only the transparent component with no fill.
                            GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                            DrawCross(phdc, r_Scale, LineWidthScaled, True)
                            GeometricPen = HoldOp
                            'Now turn off the wait mode and call
                            'DropShadowHrgn() with base of shadow in hRgnDropShadowGroup.
                            pubWaitForDropShadowGroup = False
                            DropShadowHrgn(phdc, hRgnDropShadowGroup, r_Scale,
                            DropShadowMode, DropShadowWidth, DropShadowColor,
                            DropShadowDistance, DropShadowAngle)
                            'shadow has been drawn so clear handle to base
                            'region now and resume drop shadow mode.
                            hRgnDropShadowGroup = 0
                            pubWaitForDropShadowGroup = True
                            Using g As Graphics = Graphics.FromHdc(phdc)
                                DrawRect(g, r_Scale, LineWidthScaled, False)
                                GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                                DrawCross(g, r_Scale, LineWidthScaled, True)
                                GeometricPen = HoldOp
                            End Using
                            'toggle off drop shadow group to prevent later 
                            'begins while not in first phase.
                            pubWaitForDropShadowGroup = False
                        End If
                    Else
                        Dim HoldShadowMode As Int32
                        Using g As Graphics = Graphics.FromHdc(phdc)
                            DrawRect(g, r_Scale, LineWidthScaled, False)
                            HoldShadowMode = DropShadowMode
                            DropShadowMode = modMain.DropShadowModeConstants.DSNone
                            GeometricPen = modMain.GeometricPenConstants.GPEN_NONE
                            DrawCross(g, r_Scale, LineWidthScaled, True)
                            GeometricPen = HoldOp
                            DropShadowMode = HoldShadowMode
                        End Using
                    End If
                End If
            ' Unlike the other combined shapes, the overlay here is drawn with GPEN_FLAT rather
            ' than GPEN_NONE. Restore HoldOp after every rhombus call.
            Case "rect_rhombus"
                If DrawDirect Then
                    'Example of two shapes (here a rectangle and a rhombus
                    'drawn with a flat pen) on top of each other.
                    If FillStyle = modMain.FillStyleConstants.FSTransparent Then
                        If DropShadowMode = modMain.DropShadowModeConstants.DSNone OrElse hRgnDropShadowGroup Then
                            DrawRect(phdc, r_Scale, LineWidthScaled, False, 0)
                            ' GPEN_FLAT applies only to the rhombus call. HoldOp is restored right
                            ' after it.
                            GeometricPen = modMain.GeometricPenConstants.GPEN_FLAT
                            DrawRhombus(phdc, r_Scale, LineWidthScaled, True)
                            GeometricPen = HoldOp
                        Else
                            'We are in drop shadow mode.
                            'Do this by toggling pubWaitForDropShadowGroup
                            'and using hRgnDropShadowGroup to capture current
                            'clipping region adjusted relative to the shapes.
                            pubWaitForDropShadowGroup = True
                            ' Empty base region for the rectangle and rhombus capture pass.
                            hRgnDropShadowGroup = CreateRectRgn(0, 0, 0, 0)

                            'Draw only the fill region.
                            DrawRect(phdc, r_Scale, LineWidthScaled, False, 0)
                            'Draw only the transparent component with no fill.
                            GeometricPen = modMain.GeometricPenConstants.GPEN_FLAT
                            DrawRhombus(phdc, r_Scale, LineWidthScaled, True)
                            GeometricPen = HoldOp
                            'Now turn off the wait mode and call
                            'DropShadowHrgn() with base of shadow in hRgnDropShadowGroup.
                            pubWaitForDropShadowGroup = False
                            ' Shadow painted beneath the visible rectangle and rhombus pass that
                            ' follows.
                            DropShadowHrgn(phdc, hRgnDropShadowGroup, r_Scale,
                            DropShadowMode, DropShadowWidth, DropShadowColor,
                            DropShadowDistance, DropShadowAngle)
                            'shadow has been drawn so clear handle to base
                            'region now and resume drop shadow mode.
                            hRgnDropShadowGroup = 0
                            ' Visible pass with no region held. The flag is cleared right after,
                            ' so later shapes do not group.
                            pubWaitForDropShadowGroup = True
                            DrawRect(phdc, r_Scale, LineWidthScaled, False, 0)
                            'Draw only the transparent component with no fill.
                            GeometricPen = modMain.GeometricPenConstants.GPEN_FLAT
                            DrawRhombus(phdc, r_Scale, LineWidthScaled, True)
                            GeometricPen = HoldOp
                            'toggle off drop shadow group to prevent later 
                            'begins while not in first phase.
                            pubWaitForDropShadowGroup = False
                        End If
                    Else
                        DrawRect(phdc, r_Scale, LineWidthScaled, False, 0)
                        Dim HoldShadowMode As Int32 = DropShadowMode
                        DropShadowMode = modMain.DropShadowModeConstants.DSNone
                        GeometricPen = modMain.GeometricPenConstants.GPEN_FLAT
                        DrawRhombus(phdc, r_Scale, LineWidthScaled, True)
                        GeometricPen = HoldOp
                        DropShadowMode = HoldShadowMode
                    End If
                Else
                    If FillStyle = modMain.FillStyleConstants.FSTransparent Then
                        If DropShadowMode = modMain.DropShadowModeConstants.DSNone OrElse hRgnDropShadowGroup Then
                            'draw as is - no shadow effects.
                            Using g As Graphics = Graphics.FromHdc(phdc)
                                DrawRect(g, r_Scale, LineWidthScaled, False)
                                GeometricPen = modMain.GeometricPenConstants.GPEN_FLAT
                                DrawRhombus(g, r_Scale, LineWidthScaled, True)
                                GeometricPen = HoldOp
                            End Using
                        Else
                            'We are in drop shadow mode.
                            'Do this by toggling pubWaitForDropShadowGroup
                            'and using hRgnDropShadowGroup to capture current
                            'clipping region adjusted relative to the shapes.
                            pubWaitForDropShadowGroup = True
                            ' Capture pass through the hdc in the GDI+ branch. Only the visible
                            ' pass wraps a Graphics.
                            hRgnDropShadowGroup = CreateRectRgn(0, 0, 0, 0)

                            'Draw only the fill region.
                            DrawRect(phdc, r_Scale, LineWidthScaled, False, 0)
                            'Draw only the transparent component with no fill.
                            GeometricPen = modMain.GeometricPenConstants.GPEN_FLAT
                            DrawRhombus(phdc, r_Scale, LineWidthScaled, True)
                            GeometricPen = HoldOp
                            'Now turn off the wait mode and call
                            'DropShadowHrgn() with base of shadow in hRgnDropShadowGroup.
                            pubWaitForDropShadowGroup = False
                            DropShadowHrgn(phdc, hRgnDropShadowGroup, r_Scale,
                            DropShadowMode, DropShadowWidth, DropShadowColor,
                            DropShadowDistance, DropShadowAngle)
                            'shadow has been drawn so clear handle to base
                            'region now and resume drop shadow mode.
                            hRgnDropShadowGroup = 0
                            pubWaitForDropShadowGroup = True
                            Using g As Graphics = Graphics.FromHdc(phdc)
                                DrawRect(g, r_Scale, LineWidthScaled, False)
                                GeometricPen = modMain.GeometricPenConstants.GPEN_FLAT
                                DrawRhombus(g, r_Scale, LineWidthScaled, True)
                                GeometricPen = HoldOp
                            End Using
                            'toggle off drop shadow group to prevent later 
                            'begins while not in first phase.
                            pubWaitForDropShadowGroup = False
                        End If
                    Else
                        Dim HoldShadowMode As Int32
                        Using g As Graphics = Graphics.FromHdc(phdc)
                            DrawRect(g, r_Scale, LineWidthScaled, False)
                            ' Held after the rectangle is drawn, so only the rhombus loses its
                            ' shadow. It is restored before the Graphics is disposed.
                            HoldShadowMode = DropShadowMode
                            DropShadowMode = modMain.DropShadowModeConstants.DSNone
                            GeometricPen = modMain.GeometricPenConstants.GPEN_FLAT
                            DrawRhombus(g, r_Scale, LineWidthScaled, True)
                            GeometricPen = HoldOp
                            DropShadowMode = HoldShadowMode
                        End Using
                    End If
                End If
        End Select
        ' Every shape-mode path ends here, so False is returned even after something was drawn.
        ' Only the RenderAsLineObject path can return True.
        Return False
    End Function

#End Region


End Class
