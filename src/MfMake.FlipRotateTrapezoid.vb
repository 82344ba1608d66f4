' Geometric edits on a tree of MfMake figures: the summed length between consecutive dx/dy pairs,
' bounding-box widening, horizontal and vertical mirroring, a check and conversion pass before
' rotation, rotation, trapezoid skewing, and rotation about a given point. The editing methods all
' walk the same graph, recursing into Children and following MfPrev and MfNext, and share the
' Operated flag so a figure reached by more than one path is edited once. The methods here only
' ever set Operated to True, so it must be false on every figure before a pass starts, or that
' figure is silently skipped. After changing dx/dy the coordinate edits call CalcPoints.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class MfMake
	
	
	''' <summary>
	''' Adds up the straight-line distances between consecutive dx/dy pairs from index 0 to dn-1,
	''' and returns how many whole steps of the evaluated DistanceStr fit in that length. Example:
	''' pairs (0,0), (3,4), (3,10) give 5 + 6 = 11; a step of 2 gives Int(5.5) = 5. With dn below 2
	''' the loop never runs and the length is 0.
	''' </summary>
	Public Function GetPoints() As Integer
        ' Errors do not escape: a failing statement is skipped and execution goes on with the next
        ' one, so a failure in the final expression leaves the default result 0.
        On Error Resume Next

        Dim j As Integer
        Dim dx0 As Single, dy0 As Single, dist As Single

        With Me
            For j = 1 To .dn - 1
                dx0 = .dx(j) - .dx(j - 1)
                dy0 = .dy(j) - .dy(j - 1)
                dist = dist + System.Math.Sqrt(dx0 * dx0 + dy0 * dy0)
            Next j
        End With

        ' Int drops the fractional remainder of the length before CInt, so a partial step is never
        ' rounded up.
        GetPoints = CInt(Int(dist / Eval(Me.DistanceStr).Real))
	End Function
	
	''' <summary>
	''' Uses the same summed length as GetPoints but divides it by the evaluated PointStr, giving
	''' the spacing per point without rounding; a length of 11 and a value of 4 give 2.75.
	''' </summary>
	Public Function GetDistance() As Single
        On Error Resume Next

        Dim j As Integer
        Dim dx0 As Single, dy0 As Single, dist As Single

        With Me
            For j = 1 To .dn - 1
                dx0 = .dx(j) - .dx(j - 1)
                dy0 = .dy(j) - .dy(j - 1)
                dist = dist + System.Math.Sqrt(dx0 * dx0 + dy0 * dy0)
            Next j
        End With

        GetDistance = dist / Eval(Me.PointStr).Real
	End Function
	
	''' <summary>
	''' Widens the box passed by reference and never shrinks it: lx and ly only move down, ux and uy
	''' only move up. The caller therefore seeds the four values before the first call and can
	''' accumulate one box across several figures.
	''' </summary>
	Public Sub GetBound(ByRef lx As Single, ByRef ux As Single, ByRef ly As Single, ByRef uy As Single)
        ' Any exception ends the method silently, leaving the box with whatever widening was done
        ' before it.
        Try
            Dim j As Integer
            Dim t As MfMake
            Dim uy0 As Single

            ' Walks up MfParent; if any ancestor is a group with an empty FundType and AutoRange
            ' set, the method returns before touching the box.
            t = MfParent
            Do While t IsNot Nothing
                With t
                    If .FigType = FigTypeConstants.FIG_GROUP AndAlso .FundType = "" AndAlso .AutoRange Then Exit Sub
                End With
                t = t.MfParent
            Loop

            With Me
                ' With zn of 0 this loop adds nothing, and only the picture step below can widen
                ' the box.
                For j = 0 To .zn - 1
                    If .zpx(j) < lx Then lx = .zpx(j)
                    If .zpx(j) > ux Then ux = .zpx(j)
                    If .zpy(j) < ly Then ly = .zpy(j)
                    If .zpy(j) > uy Then uy = .zpy(j)
                Next j

                ' The picture's height is derived from the figure's width |dxmax - dxmin| times
                ' GetHeight / GetWidth. Example: width 100 and a picture 200 wide by 100 high give
                ' 50; with dymin 0 and dymax 100, centring yields 25 and 75, top alignment yields
                ' 50 as a candidate upper bound, and bottom alignment yields 50 as a candidate
                ' lower bound.
                If pubBmHeightOverride Then
                    If .FigType = FigTypeConstants.FIG_FUNDAMENTAL AndAlso Len(.PictureName) > 0 AndAlso .Isotropic Then
                        Dim pic As MfPicture = CType(MfPicCollection.Item(.PictureName), MfPicture)
                        Select Case .GVAlign
                            Case 0 'Center
                                uy0 = (.dymin + .dymax - System.Math.Abs(.dxmax - .dxmin) * pic.GetHeight() / pic.GetWidth()) / 2
                                If uy0 < ly Then ly = uy0
                                uy0 = (.dymin + .dymax + System.Math.Abs(.dxmax - .dxmin) * pic.GetHeight() / pic.GetWidth()) / 2
                                If uy0 > uy Then uy = uy0
                            Case 1 'Top
                                ' Top alignment anchors the picture at dymin, so only the upper
                                ' bound can grow.
                                uy0 = .dymin + System.Math.Abs(.dxmax - .dxmin) * pic.GetHeight() / pic.GetWidth()
                                If uy0 > uy Then uy = uy0
                            Case 2 'Bottom
                                ' Bottom alignment anchors the picture at dymax, so only the lower
                                ' bound can grow.
                                uy0 = .dymax - System.Math.Abs(.dxmax - .dxmin) * pic.GetHeight() / pic.GetWidth()
                                If uy0 < ly Then ly = uy0
                        End Select
                    End If
                End If
            End With
        Catch e As Exception

        End Try
    End Sub
	
	''' <summary>
	''' Mirrors the figure horizontally by replacing each dx with wx - dx, which reflects about wx /
	''' 2 (with wx 100, 30 becomes 70). Every direction-dependent attribute is flipped to match: the
	''' picture direction bit, the vector angles, two-point curve orientation, left and right
	''' triangles, gradation and alpha directions, and arrow style. Children are mirrored first,
	''' then the figure itself, then its MfPrev and MfNext chain.
	''' </summary>
	Public Sub LeftRight(ByVal wx As Single)
        Dim j As Integer
        Dim am0 As AlphaStyleConstants

        ' The guard stops the recursion from revisiting a figure reached both through Children and
        ' through the MfPrev/MfNext links; a second visit would mirror it back and undo the flip.
        If Not Me.Operated Then
            Me.Operated = True

            If Me.ChildrenCount > 0 Then
                For Each ms As MfMake In Me.Children
                    ms.LeftRight(wx)
                Next
            End If

            ' Children are visited before this check, so a data source's children are mirrored,
            ' but the data source itself and its chain neighbours are not.
            If Me.FigType <> FigTypeConstants.FIG_DATASOURCE Then

                With Me
                    ' Xor 2 toggles one bit, so two horizontal flips restore PicDirection; UpDown
                    ' toggles bit 1 independently.
                    .PicDirection = .PicDirection Xor 2

                    For j = 0 To .dn - 1
                        .dx(j) = wx - .dx(j)
                    Next j

                    If (.UseVector And VectorStyleConstants.VECTOR_START) Then
                        ' Mirroring across a vertical axis turns angle a into 180 - a, so 30
                        ' becomes 150, and the result then passes through LimitAngle.
                        .StartVector = LimitAngle(180 - .StartVector)
                    End If
                    If .UseVector And VectorStyleConstants.VECTOR_END Then
                        .EndVector = LimitAngle(180 - .EndVector)
                    End If
                    With Me
                        If .FigType = FigTypeConstants.FIG_CURVE Then
                            ' A plain two-point curve with no vector mask bits has VECTOR_NONE
                            ' turned into VECTOR_BACKWARD; any other UseVector value without mask
                            ' bits becomes VECTOR_NONE.
                            If .FundType = "" AndAlso .dn = 2 And (.UseVector And VectorStyleConstants.VECTOR_MASK) = 0 Then
                                If .UseVector = VectorStyleConstants.VECTOR_NONE Then
                                    .UseVector = VectorStyleConstants.VECTOR_BACKWARD
                                Else
                                    .UseVector = VectorStyleConstants.VECTOR_NONE
                                End If
                            End If
                        ElseIf .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                            If .FundType = "trileft" Then
                                .FundType = "triright"
                            ElseIf .FundType = "triright" Then
                                .FundType = "trileft"
                            End If
                        End If
                    End With

                    'If changing has a Value, change the value.
                    Select Case Me.FillStyle
                        ' Only the horizontal part of a gradation is swapped; pure up and down
                        ' gradations stay as they are.
                        Case FillStyleConstants.FSGradationRight : Me.FillStyle = FillStyleConstants.FSGradationLeft
                        Case FillStyleConstants.FSGradationLeft : Me.FillStyle = FillStyleConstants.FSGradationRight
                        Case FillStyleConstants.FSGradationRightDown : Me.FillStyle = FillStyleConstants.FSGradationLeftDown
                        Case FillStyleConstants.FSGradationLeftDown : Me.FillStyle = FillStyleConstants.FSGradationRightDown
                        Case FillStyleConstants.FSGradationRightUp : Me.FillStyle = FillStyleConstants.FSGradationLeftUp
                        Case FillStyleConstants.FSGradationLeftUp : Me.FillStyle = FillStyleConstants.FSGradationRightUp
                    End Select

                    '*** Inverse Mode ***
                    am0 = CType(Me.FillAlpha \ &H10000, AlphaStyleConstants)
                    ' The direction sits in FillAlpha above the low 16 bits and is taken out by
                    ' integer division by &H10000; zero means no direction, and the rewrite is
                    ' skipped.
                    If am0 <> 0 Then
                        Select Case am0
                            Case AlphaStyleConstants.AlphaRight
                                am0 = AlphaStyleConstants.AlphaLeft
                            Case AlphaStyleConstants.AlphaLeft
                                am0 = AlphaStyleConstants.AlphaRight
                            Case AlphaStyleConstants.AlphaRightDown
                                am0 = AlphaStyleConstants.AlphaLeftDown
                            Case AlphaStyleConstants.AlphaLeftDown
                                am0 = AlphaStyleConstants.AlphaRightDown
                            Case AlphaStyleConstants.AlphaRightUp
                                am0 = AlphaStyleConstants.AlphaLeftUp
                            Case AlphaStyleConstants.AlphaLeftUp
                                am0 = AlphaStyleConstants.AlphaRightUp
                        End Select

                        ' Recombines the swapped direction with the unchanged low 16 bits.
                        ' Example: AlphaRight in the high part with &H80 below becomes AlphaLeft
                        ' in the high part, with &H80 kept.
                        Me.FillAlpha = CInt(am0) * &H10000 + (Me.FillAlpha And &HFFFF)
                    End If

                    'for ToneMxP
                    am0 = CType(Me.AlphaInverse \ &H10000, AlphaStyleConstants)
                    ' AlphaInverse uses the same packed layout and the same left/right swap as
                    ' FillAlpha.
                    If am0 <> 0 Then
                        Select Case am0
                            Case AlphaStyleConstants.AlphaRight
                                am0 = AlphaStyleConstants.AlphaLeft
                            Case AlphaStyleConstants.AlphaLeft
                                am0 = AlphaStyleConstants.AlphaRight
                            Case AlphaStyleConstants.AlphaRightDown
                                am0 = AlphaStyleConstants.AlphaLeftDown
                            Case AlphaStyleConstants.AlphaLeftDown
                                am0 = AlphaStyleConstants.AlphaRightDown
                            Case AlphaStyleConstants.AlphaRightUp
                                am0 = AlphaStyleConstants.AlphaLeftUp
                            Case AlphaStyleConstants.AlphaLeftUp
                                am0 = AlphaStyleConstants.AlphaRightUp
                        End Select

                        Me.AlphaInverse = CInt(am0) * &H10000 + (Me.AlphaInverse And &HFFFF)
                    End If

                    If .m_ArrowStyle <> 0 Then
                        ' m_ArrowStyle packs two arrow styles: one is the remainder modulo BIN100
                        ' and the other is the quotient. Each passes through ArrowFlip on its own,
                        ' and the two are packed back in the same positions.
                        .m_ArrowStyle = ArrowFlip(CType(.m_ArrowStyle Mod BIN100, ArrowStyleConstants)) + BIN100 * ArrowFlip(CType(.m_ArrowStyle \ BIN100, ArrowStyleConstants))
                        ' Negating the rotation mirrors the arrow's angle along with its style.
                        .m_ArrowRotation = -.m_ArrowRotation
                    End If
                    ' Called only once the mirrored dx values and all flipped attributes are in
                    ' place.
                    .CalcPoints(True)
                End With

                '  with MfPrev ------------------------------------------------------------
                If Me.MfPrev IsNot Nothing Then Me.MfPrev.LeftRight(wx)

                '  with MfNext ------------------------------------------------------------
                If Me.MfNext IsNot Nothing Then Me.MfNext.LeftRight(wx)
            End If '.FigType <> FIG_DATASOURCE Then
        End If

	End Sub
	
	''' <summary>
	''' Vertical counterpart of LeftRight. Each dy becomes hy - dy (with hy 100, 30 becomes 70), and
	''' vector angles are negated. Triup and tridown swap, and only the up/down parts of gradation
	''' and alpha directions are swapped. Traversal order, the Operated guard and the data-source
	''' rule match LeftRight.
	''' </summary>
	Public Sub UpDown(ByVal hy As Single)
        Dim j As Integer
        Dim am0 As AlphaStyleConstants

        If Not Operated Then
            Operated = True

            If Me.ChildrenCount > 0 Then
                For Each ms As MfMake In Me.Children
                    ms.UpDown(hy)
                Next
            End If

            If Me.FigType <> FigTypeConstants.FIG_DATASOURCE Then

                With Me
                    ' Toggles bit 1, independent of the bit LeftRight toggles, so the two flips
                    ' combine freely.
                    .PicDirection = .PicDirection Xor 1

                    For j = 0 To .dn - 1
                        .dy(j) = hy - .dy(j)
                    Next j

                    If (.UseVector And VectorStyleConstants.VECTOR_START) Then
                        ' Reflecting across a horizontal axis turns angle a into -a; 30 becomes
                        ' -30 before LimitAngle.
                        .StartVector = LimitAngle(-.StartVector)
                    End If
                    If .UseVector And VectorStyleConstants.VECTOR_END Then
                        .EndVector = LimitAngle(-.EndVector)
                    End If
                    If .FigType = FigTypeConstants.FIG_CURVE Then
                        ' Same two-point curve toggle as LeftRight, so a vertical flip also
                        ' reverses that curve's UseVector state.
                        If .FundType = "" AndAlso .dn = 2 And (.UseVector And VectorStyleConstants.VECTOR_MASK) = 0 Then
                            If .UseVector = VectorStyleConstants.VECTOR_NONE Then
                                .UseVector = VectorStyleConstants.VECTOR_BACKWARD
                            Else
                                .UseVector = VectorStyleConstants.VECTOR_NONE
                            End If
                        End If
                    ElseIf .FigType = FigTypeConstants.FIG_FUNDAMENTAL Then
                        If .FundType = "triup" Then
                            .FundType = "tridown"
                        ElseIf .FundType = "tridown" Then
                            .FundType = "triup"
                        End If
                    End If

                    'If changing has a Value, change the value.
                    Select Case Me.FillStyle
                        ' Pure left and right gradations are unchanged by a vertical flip.
                        Case FillStyleConstants.FSGradationDown : Me.FillStyle = FillStyleConstants.FSGradationUp
                        Case FillStyleConstants.FSGradationUp : Me.FillStyle = FillStyleConstants.FSGradationDown
                        Case FillStyleConstants.FSGradationRightDown : Me.FillStyle = FillStyleConstants.FSGradationRightUp
                        Case FillStyleConstants.FSGradationRightUp : Me.FillStyle = FillStyleConstants.FSGradationRightDown
                        Case FillStyleConstants.FSGradationLeftDown : Me.FillStyle = FillStyleConstants.FSGradationLeftUp
                        Case FillStyleConstants.FSGradationLeftUp : Me.FillStyle = FillStyleConstants.FSGradationLeftDown
                    End Select

                    '*** Inverse Mode ***
                    am0 = CType(Me.FillAlpha \ &H10000, AlphaStyleConstants)
                    ' Only the up/down part of the packed alpha direction is swapped; AlphaLeft
                    ' and AlphaRight fall through the Select unchanged.
                    If am0 <> 0 Then
                        Select Case am0
                            Case AlphaStyleConstants.AlphaDown
                                am0 = AlphaStyleConstants.AlphaUp
                            Case AlphaStyleConstants.AlphaUp
                                am0 = AlphaStyleConstants.AlphaDown
                            Case AlphaStyleConstants.AlphaRightDown
                                am0 = AlphaStyleConstants.AlphaRightUp
                            Case AlphaStyleConstants.AlphaRightUp
                                am0 = AlphaStyleConstants.AlphaRightDown
                            Case AlphaStyleConstants.AlphaLeftDown
                                am0 = AlphaStyleConstants.AlphaLeftUp
                            Case AlphaStyleConstants.AlphaLeftUp
                                am0 = AlphaStyleConstants.AlphaLeftDown
                        End Select

                        Me.FillAlpha = CInt(am0) * &H10000 + (Me.FillAlpha And &HFFFF)
                    End If

                    'for ToneMxP
                    am0 = CType(Me.AlphaInverse \ &H10000, AlphaStyleConstants)
                    If am0 <> 0 Then
                        Select Case am0
                            Case AlphaStyleConstants.AlphaDown
                                am0 = AlphaStyleConstants.AlphaUp
                            Case AlphaStyleConstants.AlphaUp
                                am0 = AlphaStyleConstants.AlphaDown
                            Case AlphaStyleConstants.AlphaRightDown
                                am0 = AlphaStyleConstants.AlphaRightUp
                            Case AlphaStyleConstants.AlphaRightUp
                                am0 = AlphaStyleConstants.AlphaRightDown
                            Case AlphaStyleConstants.AlphaLeftDown
                                am0 = AlphaStyleConstants.AlphaLeftUp
                            Case AlphaStyleConstants.AlphaLeftUp
                                am0 = AlphaStyleConstants.AlphaLeftDown
                        End Select

                        Me.AlphaInverse = CInt(am0) * &H10000 + (Me.AlphaInverse And &HFFFF)
                    End If

                    If Me.m_ArrowStyle <> 0 Then
                        ' Uses the same ArrowFlip as LeftRight on both packed arrow styles, and
                        ' negates the rotation.
                        Me.m_ArrowStyle = ArrowFlip(CType(Me.m_ArrowStyle Mod BIN100, ArrowStyleConstants)) + BIN100 * ArrowFlip(CType(Me.m_ArrowStyle \ BIN100, ArrowStyleConstants))
                        Me.m_ArrowRotation = -Me.m_ArrowRotation
                    End If
                    Me.CalcPoints(True)
                End With

                '  with MfPrev ------------------------------------------------------------
                If Me.MfPrev IsNot Nothing Then Me.MfPrev.UpDown(hy)

                '  with MfNext ------------------------------------------------------------
                If Me.MfNext IsNot Nothing Then Me.MfNext.UpDown(hy)

            End If '.FigType <> FIG_DATASOURCE Then
        End If

	End Sub
	
	''' <summary>
	''' Check pass that reports whether any figure reachable through Children, MfPrev or MfNext is
	''' either a group whose FundType is neither empty nor polypolygon, or has a FigType ordered
	''' after FIG_CURVE. The search stops at the first hit. Figures already visited are then marked
	''' Operated while the rest are not, so the flags must be reset before the next pass.
	''' </summary>
	Public Function BeforeRotate() As Boolean
		
		'Ver2.0 Factoring
		
		If Not Me.Operated Then
			Me.Operated = True
			
			With Me
				' Data sources are skipped entirely, including their children and chain
				' neighbours, unlike in LeftRight and UpDown.
				If .FigType <> FigTypeConstants.FIG_DATASOURCE Then
					' A nonzero ChildrenCount converts to True.
					If .ChildrenCount Then
						
                        For Each ms As MfMake In .Children
                            If ms.BeforeRotate Then
                                BeforeRotate = True
                                Exit Function
                            End If
                        Next ms

                    End If
					
					If .MfPrev IsNot Nothing Then
						If .MfPrev.BeforeRotate Then
							BeforeRotate = True
							Exit Function
						End If
					End If
					
					If .MfNext IsNot Nothing Then
						If .MfNext.BeforeRotate Then
							BeforeRotate = True
							Exit Function
						End If
					End If
					
                    ' Groups are tested before the ordering check, so a group never reaches the
                    ' FigType comparison.
                    If .FigType = FigTypeConstants.FIG_GROUP Then
                        If (.FundType <> "") And (.FundType <> "polypolygon") Then
                            BeforeRotate = True
                            Exit Function
                        End If
                    ElseIf .FigType > FigTypeConstants.FIG_CURVE Then
                        BeforeRotate = True
                        Exit Function
                    End If
					
				End If
			End With
		End If
		
	End Function
	
	''' <summary>
	''' Conversion pass over the same graph as BeforeRotate: children, then MfPrev, then MfNext,
	''' then the figure itself go through ConvertToLineAndGroup, with bConvertChars passed along.
	''' Because this clears a group's FundType, every group converted here then meets the
	''' empty-FundType condition that Rotate and Trapezoid need before they process children.
	''' </summary>
	Public Function BeforeRotate2(ByVal bConvertChars As Boolean) As Boolean
		'Ver2.0 Factoring
		
		If Not Me.Operated Then
			Me.Operated = True
			
			With Me
                If .FigType <> FigTypeConstants.FIG_DATASOURCE Then
                    If .ChildrenCount Then
                        For Each ms As MfMake In .Children
                            ms.BeforeRotate2(bConvertChars)
                        Next ms
                    End If

                    If .MfPrev IsNot Nothing Then .MfPrev.BeforeRotate2(bConvertChars)
                    If .MfNext IsNot Nothing Then .MfNext.BeforeRotate2(bConvertChars)
                    .ConvertToLineAndGroup(bConvertChars)
                End If
			End With
		End If
		
	End Function
	
	''' <summary>
	''' Clears FundType on groups and hands any FigType ordered after FIG_CURVE to ConvertToLine;
	''' data sources and other figures are left alone.
	''' </summary>
	Private Sub ConvertToLineAndGroup(ByVal bConvertChars As Boolean)
		
		'Ver2.0 Factoring
		
		With Me
            If .FigType <> FigTypeConstants.FIG_DATASOURCE Then
                If .FigType = FigTypeConstants.FIG_GROUP Then
                    .FundType = ""
                ElseIf .FigType > FigTypeConstants.FIG_CURVE Then
                    .ConvertToLine(bConvertChars)
                End If
            End If
		End With
		
	End Sub
	
	''' <summary>
	''' Rotates by the angle whose cosine and sine are given, about a centre chosen by nDeformMode,
	''' using x' = cx + CosR*(dx-cx) + SinR*(dy-cy) and y' = cy - SinR*(dx-cx) + CosR*(dy-cy). With
	''' CosR 0, SinR 1 and centre (0,0), the pair (1,0) goes to (0,-1). Only lines, curves and
	''' qualifying groups move; other figures are just marked Operated.
	''' </summary>
	Public Sub Rotate(ByVal CosR As Single, ByVal SinR As Single, ByVal nDeformMode As DeformModeConstants, Optional ByVal xGiven As Single = 0, Optional ByVal yGiven As Single = 0)
		
		'Ver2.0 Factoring
		
        Dim xRotate As Single 'center of rotation
        Dim yRotate As Single 'center of rotation
		
        Dim x0 As Single, y0 As Single
		Dim j As Integer
		
		If Not Me.Operated Then
			Me.Operated = True
			
			With Me
				If .FigType <> FigTypeConstants.FIG_DATASOURCE Then
					
                    ' Any mode not listed leaves the centre at (0,0); xGiven and yGiven are read
                    ' only by DEFORMMODE_VALUE.
                    Select Case nDeformMode
                        Case DeformModeConstants.DEFORMMODE_CENTER
                            ' Midpoint of MinX2 and MaxX2; for example, 10 and 30 give 20.
                            xRotate = (.MinX2() + .MaxX2()) / 2
                            yRotate = (.MinY2() + .MaxY2()) / 2
                        Case DeformModeConstants.DEFORMMODE_LEFTTOP
                            xRotate = .MinX2()
                            yRotate = .MinY2()
                        Case DeformModeConstants.DEFORMMODE_GUIDE
                            xRotate = pubGuideX
                            yRotate = pubGuideY
                        Case DeformModeConstants.DEFORMMODE_VALUE
                            xRotate = xGiven
                            yRotate = yGiven
                    End Select
					
                    Select Case .FigType
                        Case FigTypeConstants.FIG_LINE, FigTypeConstants.FIG_CURVE
                            For j = 0 To .dn - 1
                                x0 = .dx(j) - xRotate
                                y0 = .dy(j) - yRotate
                                .dx(j) = xRotate + CosR * x0 + SinR * y0
                                .dy(j) = yRotate - SinR * x0 + CosR * y0
                            Next j
                            If .FigType = FigTypeConstants.FIG_CURVE Then
                                ' Recovers the angle in degrees from the sine and cosine (180 / pi
                                ' degrees per radian); SinR 1 and CosR 0 give 90, which is added
                                ' to each active vector angle.
                                x0 = CSng(System.Math.Atan2(SinR, CosR) * 57.29577951308232)
                                If (.UseVector And VectorStyleConstants.VECTOR_START) Then .StartVector = LimitAngle(.StartVector + x0)
                                If .UseVector And VectorStyleConstants.VECTOR_END Then .EndVector = LimitAngle(.EndVector + x0)
                            End If
                            ' The chain neighbours are rotated with the same nDeformMode. The
                            ' computed centre is passed along, but it takes effect only in
                            ' DEFORMMODE_VALUE; in the other modes each neighbour works out its
                            ' own centre.
                            .CalcPoints(True)

                            ' MfMake Prev
                            If .MfPrev IsNot Nothing Then .MfPrev.Rotate(CosR, SinR, nDeformMode, xRotate, yRotate)

                            ' MfMake Next
                            If .MfNext IsNot Nothing Then .MfNext.Rotate(CosR, SinR, nDeformMode, xRotate, yRotate)

                        Case FigTypeConstants.FIG_GROUP
                            ' Only groups with an empty or polypolygon FundType rotate; others
                            ' stay untouched, which is the case BeforeRotate reports and
                            ' BeforeRotate2 clears.
                            If Not ((.FundType <> "") And (.FundType <> "polypolygon")) Then
                                For Each ms As MfMake In .Children
                                    With ms
                                        ' Children always get DEFORMMODE_VALUE with the group's
                                        ' centre, so the whole group turns about one point rather
                                        ' than each child about its own.
                                        .Rotate(CosR, SinR, DeformModeConstants.DEFORMMODE_VALUE, xRotate, yRotate)
                                    End With
                                Next ms
                                ' Rotates the first four dx/dy pairs and runs CalcPoints(False).
                                ' The four pairs are then overwritten with the axis-aligned box in
                                ' the order (min,min), (max,min), (max,max), (min,max).
                                For j = 0 To 3
                                    x0 = .dx(j) - xRotate
                                    y0 = .dy(j) - yRotate
                                    .dx(j) = xRotate + CosR * x0 + SinR * y0
                                    .dy(j) = yRotate - SinR * x0 + CosR * y0
                                Next j
                                .CalcPoints(False)
                                .dx(0) = .dxmin : .dy(0) = .dymin
                                .dx(1) = .dxmax : .dy(1) = .dymin
                                .dx(2) = .dxmax : .dy(2) = .dymax
                                .dx(3) = .dxmin : .dy(3) = .dymax
                                ' This branch does not follow the group's MfPrev or MfNext.
                                Exit Sub

                            End If
                    End Select
                End If ' figtype != FIG_DATASOURCE
            End With '------------------------------------------------------------
        End If


	End Sub
	
	''' <summary>
	''' Skews lines and curves inside the box lx..ux, ly..uy. The distance of each dx (or dy) from a
	''' divide line is scaled by a factor that runs linearly from k at one edge to 1 at the opposite
	''' edge. Index 0 and 1 scale dx with k at the ly or uy edge; Index 2 and 3 scale dy with k at
	''' the lx or ux edge. Mode puts the divide line at the centre (0), the low side (1) or the high
	''' side (2).
	''' </summary>
	Public Sub Trapezoid(ByVal lx As Single, ByVal ly As Single, ByVal ux As Single, ByVal uy As Single, ByVal Index As Integer, ByVal k As Single, ByVal Mode As Integer)
		' Mode
		' uy == ly wo horeru
        Dim yDivide As Single 'the y-coordinate dividing point
        Dim xDivide As Single 'the x-coordinate dividing point
		Dim i As Short 'index
		Dim Ratio As Single 'the ratio
		
		If Not Me.Operated Then
			Me.Operated = True
			
			With Me
				If .FigType <> FigTypeConstants.FIG_DATASOURCE Then
                    Select Case .FigType
                        Case FigTypeConstants.FIG_LINE, FigTypeConstants.FIG_CURVE
                            Select Case Index
                                Case 0
                                    ' A zero-height box would divide by zero, so the method
                                    ' returns early, which also skips CalcPoints and the chain
                                    ' propagation below.
                                    If uy = ly Then Exit Sub
                                    ' A Mode outside 0-2 leaves xDivide at 0.
                                    Select Case Mode
                                        Case 0
                                            xDivide = (lx + ux) / 2
                                        Case 1
                                            xDivide = lx
                                        Case 2
                                            xDivide = ux
                                    End Select
                                    For i = 0 To .dn - 1
                                        ' Example: ly 0, uy 10, lx 0, ux 20, k 0.5 and Mode 0 give
                                        ' xDivide 10. A pair with dy 0 gets Ratio 0.5, so dx 20
                                        ' moves to 15; a pair with dy 10 gets Ratio 1 and stays
                                        ' put.
                                        Ratio = ((uy - .dy(i)) * k + (.dy(i) - ly)) / (uy - ly)
                                        .dx(i) = xDivide + (.dx(i) - xDivide) * Ratio
                                    Next i
                                Case 1
                                    If uy = ly Then Exit Sub
                                    Select Case Mode
                                        Case 0
                                            xDivide = (lx + ux) / 2
                                        Case 1
                                            xDivide = lx
                                        Case 2
                                            xDivide = ux
                                    End Select
                                    For i = 0 To .dn - 1
                                        ' Ratio is 1 at dy = ly and k at dy = uy, the mirror of
                                        ' Index 0.
                                        Ratio = (uy - .dy(i) + (.dy(i) - ly) * k) / (uy - ly)
                                        .dx(i) = xDivide + (.dx(i) - xDivide) * Ratio
                                    Next i
                                Case 2
                                    ' A zero-width box would divide by zero, so the method returns
                                    ' early without CalcPoints or propagation.
                                    If ux = lx Then Exit Sub
                                    Select Case Mode
                                        Case 0
                                            yDivide = (ly + uy) / 2
                                        Case 1
                                            yDivide = ly
                                        Case 2
                                            yDivide = uy
                                    End Select
                                    For i = 0 To .dn - 1
                                        ' Ratio is k at dx = lx and 1 at dx = ux, and it scales
                                        ' the dy distance from yDivide.
                                        Ratio = ((ux - .dx(i)) * k + (.dx(i) - lx)) / (ux - lx)
                                        .dy(i) = yDivide + (.dy(i) - yDivide) * Ratio
                                    Next i
                                Case 3
                                    If ux = lx Then Exit Sub
                                    Select Case Mode
                                        Case 0
                                            yDivide = (ly + uy) / 2
                                        Case 1
                                            yDivide = ly
                                        Case 2
                                            yDivide = uy
                                    End Select
                                    For i = 0 To .dn - 1
                                        ' Ratio is 1 at dx = lx and k at dx = ux.
                                        Ratio = (ux - .dx(i) + (.dx(i) - lx) * k) / (ux - lx)
                                        .dy(i) = yDivide + (.dy(i) - yDivide) * Ratio
                                    Next i
                            End Select
                            ' An Index outside 0-3 leaves dx/dy unchanged but still recomputes and
                            ' propagates; here MfNext is visited before MfPrev.
                            .CalcPoints(True)
                            'with MfNext ------------------------------------------------------------
                            If Me.MfNext IsNot Nothing Then Me.MfNext.Trapezoid(lx, ly, ux, uy, Index, k, Mode)
                            'with MfPrev ------------------------------------------------------------
                            If Me.MfPrev IsNot Nothing Then Me.MfPrev.Trapezoid(lx, ly, ux, uy, Index, k, Mode)

                        Case FigTypeConstants.FIG_GROUP
                            ' Every child gets the same box, so all children share one trapezoid;
                            ' GetChildrenRange is called once they have moved.
                            If Not ((.FundType <> "") And (.FundType <> "polypolygon")) Then
                                For Each ms As MfMake In .Children
                                    With ms
                                        .Trapezoid(lx, ly, ux, uy, Index, k, Mode)
                                    End With
                                Next ms

                                .GetChildrenRange()
                            End If
                    End Select

                End If  'figtype != FIG_DATASOURCE
            End With
        End If

	End Sub
	
	''' <summary>
	''' Rotates about (X, Y) by vrad radians using the same mapping as Rotate, with cosine and sine
	''' computed here. Unlike Rotate, it also handles FIG_FUNDAMENTAL figures, and it turns
	''' FontEscapement by the same angle for each figure that reaches the end.
	''' </summary>
	Public Sub RotateXYR(ByVal X As Single, ByVal Y As Single, ByVal vrad As Single)
		'This method Is called from the MFFILEPICTURE object
		'... to 'align' the metafile objects with the meta file
		Dim j As Integer
        Dim co As Single
        Dim si As Single
        Dim xx As Single
        Dim yy As Single
        Dim xr As Single
        Dim yr As Single
		
		If Not Me.Operated Then
			Me.Operated = True
			
			If Me.FigType <> FigTypeConstants.FIG_DATASOURCE Then
				co = System.Math.Cos(vrad)
				si = System.Math.Sin(vrad)
				With Me
					Select Case .FigType
						Case FigTypeConstants.FIG_GROUP
							' A group with any other FundType returns here, so its escapement,
							' CalcPoints and chain neighbours are skipped too.
							If .FundType <> "" And .FundType <> "polypolygon" Then Exit Sub

                            ' Children get the same X, Y and angle, so the group turns about one
                            ' point; GetChildrenRange follows once they have moved.
                            For Each ms As MfMake In .Children
                                With ms
                                    .RotateXYR(X, Y, vrad)
                                End With
                            Next ms

                            .GetChildrenRange()

                        Case FigTypeConstants.FIG_LINE, FigTypeConstants.FIG_CURVE
                            For j = 0 To .dn - 1
                                xx = .dx(j) - X
                                yy = .dy(j) - Y
                                .dx(j) = X + co * xx + si * yy
                                .dy(j) = Y - si * xx + co * yy
                            Next j
                            If .FigType = FigTypeConstants.FIG_CURVE Then
                                ' vrad is converted to degrees before being added to the vector
                                ' angles; 0.5 radians adds about 28.65.
                                If (.UseVector And VectorStyleConstants.VECTOR_START) Then .StartVector = LimitAngle(CSng(.StartVector + vrad * 57.29577951308232))
                                If (.UseVector And VectorStyleConstants.VECTOR_END) Then .EndVector = LimitAngle(CSng(.EndVector + vrad * 57.29577951308232))
                            End If

                        Case FigTypeConstants.FIG_FUNDAMENTAL

                            ' The 1E+33 start values let the first rotated pair set all four
                            ' extremes; with dn of 0 they stay as they are.
                            .dxmin = 1.0E+33
                            .dxmax = -1.0E+33
                            .dymin = 1.0E+33
                            .dymax = -1.0E+33
                            ' Rotates each pair and keeps only the extremes, then replaces the
                            ' pairs with the axis-aligned box, so the box can grow. Example:
                            ' (0,0), (10,0), (10,10), (0,10) turned with co 0, si 1 about (0,0)
                            ' become (0,0), (0,-10), (10,-10), (10,0), giving a box of dx 0..10
                            ' and dy -10..0.
                            For j = 0 To .dn - 1
                                xx = .dx(j) - X
                                yy = .dy(j) - Y
                                xr = X + co * xx + si * yy
                                yr = Y - si * xx + co * yy
                                If xr > .dxmax Then .dxmax = xr
                                If xr < .dxmin Then .dxmin = xr
                                If yr > .dymax Then .dymax = yr
                                If yr < .dymin Then .dymin = yr
                            Next j
                            ' The corner order here runs (min,min), (min,max), (max,max),
                            ' (max,min), which differs from the order Rotate writes for groups.
                            .dx(0) = .dxmin : .dy(0) = .dymin
                            .dx(1) = .dxmin : .dy(1) = .dymax
                            .dx(2) = .dxmax : .dy(2) = .dymax
                            .dx(3) = .dxmax : .dy(3) = .dymin
                    End Select

                    ' No Case Else exists above, so escapement turns in degrees for every figure
                    ' type that reaches this line, groups included.
                    .FontEscapement = LimitAngle(CSng(.FontEscapement + vrad * 57.29577951308232))

                    .CalcPoints(True)
                    ' Neighbours are followed for each type that reaches here, including groups
                    ' that passed the FundType check.
                    If .MfPrev IsNot Nothing Then .MfPrev.RotateXYR(X, Y, vrad)
                    If .MfNext IsNot Nothing Then .MfNext.RotateXYR(X, Y, vrad)

                End With '------------------------------------------------------------
            End If 'figtype != FIG_DATASOURCE
        End If

	End Sub
	
End Class
