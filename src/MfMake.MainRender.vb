' Draws one figure object onto a GDI device context, along with its children and linked successors
' through recursive calls. It takes one of three paths: group objects (drop shadows, polypolygons,
' clipping and grouping of output shapes), fundamental shapes (picture, body, caption), or general
' point figures built from the zpx/zpy/zpp arrays. The caller's pts, ptp and ptn are a shared
' point buffer: an outside call resets ptn, each chain link appends its points and recurses into
' MfNext with bInternal True, and only the outside call draws the gathered path. Drop shadows rely
' on module-wide state in hRgnDropShadowGroup and pubWaitForDropShadowGroup, which is set and
' cleared around several drawing passes. Echoes use a negative count when drawn before the object
' and a positive count when drawn after it, and MsgOverPt builds the failure message while
' removing the failing object from the current page's collection.
Imports MetafileComposer.modMain
Imports MetafileComposer.modGdip

Partial Friend Class MfMake
    ''' <summary>
    ''' Any runtime error inside the method jumps to LL1 and comes back as ERROR_OCCURRED, so errors
    ''' never leave as exceptions. Children and MfNext links reuse the same pts/ptp/ptn buffer in
    ''' recursive calls, so ptn must always match the filled part of pts between calls.
    ''' </summary>
    Public Function Render(ByRef phdc As Integer, ByRef pts(,) As Single, ByRef ptp() As Byte, ByRef ptn As Integer, Optional ByVal bInternal As Boolean = False) As ErrorOccurred
        ' This function outputs the object to a DC specified by phdc.
        ' Parameters
        '  phdc: Handle to output DC
        '  pts, ptp, ptn: buffer and number of records for output path
        '  bInternal: used when called internally by itself
        ' Returns
        '  If successful, ERROR_NONE is returned.  Otherwise an error code is returned.
        ' Notes
        '  If bInternal is false if and only if called externally.  When called externally,
        '  if the record range pointrecstart to pointrecend, inclusive, is nonempty, this
        '  method renders only points contained in the range.  The range must be defined for
        '  a path. If the range is empty, full points of the path are rendered without any change.

        On Error GoTo LL1

        ' Test the output DC.
        If phdc = 0 Then Return ErrorOccurred.ERROR_NONE

        ' Quit if the object is invisible.
        If (Me.Invisible) And (pubCopying = True) Then Return ErrorOccurred.ERROR_NONE

        ' Quit if the current entry is a datasource.
        If Me.FigType = FigTypeConstants.FIG_DATASOURCE Then Return ErrorOccurred.ERROR_NONE
        ' While copying, rectarea fundamentals are skipped just like invisible objects and data
        ' sources, so they appear only in non-copy output.
        If Me.FigType = FigTypeConstants.FIG_FUNDAMENTAL AndAlso Me.FundType = "rectarea" AndAlso pubCopying Then Return ErrorOccurred.ERROR_NONE

        ' Only an outside call applies the chain rule and clears the buffer; internal calls from a
        ' preceding link keep ptn so their points land after the earlier ones.
        If Not bInternal Then

            ' If this is an child object and not GROUP then,
            '  this function should be called in the parent object.
            '  Therefore, do nothing and return.
            If (Me.MfPrev IsNot Nothing) AndAlso (Me.FigType <> FigTypeConstants.FIG_FUNDAMENTAL) Then Return (ErrorOccurred.ERROR_NONE)

            ' Reset the point counter.
            ptn = 0
        End If

        ' [Old Memo] bounds are undefined in save files before Aug 1998?
        Me.PosX1 = dxmin
        Me.PosY1 = dymin
        Me.PosX2 = dxmax
        Me.PosY2 = dymax


        ' Rendering process is devided into three
        '  Part 1: Render components of group object
        '  Part 2: Render fundamental object
        '  Part 3: Render general figure object
        Dim i As Integer, j As Integer
        ' scl is pubRenderScaling narrowed to Single and is the scale handed to the drawing
        ' helpers below; line widths use pubPageLineScaling instead whenever pubPageDrawing is
        ' set.
        Dim scl As Single = CType(pubRenderScaling, Single)

        ' Group objects never reach Parts 2 or 3: the shadow and axis branches return directly and
        ' the other two fall through to the Return at the end of this block.
        If Me.FigType = FigTypeConstants.FIG_GROUP Then
            ' ###########################
            ' Part 1: Render group object
            ' ###########################
            Dim tmpError As ErrorOccurred

            ' Quit if the object is a modal bargraph and the value data is empty.
            If Me.FundType = "bargraph" AndAlso Len(Me.BGValue) = 0 Then Return ErrorOccurred.ERROR_NONE

            ' This is an standard group object (not a containier of a special fundamental objects).
            '
            If Me.FundType = "" AndAlso Me.DropShadowMode <> 0 Then
                ' --------------------
                ' Render with shadow.
                ' --------------------
                If MfParent Is Nothing Then
                    ' Only the outermost group (no MfParent) creates the shadow region and raises
                    ' the flag; nested shadowed groups run their pass 1 while this handle and flag
                    ' are already set and leave pass 2 to the root.
                    hRgnDropShadowGroup = CreateRectRgn(0, 0, 0, 0)
                    pubWaitForDropShadowGroup = True
                End If

                ' Pass 1: Render all children object with filling off.
                For Each mf As MfMake In Children
                    ' Each child takes this group's shadow settings, so a nested plain group sees
                    ' a nonzero DropShadowMode and follows this same shadow branch; these copied
                    ' values are not put back after the pass.
                    mf.DropShadowMode = Me.DropShadowMode
                    mf.m_DropShadowColor = Me.m_DropShadowColor
                    mf.DropShadowDistance = Me.DropShadowDistance
                    mf.m_DropShadowWidth = Me.m_DropShadowWidth
                    mf.DropShadowAngle = Me.DropShadowAngle
                    mf.DropShadowFrame = Me.DropShadowFrame

                    ' Pass 1 draws each child as a solid fill with an invisible, one-unit outline;
                    ' fill, width and style are saved first and restored right after the child's
                    ' call.
                    Dim tmpFillStyle As FillStyleConstants = mf.FillStyle
                    mf.FillStyle = FillStyleConstants.FSSolid

                    Dim tmpLineWidth As Single = mf.LineWidth
                    mf.LineWidth = 1

                    Dim tmpLineStyle As LineStyleConstants = mf.LineStyle
                    mf.LineStyle = LineStyleConstants.Invisible

                    ' The group's offset is given to the child only for the length of its call and
                    ' reset to zero afterwards, so later renders of the child start from no
                    ' offset.
                    mf.SetRenderOffset(RenderOffsetX, RenderOffsetY)
                    tmpError = mf.Render(phdc, pts, ptp, ptn)
                    mf.FillStyle = tmpFillStyle
                    mf.LineWidth = tmpLineWidth
                    mf.LineStyle = tmpLineStyle
                    mf.SetRenderOffset(0, 0)

                    ' The first failing child stops the pass; otherwise tmpError holds the last
                    ' child's result, and with no children it keeps its default value of zero.
                    If tmpError <> 0 Then Exit For
                Next

                If tmpError <> 0 Then
                    ' On failure the root withdraws the shadow flag and deletes the region it
                    ' created; a nested group leaves both to the root.
                    m_Area = -1
                    If MfParent Is Nothing Then
                        pubWaitForDropShadowGroup = False
                        DeleteObject(hRgnDropShadowGroup)
                        hRgnDropShadowGroup = 0
                    End If
                    Return tmpError
                End If

                ' Pass 2: Call DropShadowHrgn()
                If MfParent Is Nothing Then
                    ' A nested group has already returned its pass 1 result below, so the shadow
                    ' is drawn once, by the root. The handle moves into a local and the shared
                    ' field is cleared before the children are drawn a second time.
                    pubWaitForDropShadowGroup = False
                    Dim hRgnDropShadow As Integer = hRgnDropShadowGroup
                    hRgnDropShadowGroup = 0

                    ' Render drop shadow for clipping region.
                    If DropShadowFrame Then
                        ' Render children objects filled with the clipping region.
                        For Each mf As MfMake In Children
                            ' Frame mode: children are redrawn with shadows off and outlines
                            ' hidden but fills kept, and DropShadowHrgn then receives the negated
                            ' shadow width.
                            Dim dsm As Integer = mf.DropShadowMode
                            mf.DropShadowMode = 0

                            Dim tmpLineWidth As Single = mf.LineWidth
                            mf.LineWidth = 1

                            Dim tmpLineStyle As LineStyleConstants = mf.LineStyle
                            mf.LineStyle = LineStyleConstants.Invisible

                            mf.SetRenderOffset(RenderOffsetX, RenderOffsetY)
                            tmpError = mf.Render(phdc, pts, ptp, ptn)
                            mf.LineWidth = tmpLineWidth
                            mf.LineStyle = tmpLineStyle
                            mf.SetRenderOffset(0, 0)

                            mf.DropShadowMode = dsm
                            If tmpError <> 0 Then Exit For
                        Next

                        Call DropShadowHrgn(phdc, hRgnDropShadow, scl, DropShadowMode, -DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle)
                    ElseIf DropShadowMode < 0 Then
                        ' Collective drop shadow
                        ' Render only children objects.

                        For Each mf As MfMake In Children
                            ' Collective mode (negative DropShadowMode): the children are drawn
                            ' first and the single shadow for the whole region afterwards.
                            Dim dsm As Integer = mf.DropShadowMode
                            mf.DropShadowMode = 0

                            mf.SetRenderOffset(RenderOffsetX, RenderOffsetY)
                            tmpError = mf.Render(phdc, pts, ptp, ptn)
                            mf.SetRenderOffset(0, 0)

                            mf.DropShadowMode = dsm
                            If tmpError <> 0 Then Exit For
                        Next

                        Call DropShadowHrgn(phdc, hRgnDropShadow, scl, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle)
                    Else
                        ' Individual drop shadows
                        ' Both drop shadow and children object will be rendered.

                        Call DropShadowHrgn(phdc, hRgnDropShadow, scl, DropShadowMode, DropShadowWidth, DropShadowColor, DropShadowDistance, DropShadowAngle)
                        ' Individual mode: the shadow goes down first, so the children drawn next
                        ' lie on top of it.
                        For Each mf As MfMake In Children
                            Dim dsm As Integer = mf.DropShadowMode
                            mf.DropShadowMode = 0

                            mf.SetRenderOffset(RenderOffsetX, RenderOffsetY)
                            tmpError = mf.Render(phdc, pts, ptp, ptn)
                            mf.SetRenderOffset(0, 0)

                            mf.DropShadowMode = dsm
                            If tmpError <> 0 Then Exit For
                        Next
                    End If
                End If

                ' The shadow branch returns here directly, skipping the flag clear and the m_Area
                ' reset at the end of Part 1.
                Return tmpError
            ElseIf (Me.FundType = "axis") AndAlso (Me.Invisible) Then
                ' ---------------------------------------
                ' Render an axis graph (background only)
                ' ---------------------------------------
                Call Me.RenderFocusRect(phdc)
                ' An invisible axis group draws only its focus rectangle and none of its children.
                Return ErrorOccurred.ERROR_NONE
            ElseIf (Me.FundType = "polypolygon") Then
                ' ----------------------------------------
                ' Render a polypolygon.
                ' ----------------------------------------
                Call Me.InitPolypolygon()

                ' Call Render() of children MfMake object.
                For Each mf As MfMake In Children
                    ' Each child is drawn with its shadow off and this group's offset, both
                    ' restored after the call; this loop must stay between InitPolypolygon and
                    ' RenderPolyPolygon/EndPolyPolygon.
                    Dim dsm As Integer = mf.DropShadowMode
                    mf.DropShadowMode = 0
                    mf.RenderOffsetX = Me.RenderOffsetX
                    mf.RenderOffsetY = Me.RenderOffsetY
                    tmpError = mf.Render(phdc, pts, ptp, ptn)
                    mf.RenderOffsetX = 0
                    mf.RenderOffsetY = 0
                    mf.DropShadowMode = dsm
                    If tmpError <> ErrorOccurred.ERROR_NONE Then Exit For
                Next

                ' Draw polylines on the current plane.
                Dim pline_width As Single
                ' For example, LineWidth 2 with scl 1.5 gives a width of 3 when not drawing a
                ' page.
                If pubPageDrawing Then pline_width = Me.LineWidth * pubPageLineScaling Else pline_width = Me.LineWidth * scl

                ' Render echoes
                If (EchoNumEchos > 0 AndAlso EchoBackword) Then
                    ' Backward echoes pass a negative count and are drawn before the polypolygon,
                    ' forward echoes a positive count after it; EchoBackword lets only one of the
                    ' two run.
                    Call RenderPPEchos(phdc, pline_width, scl, -Me.EchoNumEchos, Me.EchoX, Me.EchoY, Me.EchoSize, Me.EchoRed, Me.EchoGreen, Me.EchoBlue, CType(Me.EchoLineMode, EchoLineStyleConstants), CType(Me.EchoSizeMode, EchoSizeModeConstants))
                End If

                Call Me.RenderPolyPolygon(phdc, pline_width, CType(scl, Single), 1, 1, 0, 0)

                ' Render echoes
                If (EchoNumEchos > 0 AndAlso EchoBackword = False) Then
                    Call RenderPPEchos(phdc, pline_width, scl, Me.EchoNumEchos, Me.EchoX, Me.EchoY, Me.EchoSize, Me.EchoRed, Me.EchoGreen, Me.EchoBlue, CType(Me.EchoLineMode, EchoLineStyleConstants), CType(Me.EchoSizeMode, EchoSizeModeConstants))
                End If

                ' EndPolyPolygon runs even when a child failed, and that child's tmpError still
                ' reaches the final Return.
                Call EndPolyPolygon()
            Else
                ' ----------------------------------------
                ' Render a general group object.
                ' ----------------------------------------
                ' Record echoes before children objects.
                If EchoNumEchos > 0 AndAlso EchoBackword Then
                    Call Me.RenderEchos(phdc, -EchoNumEchos, Me.EchoX, Me.EchoY, Me.EchoSize, Me.EchoRed, Me.EchoGreen, Me.EchoBlue, CType(Me.EchoLineMode, EchoLineStyleConstants), CType(Me.EchoSizeMode, EchoSizeModeConstants), 0, 0, 0, 0)
                End If

                ' Add clipping region if automatic ranging is applied.
                Dim bret As Boolean
                Dim hRgnFrom As Integer
                Dim clipstate As Integer
                ' Clipping is added only for auto-ranged plain groups while pubNoClipping is off;
                ' the same three-part test after the children decides whether to restore the clip,
                ' so both tests must stay identical.
                If (AutoRange AndAlso FundType = "" AndAlso pubNoClipping = False) Then
                    ' Isotropic is forced off while the bound rectangle becomes the clip, then put
                    ' back right after RenderFundamentalClip.
                    bret = Me.Isotropic
                    Me.Isotropic = False
                    hRgnFrom = CreateRectRgn(0, 0, 1, 1)
                    ' GetClipRgn copies the DC's current clip into hRgnFrom and returns 1 when one
                    ' exists and 0 when the DC has none, so clipstate records what to restore
                    ' later.
                    clipstate = GetClipRgn(phdc, hRgnFrom)
                    ' Render the whole rectangle bound.
                    Me.RenderFundamentalClip(phdc)
                    ' Retrieve the previous clip.
                    Me.Isotropic = bret
                    If clipstate = 1 Then
                        ' When a clip already existed, the new bound clip is intersected with it
                        ' (RGN_AND) so drawing stays inside both; SelectClipRgn keeps its own copy
                        ' of the region, so both temporary regions can be deleted at once.
                        Dim hRgnTmp As Integer = CreateRectRgn(0, 0, 1, 1)
                        GetClipRgn(phdc, hRgnTmp)
                        Dim hRgnPast2 As Integer = CreateRectRgn(0, 0, 1, 1)
                        CombineRgn(hRgnPast2, hRgnFrom, hRgnTmp, RGN_AND)
                        SelectClipRgn(phdc, hRgnPast2)
                        DeleteObject(hRgnPast2)
                        DeleteObject(hRgnTmp)
                    End If
                End If

                ' Render children objects or grandchildren objects.
                If (pubRenderMetafile) Then
                    ' Render by StdPictureCreator.
                    If (outPPT <> 0) Then
                        ' Render by PowerPoint
                        StdPictureCreator.BeginGroup(phdc, CInt(dxmin), CInt(dymin), CInt(dxmax), CInt(dymax))

                        ' Shapes added to the slide while the children render are counted from
                        ' this starting total.
                        Dim cntShapeStart As Integer = outPPTSlide.Shapes.Count
                        For Each mf As MfMake In Children
                            Dim dsm As Integer = mf.DropShadowMode
                            mf.DropShadowMode = 0
                            mf.RenderOffsetX = Me.RenderOffsetX
                            mf.RenderOffsetY = Me.RenderOffsetY
                            tmpError = mf.Render(phdc, pts, ptp, ptn)
                            mf.RenderOffsetX = 0
                            mf.RenderOffsetY = 0
                            mf.DropShadowMode = dsm

                            If tmpError <> ErrorOccurred.ERROR_NONE Then Exit For
                        Next

                        StdPictureCreator.EndGroup(phdc)


                        ' Group added objects
                        Dim cntShapeEnd As Integer = outPPTSlide.Shapes.Count()

                        ' One new shape, or none, is left ungrouped.
                        If (cntShapeEnd - cntShapeStart > 1) Then
                            ' The array holds the 1-based slide indices of the new shapes: a count
                            ' of 5 before and 8 after gives an upper bound of 2, so rng holds 6, 7
                            ' and 8.
                            Dim rng(cntShapeEnd - cntShapeStart - 1) As Integer
                            For i = 0 To cntShapeEnd - cntShapeStart - 1
                                rng(i) = cntShapeStart + 1 + i
                            Next
                            outPPTSlide.Shapes.Range(rng).Group()
                        End If
                    Else
                        ' Render by metafile
                        StdPictureCreator.BeginGroup(phdc, CInt(dxmin), CInt(dymin), CInt(dxmax), CInt(dymax))

                        ' Same child loop as the slide branch, bracketed by BeginGroup/EndGroup
                        ' but without grouping shapes afterwards.
                        For Each mf As MfMake In Children
                            Dim dsm As Integer = mf.DropShadowMode
                            mf.DropShadowMode = 0
                            mf.RenderOffsetX = Me.RenderOffsetX
                            mf.RenderOffsetY = Me.RenderOffsetY
                            tmpError = mf.Render(phdc, pts, ptp, ptn)
                            mf.RenderOffsetX = 0
                            mf.RenderOffsetY = 0
                            mf.DropShadowMode = dsm

                            If tmpError <> ErrorOccurred.ERROR_NONE Then Exit For
                        Next

                        StdPictureCreator.EndGroup(phdc)
                    End If
                Else
                    ' Render by standard DC (output region).
                    For Each mf As MfMake In Children
                        ' Without pubRenderMetafile the children are drawn straight to the DC with
                        ' no BeginGroup/EndGroup bracketing.
                        Dim dsm As Integer = mf.DropShadowMode
                        mf.DropShadowMode = 0
                        mf.RenderOffsetX = Me.RenderOffsetX
                        mf.RenderOffsetY = Me.RenderOffsetY
                        tmpError = mf.Render(phdc, pts, ptp, ptn)
                        mf.RenderOffsetX = 0
                        mf.RenderOffsetY = 0
                        mf.DropShadowMode = dsm
                        If tmpError <> ErrorOccurred.ERROR_NONE Then Exit For
                    Next
                End If


                ' Remove clipping region if automtic rangint is applied.
                If (AutoRange AndAlso FundType = "" AndAlso pubNoClipping = False) Then
                    ' A prior clip is put back from hRgnFrom; if the DC had none, clipping is
                    ' reset instead. hRgnFrom is deleted in both cases.
                    If clipstate = 1 Then
                        Call TrySelectClip(phdc, hRgnFrom)
                    Else
                        Call TryResetClip(phdc)
                    End If
                    DeleteObject(hRgnFrom)
                End If

                ' Record echoes behind children objects.
                If (EchoNumEchos > 0 And EchoBackword = False) Then
                    ' Forward echoes are recorded after the group clip has been removed, so the
                    ' group bound does not limit them.
                    Call Me.RenderEchos(phdc, EchoNumEchos, Me.EchoX, Me.EchoY, Me.EchoSize, Me.EchoRed, Me.EchoGreen, Me.EchoBlue, CType(Me.EchoLineMode, EchoLineStyleConstants), CType(Me.EchoSizeMode, EchoSizeModeConstants), 0, 0, 0, 0)
                End If
            End If

            ' Polypolygon and general groups end here: the root clears the shadow flag and m_Area
            ' is set to -1 before returning the children's result.
            If MfParent Is Nothing Then pubWaitForDropShadowGroup = False
            m_Area = -1

            Return tmpError
        End If

        scl = CType(pubRenderScaling, Single)
        If Me.FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
            ' ###################################
            ' Part 2: Render fundamental object
            ' ###################################

            ' Record echoes before object (fundamental).
            If EchoNumEchos > 0 AndAlso EchoBackword = True Then
                Call Me.RenderEchos(phdc, -EchoNumEchos, Me.EchoX, Me.EchoY, Me.EchoSize, Me.EchoRed, Me.EchoGreen, Me.EchoBlue, CType(Me.EchoLineMode, EchoLineStyleConstants), CType(Me.EchoSizeMode, EchoSizeModeConstants), 0, 0, 0, 0)
            End If

            ' Render the picture if any.
            If Len(PictureName) > 0 AndAlso MfPicCollection.Contains(PictureName) = True Then
                ' The picture is drawn before RenderFundamental, so the shape body is drawn after
                ' it on the same DC.
                Dim pic As MfPicture = CType(MfPicCollection(PictureName), MfPicture)

                ' Tiling mode: the shape becomes the clip and the picture's rectangle is stepped
                ' by its width and height across the object's size. For example, SizeX 250 with
                ' GetWidth 100 gives i = 0, 100, 200, three columns, the last clipped at the shape
                ' edge.
                If PicSizeClip Then
                    ' Partial output.  Like wallpaper style.
                    Dim wdf As Integer = pic.GetWidth
                    Dim hgf As Integer = pic.GetHeight

                    Call Me.RenderFundamentalClip(phdc)
                    For i = 0 To Math.Abs(Me.SizeX) Step wdf
                        For j = 0 To Math.Abs(Me.SizeY) Step hgf
                            ' Each tile's rectangle is the object's bound shifted by the render
                            ' offset plus the current tile step.
                            pic.PictureRender(phdc, dxmin + Me.RenderOffsetX + i, dymin + Me.RenderOffsetY + j, dxmax + Me.RenderOffsetX + i, dymax + Me.RenderOffsetY + j, scl, Me.Isotropic, Me.GVAlign, Me.PicDirection, Me.PicSizeMode, Me.PicSizePercent, Me.UseTrpColor, Me.TrpColor, Me.AlphaInverse, hBitmap, True)
                        Next j
                    Next i
                    Call Me.TryResetClip(phdc)
                Else
                    ' Full or partial output.  Like zoom of Adobe Reader.
                    pic.PictureRender(phdc, dxmin + Me.RenderOffsetX, dymin + Me.RenderOffsetY, dxmax + Me.RenderOffsetX, dymax + Me.RenderOffsetY, scl, Me.Isotropic, Me.GVAlign, Me.PicDirection, Me.PicSizeMode, Me.PicSizePercent, Me.UseTrpColor, Me.TrpColor, Me.AlphaInverse, hBitmap, True)
                End If
            End If

            ' RenderFundamental returns True on failure; the caption and forward echoes are then
            ' skipped.
            If Me.RenderFundamental(phdc) Then Return ErrorOccurred.ERROR_OCCURRED

            ' Render label if any.
            If Len(Me.Caption) > 0 Then
                pubNoUpdateY = False
                ' Tables with zero escapement go through RenderTable; a caption on a transparent
                ' fill keeps the object's drop shadow, while any other caption is drawn with
                ' DropShadowMode zeroed and then restored.
                If Me.FundType = "table" AndAlso Me.FontEscapement = 0 Then
                    ' Render markers and table.
                    Call RenderTable(phdc)
                ElseIf (Me.FillStyle = FillStyleConstants.FSTransparent) Then
                    ' Force to render character wtih drop shadow.
                    Call Me.RenderText(phdc)
                Else
                    ' Never render character with drop shadow.
                    Dim dsm = Me.DropShadowMode
                    Me.DropShadowMode = 0
                    Call Me.RenderText(phdc)
                    Me.DropShadowMode = dsm
                End If
            End If

            ' Record echoes after object (fundamental).
            If EchoNumEchos > 0 AndAlso EchoBackword = False Then
                Call Me.RenderEchos(phdc, EchoNumEchos, Me.EchoX, Me.EchoY, Me.EchoSize, Me.EchoRed, Me.EchoGreen, Me.EchoBlue, CType(Me.EchoLineMode, EchoLineStyleConstants), CType(Me.EchoSizeMode, EchoSizeModeConstants), 0, 0, 0, 0)
            End If

            ' Once the body has been drawn, a fundamental reports ERROR_NONE; caption and echo
            ' calls are not checked.
            Return ErrorOccurred.ERROR_NONE
        End If

        ' ###################################
        ' Part 3: Render a general figure.
        ' ###################################

        ' Render measures.
        Dim width As Single
        Dim cntPolygon As Integer

        ' width follows the same page-or-render scaling rule as pline_width in Part 1.
        If pubPageDrawing Then width = Me.LineWidth * pubPageLineScaling Else width = Me.LineWidth * scl

        ' The buffers are resized from ptn existing points plus this figure's zn points, with i
        ' rounded down to a multiple of BIN100 and the upper index set to i + BIN99. ReDim
        ' Preserve keeps points gathered by earlier links, and for pts only the last dimension can
        ' change, so the two coordinate rows 0 and 1 stay fixed.
        i = ptn + zn
        If i Mod BIN100 > 0 Then i = (BIN100 * (i \ BIN100))
        ReDim Preserve pts(1, i + BIN99)
        ReDim Preserve ptp(i + BIN99)

        ' Render the object according to tracing flags.
        If (Me.IsLooped OrElse IsBroken) Then

            ' Render objects onto the output plane (according to the tracing flags).
            If EchoNumEchos > 0 AndAlso EchoBackword Then Call Me.RenderEchos(phdc, -EchoNumEchos, Me.EchoX, Me.EchoY, Me.EchoSize, Me.EchoRed, Me.EchoGreen, Me.EchoBlue, CType(Me.EchoLineMode, EchoLineStyleConstants), CType(Me.EchoSizeMode, EchoSizeModeConstants), 0, 0, 0, 0)

            ' In looped or broken figures a point equal to the one before it ends the current
            ' piece: the piece is drawn as a polygon when the figure is closed and its first and
            ' last points lie within 0.01, otherwise as a polyline, and ptn restarts at zero.
            i = 0
            Do
                If i > 0 Then
                    ' Example: points A, B, C, C, D, E. At i = 3 the repeated C flushes A, B, C; i
                    ' moves to 4 and the next piece collects D, E, which is drawn after the loop.
                    ' The duplicate C itself is never copied into the buffer.
                    If (zpx(i) = zpx(i - 1)) AndAlso (zpy(i) = zpy(i - 1)) Then
                        If (Me.Closed) AndAlso (CAbs(pts(0, 0) - pts(0, ptn - 1), pts(1, 0) - pts(1, ptn - 1)) < 0.01) Then
                            cntPolygon = cntPolygon + 1
                            ' A failed draw call leaves the loop with i still below zn, which the
                            ' return below turns into a nonzero result.
                            If PolygonEx(phdc, pts, ptp, ptn, width, scl) = False Then
                                Exit Do
                            End If
                            m_Area = -1
                        Else
                            If PolylineEx(phdc, pts, ptp, 0, ptn, width, scl) = False Then
                                Exit Do
                            End If
                        End If
                        ptn = 0
                        i = i + 1
                        If i >= zn Then Exit Do
                        ' If the point right after a break is itself doubled (A, B, C, C, D, D,
                        ' E), one D is skipped so the next piece is D, E instead of a lone D.
                        If i + 1 < zn Then
                            If (zpx(i + 1) = zpx(i)) And (zpy(i + 1) = zpy(i)) Then i = i + 1
                        End If
                    End If
                End If

                pts(0, ptn) = zpx(i)
                pts(1, ptn) = zpy(i)
                ptp(ptn) = zpp(i)
                ptn = ptn + 1
                i = i + 1
            Loop While i < zn

            ' The last piece is drawn only if it has at least two points, and its draw result is
            ' not checked.
            If ptn >= 2 Then
                If (Me.Closed) AndAlso (CAbs(pts(0, 0) - pts(0, ptn - 1), pts(1, 0) - pts(1, ptn - 1)) < 0.01) Then
                    PolygonEx(phdc, pts, ptp, ptn, width, scl)
                Else
                    PolylineEx(phdc, pts, ptp, 0, ptn, width, scl)
                End If
            End If
            If EchoNumEchos > 0 AndAlso EchoBackword = False Then Call Me.RenderEchos(phdc, EchoNumEchos, Me.EchoX, Me.EchoY, Me.EchoSize, Me.EchoRed, Me.EchoGreen, Me.EchoBlue, CType(Me.EchoLineMode, EchoLineStyleConstants), CType(Me.EchoSizeMode, EchoSizeModeConstants), 0, 0, 0, 0)

            ' CInt(True) is -1 in Visual Basic, so the result is the enum value -1 when a draw
            ' call ended the loop early and 0 when all zn points were consumed.
            Return CType(CInt(i < zn), ErrorOccurred)
        End If

        Dim arrowHead1 As Single, arrowHead2 As Single, arrowHead3 As Single, arrowHead4 As Single
        Dim i1st As Integer, ilast As Integer

        ' For non-looped figures this link's points are appended after those already gathered, and
        ' then MfNext appends its own through an internal call, link by link, so the outside call
        ' ends up holding the whole chain's path from head to tail.
        For i = 0 To zn - 1
            ' (zpx(i),zpy(i)) are coordinates of i-th point.
            pts(0, ptn) = zpx(i)
            pts(1, ptn) = zpy(i)
            ptp(ptn) = zpp(i)
            ptn = ptn + 1
        Next i

        ' Internal calls never draw, because the drawing block below requires bInternal False; the
        ' return value of this call is ignored.
        If Not (Me.MfNext Is Nothing) Then
            Me.MfNext.Render(phdc, pts, ptp, ptn, True)
        End If

        If Not (bInternal) Then
            ' With fewer than two gathered points nothing is drawn, not even markers or echoes.
            If ptn > 1 Then
                ' Output, draw and fill object.
                If EchoNumEchos > 0 AndAlso EchoBackword Then Call Me.RenderEchos(phdc, -EchoNumEchos, Me.EchoX, Me.EchoY, Me.EchoSize, Me.EchoRed, Me.EchoGreen, Me.EchoBlue, CType(Me.EchoLineMode, EchoLineStyleConstants), CType(Me.EchoSizeMode, EchoSizeModeConstants), 0, 0, 0, 0)
                ' The chain is filled as a polygon when the head figure is closed and IsZero holds
                ' for both coordinates of the first and last points; its caption then follows the
                ' path through DrawCurvedString with True, where open paths pass False.
                If (Me.MfHead.Closed) AndAlso (IsZero(pts(0, 0), pts(0, ptn - 1))) AndAlso (IsZero(pts(1, 0), pts(1, ptn - 1))) Then
                    ' ********
                    If PolygonEx(phdc, pts, ptp, ptn, width, scl) = False Then
                        ' On a failed draw MsgOverPt also removes this object from the page
                        ' collection; the failure is signalled through pubErrorOccurred while the
                        ' method still returns ERROR_NONE.
                        GMsgBox(MsgOverPt(ptn), MsgBoxStyle.Exclamation, "", Nothing, 0)
                        pubErrorOccurred = True : i = zn
                        Return (ErrorOccurred.ERROR_NONE)
                    End If
                    ' ********

                    If (Not String.IsNullOrEmpty(Me.Caption)) Then
                        Call DrawCurvedString(phdc, Me.Caption, pts, 0, ptn, scl, True)
                    End If
                Else
                    ' ********
                    If (Me.ArrowStyle = ArrowStyleConstants.ARROW_NONE) Then
                        If PolylineEx(phdc, pts, ptp, 0, ptn, width, scl) = 0 Then
                            GMsgBox(MsgOverPt(ptn), MsgBoxStyle.Exclamation, "", Nothing, 0)
                            pubErrorOccurred = True : i = zn
                            Return (ErrorOccurred.ERROR_NONE)
                        End If
                    Else
                        ' With arrows, a trailing duplicate point is dropped first so the last two
                        ' points, which the end arrow uses, differ; a two-point path is left as
                        ' is.
                        If ptn > 2 AndAlso (pts(0, ptn - 1) = pts(0, ptn - 2) And pts(1, ptn - 1) = pts(1, ptn - 2)) Then ptn = ptn - 1

                        i1st = 0 : ilast = ptn - 1
                        ' ArrowStyle holds two parts: ArrowStyle Mod BIN100 for the start arrow
                        ' and ArrowStyle \ BIN100 for the end arrow. Each nonzero part gets its
                        ' own PrepareArrow call with i1st or ilast and the head coordinates that
                        ' the drawing code below reads.
                        If CInt(Me.ArrowStyle) Mod BIN100 <> 0 Then PrepareArrow(CType(CInt(Me.ArrowStyle) Mod BIN100, ArrowStyleConstants), pts, ptn, i1st, arrowHead1, arrowHead2, Me.LineWidth)
                        If CInt(Me.ArrowStyle) \ BIN100 <> 0 Then PrepareArrow(CType(CInt(Me.ArrowStyle) \ BIN100, ArrowStyleConstants), pts, ptn, ilast, arrowHead3, arrowHead4, Me.LineWidth)

                        ' One pass is enough when the line has no shadow or an enclosing group's
                        ' shadow region is already active; otherwise the line gets its own
                        ' three-pass shadow.
                        If (Me.DropShadowMode = 0) OrElse (hRgnDropShadowGroup <> 0) Then
                            ' Only points i1st through ilast are stroked; the arrow heads are then
                            ' drawn between the path ends and the head points.
                            If PolylineEx(phdc, pts, ptp, i1st, ilast + 1, width, scl) = False Then
                                GMsgBox(MsgOverPt(ptn), MsgBoxStyle.Exclamation, "", Nothing, 0)
                                pubErrorOccurred = True : i = zn
                                Return (ErrorOccurred.ERROR_NONE)
                            End If

                            If CInt(Me.ArrowStyle) Mod BIN100 > 0 Then
                                ' When i1st is 1 or more the start arrow runs from the first point
                                ' to the head point, otherwise from the head point to the second
                                ' point; the end arrow mirrors this by testing ilast against ptn -
                                ' 2.
                                If i1st >= 1 Then
                                    Call DrawArrow(phdc, CInt(Me.ArrowStyle) Mod BIN100, pts(0, 0), pts(1, 0), arrowHead1, arrowHead2, width, scl)
                                Else
                                    Call DrawArrow(phdc, CInt(Me.ArrowStyle) Mod BIN100, arrowHead1, arrowHead2, pts(0, 1), pts(1, 1), width, scl)
                                End If
                            End If
                            If CInt(Me.ArrowStyle) \ BIN100 > 0 Then
                                If ilast < ptn - 2 Then
                                    Call DrawArrow(phdc, CInt(Me.ArrowStyle) \ BIN100, pts(0, ptn - 1), pts(1, ptn - 1), arrowHead3, arrowHead4, width, scl)
                                Else
                                    Call DrawArrow(phdc, CInt(Me.ArrowStyle) \ BIN100, arrowHead3, arrowHead4, pts(0, ptn - 2), pts(1, ptn - 2), width, scl)
                                End If
                            End If
                        Else
                            ' Own shadow: a new region is created and the flag raised while the
                            ' line and arrows are drawn once. DropShadowHrgn then draws the shadow
                            ' from that region, and the line and arrows are drawn again with the
                            ' shared handle cleared, so the second drawing lies over the shadow.
                            pubWaitForDropShadowGroup = True
                            hRgnDropShadowGroup = CreateRectRgn(0, 0, 0, 0)

                            ' Pass 1: Render the object with filling.
                            If PolylineEx(phdc, pts, ptp, i1st, ilast + 1, width, scl) = False Then
                                GMsgBox(MsgOverPt(ptn), MsgBoxStyle.Exclamation, "", Nothing, 0)
                                pubErrorOccurred = True : i = zn
                                Return (ErrorOccurred.ERROR_NONE)
                            End If
                            If CInt(Me.ArrowStyle) Mod BIN100 <> 0 Then
                                If i1st >= 1 Then
                                    Call DrawArrow(phdc, CInt(Me.ArrowStyle) Mod BIN100, pts(0, 0), pts(1, 0), arrowHead1, arrowHead2, width, scl)
                                Else
                                    Call DrawArrow(phdc, CInt(Me.ArrowStyle) Mod BIN100, arrowHead1, arrowHead2, pts(0, 1), pts(1, 1), width, scl)
                                End If
                            End If
                            If CInt(Me.ArrowStyle) \ BIN100 <> 0 Then
                                If ilast < ptn - 2 Then
                                    Call DrawArrow(phdc, CInt(Me.ArrowStyle) \ BIN100, pts(0, ptn - 1), pts(1, ptn - 1), arrowHead3, arrowHead4, width, scl)
                                Else
                                    Call DrawArrow(phdc, CInt(Me.ArrowStyle) \ BIN100, arrowHead3, arrowHead4, pts(0, ptn - 2), pts(1, ptn - 2), width, scl)
                                End If
                            End If
                            pubWaitForDropShadowGroup = False

                            ' Pass-2: Render drop shadow
                            Call DropShadowHrgn(phdc, hRgnDropShadowGroup, scl, Me.DropShadowMode, Me.DropShadowWidth, Me.DropShadowColor, Me.DropShadowDistance, Me.DropShadowAngle)

                            ' Pass-3: Render the object without filling.
                            hRgnDropShadowGroup = 0
                            pubWaitForDropShadowGroup = True
                            If PolylineEx(phdc, pts, ptp, i1st, ilast + 1, width, scl) = False Then
                                GMsgBox(MsgOverPt(ptn), MsgBoxStyle.Exclamation, "", Nothing, 0)
                                pubErrorOccurred = True : i = zn
                                Return (ErrorOccurred.ERROR_NONE)
                            End If
                            If CInt(Me.ArrowStyle) Mod BIN100 <> 0 Then
                                If i1st >= 1 Then
                                    Call DrawArrow(phdc, CInt(Me.ArrowStyle) Mod BIN100, pts(0, 0), pts(1, 0), arrowHead1, arrowHead2, width, scl)
                                Else
                                    Call DrawArrow(phdc, CInt(Me.ArrowStyle) Mod BIN100, arrowHead1, arrowHead2, pts(0, 1), pts(1, 1), width, scl)
                                End If
                            End If
                            If CInt(Me.ArrowStyle) \ BIN100 <> 0 Then
                                If ilast < ptn - 2 Then
                                    Call DrawArrow(phdc, CInt(Me.ArrowStyle) \ BIN100, pts(0, ptn - 1), pts(1, ptn - 1), arrowHead3, arrowHead4, width, scl)
                                Else
                                    Call DrawArrow(phdc, CInt(Me.ArrowStyle) \ BIN100, arrowHead3, arrowHead4, pts(0, ptn - 2), pts(1, ptn - 2), width, scl)
                                End If
                            End If
                            pubWaitForDropShadowGroup = False
                        End If
                    End If
                    ' ********
                    If (Not String.IsNullOrEmpty(Me.Caption)) Then
                        Call DrawCurvedString(phdc, Me.Caption, pts, 0, ptn, scl, False)
                    End If
                End If

                ' Render markers.
                Dim mf As MfMake

                ' Lines and curves also draw the markers of every following link in the MfNext
                ' chain, because this head drew the whole chain as one path.
                If (Me.FigType = FigTypeConstants.FIG_LINE) OrElse (Me.FigType = FigTypeConstants.FIG_CURVE) Then
                    ' The selected object is a line or a polycurve.  Thus, render also 
                    '  markers of the following lines or polycurves.
                    mf = Me
                    Do While (Not mf Is Nothing)
                        Call mf.RenderMarkerObject(phdc)
                        mf = mf.MfNext
                    Loop

                ElseIf (Me.FigType = FigTypeConstants.FIG_FUNC1) AndAlso (Me.ChildrenCount() = 1) Then

                    ' A FUNC1 figure with exactly one child uses RenderMarkerObject2 instead.
                    Call Me.RenderMarkerObject2(phdc)
                End If

                ' Render echoes
                If (EchoNumEchos > 0 AndAlso EchoBackword = False) Then
                    Call Me.RenderEchos(phdc, EchoNumEchos, Me.EchoX, Me.EchoY, Me.EchoSize, Me.EchoRed, Me.EchoGreen, Me.EchoBlue, CType(Me.EchoLineMode, EchoLineStyleConstants), CType(Me.EchoSizeMode, EchoSizeModeConstants), 0, 0, 0, 0)
                End If
            End If
        End If

        Return (ErrorOccurred.ERROR_NONE)

' LL1 is reached only through On Error, turning any runtime error raised above into
' ERROR_OCCURRED.
LL1:
        Return ErrorOccurred.ERROR_OCCURRED
    End Function

    ' -------------------------------------------------------
    ' Suplemental functions and subroutines for MfMake class
    ' -------------------------------------------------------
    Private Function MsgOverPt(ByVal ptn As Integer) As String
        ' The message text carries the point count, and the loop removes this object from
        ' MfCollection(MfPage), searching its 1-based items by reference and stopping at the first
        ' match.
        Dim msgs As String, i As Integer

        msgs = "描画点数=" & ptn & "で描画に失敗しました。"
        With MfCollection(MfPage)
            For i = 1 To .Count
                If .Item(i) Is Me Then
                    .Remove(i) : Exit For
                End If
            Next i
        End With
        Return msgs
    End Function

End Class
