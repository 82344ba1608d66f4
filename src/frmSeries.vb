' Holds line, marker and error-bar styles for up to 100 series and lets the user edit them one
' series at a time. PictureBox1 shows a preview of every series. Callers read and write the styles
' through the indexed properties. The event handlers write control values into
' sData(cmbSer.SelectedIndex), and UpdateSeries copies sData back into the controls under a
' re-entry guard. A trailing "*" on typed text applies the value to every listed series. Styles
' are kept in the registry for the first ten series, passed through the clipboard as a fixed
' sequence of figures, and recorded in a ring of up to ten snapshots that the user can step
' through.
Imports VB = Microsoft.VisualBasic

Public Class frmSeries
    Public Centered As Boolean
    '-- プロパティの保存場所
    Private Structure TypeSeries
        'x LineColor: -1 -> 透明としてみている。
        Dim LineStyle, LineColor As Integer
        ''' <summary>
        ''' Widths and sizes are stored as text, exactly as typed, and are turned into numbers with
        ''' Eval(...).Real wherever a number is needed.
        ''' </summary>
        Dim LineWidth As String
        Dim LinePitch As Single
        'x Marker: 0 -> なし としてみている。
        Dim Marker As Integer
        Dim MarkerLineWidth As String
        'x LineColor: -1 -> 透明としてみている。
        Dim MarkerLineColor, MarkerFillColor As Integer
        Dim MarkerSize As String
        ''' <summary>
        ''' This is a bit field. The low two bits (And 3) hold the Y error mode 1 to 3, and the next
        ''' two bits (And 12) hold the X mode times 4. A value of 0 means no error bar is defined.
        ''' Example: 6 means Y mode 2 with X mode 1.
        ''' </summary>
        Dim ErrorBarStyle As Integer
        Dim ErrorBarSize As Single
        Dim ErrorBarLWidth As String
        Dim ErrorBarLColor As Integer
    End Structure
    ''' <summary>
    ''' bXOffsetInit and vXOffset form a growable array of horizontal offsets, indexed by series.
    ''' When the flag is False, the array must be re-created with a single slot before it is used.
    ''' </summary>
    Private bXOffsetInit As Boolean
    Private vXOffset() As Single
    ''' <summary>
    ''' Same lazy scheme for the per-series vertex counts set through LinePoint; while the flag is
    ''' False no count is known for any series.
    ''' </summary>
    Private bLinePointInit As Boolean
    Private nLinePoints() As Integer
    Private WhichColor As Integer
    Private nMaxSer As Integer
    ''' <summary>
    ''' Current style of each series. Indexes 0 to 99 are the only series numbers that the indexed
    ''' properties and handlers can reach.
    ''' </summary>
    Private sData(99) As TypeSeries
    ''' <summary>
    ''' Snapshot ring. Column k holds a full copy of all 100 series. nPush counts the columns in
    ''' use, up to ten, and iPush is the column last stored or restored.
    ''' </summary>
    Private sPush(99, 9) As TypeSeries
    ''' <summary>
    ''' User-defined marker groups, one per series. They are used only when the series' marker code
    ''' is the last imcMarker entry. Nothing means no such marker is set.
    ''' </summary>
    Private sMarker(99) As MfMake
    ''' <summary>
    ''' Both stay 0 until the first Push; cmdPop does nothing to sData while nPush is 0.
    ''' </summary>
    Private nPush, iPush As Integer
    ''' <summary>
    ''' Set by the Load event. Until then UpdateSeries and colLineColor_Load return at once.
    ''' </summary>
    Private bLoaded As Boolean

    ''' <summary>
    ''' Fills every choice list before LoadRegistry and SetMaxSeries run. The selection change in
    ''' SetMaxSeries therefore finds the controls populated. Its UpdateSeries call still returns
    ''' early, because bLoaded stays False until Load.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' The same seven width strings go into cmbMarkerWidth and cmbEBLWidth. Index 1 selects
        ' "1".
        With cmbWidth
            .Items.Add("0.5")
            .Items.Add("1")
            .Items.Add("1.5")
            .Items.Add("2")
            .Items.Add("3")
            .Items.Add("4")
            .Items.Add("5")
            .SelectedIndex = 1
        End With
        ' In cmbPitch_SelectedIndexChanged the five entries map, in order, to pitches 0.7, 1, 1.5,
        ' 2 and 3.
        With cmbPitch
            .Items.Add("もっと狭く")
            .Items.Add("狭く")
            .Items.Add("やや狭く")
            .Items.Add("標準")
            .Items.Add("広く")
            .SelectedIndex = 1
        End With
        With cmbMarkerWidth
            .Items.Add("0.5")
            .Items.Add("1")
            .Items.Add("1.5")
            .Items.Add("2")
            .Items.Add("3")
            .Items.Add("4")
            .Items.Add("5")
            .SelectedIndex = 1
        End With
        With cmbEBLWidth
            .Items.Add("0.5")
            .Items.Add("1")
            .Items.Add("1.5")
            .Items.Add("2")
            .Items.Add("3")
            .Items.Add("4")
            .Items.Add("5")
            .SelectedIndex = 1
        End With
        ' Entry k of cmbErrorY and of cmbErrorX stands for mode k + 1 in the ErrorBarStyle bit
        ' field.
        With cmbErrorY
            .Items.Add("上方向")
            .Items.Add("下方向")
            .Items.Add("上下方向")
            .SelectedIndex = 0
        End With
        With cmbErrorX
            .Items.Add("左方向")
            .Items.Add("右方向")
            .Items.Add("左右方向")
            .SelectedIndex = 0
        End With
        ' The items are the LineStyleConstants values themselves. SelectedItem is therefore the
        ' style to store, and UpdateSeries finds an entry by comparing item values, not positions.
        With imcStyle
            .Items.Add(LineStyleConstants.Solid)
            .Items.Add(LineStyleConstants.Dash)
            .Items.Add(LineStyleConstants.Dot)
            .Items.Add(LineStyleConstants.DashDot)
            .Items.Add(LineStyleConstants.DashDotDot)
            .Items.Add(LineStyleConstants.Circle)
            .Items.Add(LineStyleConstants.Box)
            .Items.Add(LineStyleConstants.Triangle)
            .Items.Add(LineStyleConstants.Rhombus)
            .Items.Add(LineStyleConstants.Cross)
            .Items.Add(LineStyleConstants.Plus)
            .SelectedIndex = 0
        End With
        Dim i As Integer
        ' Position 0 means no marker, 1 to 22 are built-in shapes and the last position, 23, is
        ' the user-defined marker. These positions are the same codes that IndexToFundType maps.
        With imcMarker
            .Items.Add("なし")
            For i = 1 To 22
                .Items.Add(CStr(i))
            Next
            .Items.Add("その他")
            .SelectedIndex = 0
        End With
        ' Registry values reach only series 0 to 9. Series 10 to 99 keep the structure's default
        ' values.
        LoadRegistry()
        ' 100 matches the size of sData, so every listed series has a slot.
        SetMaxSeries(100)
    End Sub

    ''' <summary>
    ''' Zeroes the offsets but keeps the array length, since ReDim without Preserve clears every
    ''' element. With the flag now False, the next XOffset access or UpdateSeries call replaces the
    ''' array with a single slot.
    ''' </summary>
    Public Sub XOffsetClear()
        bXOffsetInit = False
        If Not vXOffset Is Nothing Then
            ReDim vXOffset(UBound(vXOffset))
        End If
    End Sub
    ''' <summary>
    ''' Default indexed property, so indexing the form itself, as in f(3), reads or writes series
    ''' 3's ErrorBarStyle. An Index outside 0 to 99 raises an index error from sData.
    ''' </summary>
    Default Public Property ErrorBarStyle(ByVal Index As Integer) As Integer
        Get
            ErrorBarStyle = sData(Index).ErrorBarStyle
        End Get
        Set(ByVal Value As Integer)
            sData(Index).ErrorBarStyle = Value
        End Set
    End Property
    Public Property ErrorBarSize(ByVal Index As Integer) As Single
        Get
            ErrorBarSize = sData(Index).ErrorBarSize
        End Get
        Set(ByVal Value As Single)
            sData(Index).ErrorBarSize = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the width as stored text. Callers evaluate it themselves when they need a number.
    ''' </summary>
    Public Property SeriesWidth(ByVal Index As Integer) As String
        Get
            SeriesWidth = sData(Index).LineWidth
        End Get
        Set(ByVal Value As String)
            sData(Index).LineWidth = Value
        End Set
    End Property
    Public Property ErrorBarLWidth(ByVal Index As Integer) As String
        Get
            ErrorBarLWidth = sData(Index).ErrorBarLWidth
        End Get
        Set(ByVal value As String)
            sData(Index).ErrorBarLWidth = value
        End Set
    End Property
    ''' <summary>
    ''' Holds one of the pitch values that cmbPitch offers when set from the dialog; callers may
    ''' store any Single.
    ''' </summary>
    Public Property SeriesPitch(ByVal Index As Integer) As Single
        Get
            SeriesPitch = sData(Index).LinePitch
        End Get
        Set(ByVal Value As Single)
            sData(Index).LinePitch = Value
        End Set
    End Property
    Public Property SeriesStyle(ByVal Index As Integer) As Integer
        Get
            SeriesStyle = sData(Index).LineStyle
        End Get
        Set(ByVal Value As Integer)
            sData(Index).LineStyle = Value
        End Set
    End Property
    ''' <summary>
    ''' -1 stands for a transparent line. The preview draws such a line as invisible, and CopyStyle
    ''' copies it as an invisible line.
    ''' </summary>
    Public Property SeriesColor(ByVal Index As Integer) As Integer
        Get
            SeriesColor = sData(Index).LineColor
        End Get
        Set(ByVal Value As Integer)
            sData(Index).LineColor = Value
        End Set
    End Property
    Public Property ErrorBarLColor(ByVal Index As Integer) As Integer
        Get
            ErrorBarLColor = sData(Index).ErrorBarLColor
        End Get
        Set(ByVal value As Integer)
            sData(Index).ErrorBarLColor = value
        End Set
    End Property
    ''' <summary>
    ''' Codes follow the imcMarker positions: 0 is no marker, 1 to 22 are shapes and 23 uses
    ''' SeriesMarkerObject.
    ''' </summary>
    Public Property SeriesMarker(ByVal Index As Integer) As Integer
        Get
            SeriesMarker = sData(Index).Marker
        End Get
        Set(ByVal Value As Integer)
            sData(Index).Marker = Value
        End Set
    End Property
    Public Property SeriesMarkerWidth(ByVal Index As Integer) As String
        Get
            SeriesMarkerWidth = sData(Index).MarkerLineWidth
        End Get
        Set(ByVal Value As String)
            sData(Index).MarkerLineWidth = Value
        End Set
    End Property
    Public Property SeriesMarkerColor(ByVal Index As Integer) As Integer
        Get
            SeriesMarkerColor = sData(Index).MarkerLineColor
        End Get
        Set(ByVal Value As Integer)
            sData(Index).MarkerLineColor = Value
        End Set
    End Property
    Public Property SeriesMarkerFColor(ByVal Index As Integer) As Integer
        Get
            SeriesMarkerFColor = sData(Index).MarkerFillColor
        End Get
        Set(ByVal Value As Integer)
            sData(Index).MarkerFillColor = Value
        End Set
    End Property
    Public Property SeriesMarkerSize(ByVal Index As Integer) As String
        Get
            SeriesMarkerSize = sData(Index).MarkerSize
        End Get
        Set(ByVal Value As String)
            sData(Index).MarkerSize = Value
        End Set
    End Property
    ''' <summary>
    ''' MfMake is a class, so the form and the caller hold the same object. The preview's GroupApply
    ''' and ResizeGroup calls change that shared group.
    ''' </summary>
    Friend Property SeriesMarkerObject(ByVal Index As Integer) As MfMake
        Get
            SeriesMarkerObject = sMarker(Index)
        End Get
        Set(ByVal value As MfMake)
            sMarker(Index) = value
        End Set
    End Property
    ''' <summary>
    ''' Reading an index past the end returns 0 and does not grow the array. Writing grows it with
    ''' ReDim Preserve, so earlier counts survive. Example: after index 4 is set on a fresh form,
    ''' indexes 0 to 3 read 0.
    ''' </summary>
    Public Property LinePoint(ByVal Index As Integer) As Integer
        Get
            If Not bLinePointInit Then
                ReDim nLinePoints(0)
                bLinePointInit = True
            End If
            If Index <= UBound(nLinePoints) Then
                LinePoint = nLinePoints(Index)
            End If
        End Get
        Set(ByVal Value As Integer)
            If Not bLinePointInit Then
                ReDim nLinePoints(0)
                bLinePointInit = True
            End If
            If Index > UBound(nLinePoints) Then
                ReDim Preserve nLinePoints(Index)
            End If
            nLinePoints(Index) = Value
        End Set
    End Property
    ''' <summary>
    ''' Unlike LinePoint, the getter also grows the array to cover Index, so the bounds check that
    ''' follows passes for any non-negative Index. The setter ignores Index 0, which keeps series 0
    ''' at offset 0, as UpdateSeries also shows it.
    ''' </summary>
    Public Property XOffset(ByVal Index As Integer) As Single
        Get
            If Not bXOffsetInit Then
                ReDim vXOffset(0)
                bXOffsetInit = True
            End If
            If Index > UBound(vXOffset) Then
                'x ２回目以降、既存の vXOffset() と異なる長さの配列が現れるので、ReDim Preserve を使っている。
                ReDim Preserve vXOffset(Index)
            End If
            If Index <= UBound(vXOffset) Then
                XOffset = vXOffset(Index)
            End If
        End Get
        Set(ByVal Value As Single)
            If Not bXOffsetInit Then
                ReDim vXOffset(0)
                bXOffsetInit = True
            End If
            If Index > UBound(vXOffset) Then
                ReDim Preserve vXOffset(Index)
            End If
            If Index > 0 Then
                vXOffset(Index) = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Maps a marker code to the shape name used as FundType or passed to FuncMarker. Code 23 gives
    ''' "others", the user-defined marker. Any code outside 1 to 23 gives an empty string.
    ''' </summary>
    Function IndexToFundType(ByVal nIndex As Integer) As String
        Select Case nIndex
            Case 1
                IndexToFundType = "rect"
            Case 2
                IndexToFundType = "ellipse"
            Case 3
                IndexToFundType = "triup"
            Case 4
                IndexToFundType = "tridown"
            Case 5
                IndexToFundType = "trileft"
            Case 6
                IndexToFundType = "triright"
            Case 7
                IndexToFundType = "rhombus"
            Case 8
                IndexToFundType = "product"
            Case 9
                IndexToFundType = "cross"
            Case 10
                IndexToFundType = "dbl_ellipse"
            Case 11
                IndexToFundType = "ellipse_product"
            Case 12
                IndexToFundType = "ellipse_cross"
            Case 13
                IndexToFundType = "dbl_rect"
            Case 14
                IndexToFundType = "rect_product"
            Case 15
                IndexToFundType = "rect_cross"
            Case 16
                IndexToFundType = "rect_rhombus"
            Case 17
                IndexToFundType = "upenta"
            Case 18
                IndexToFundType = "dpenta"
            Case 19
                IndexToFundType = "lpenta"
            Case 20
                IndexToFundType = "rpenta"
            Case 21
                IndexToFundType = "vhexa"
            Case 22
                IndexToFundType = "hhexa"
            Case 23
                IndexToFundType = "others"
            Case Else
                IndexToFundType = ""
        End Select
    End Function
    ''' <summary>
    ''' Reverses IndexToFundType for the 23 names, so FundTypeToIndex(IndexToFundType(k)) = k for k
    ''' from 1 to 23. Unknown names give 0, which the rest of the form treats as no marker.
    ''' </summary>
    Function FundTypeToIndex(ByVal sFund As String) As Integer
        Select Case sFund
            Case "rect"
                FundTypeToIndex = 1
            Case "ellipse"
                FundTypeToIndex = 2
            Case "triup"
                FundTypeToIndex = 3
            Case "tridown"
                FundTypeToIndex = 4
            Case "trileft"
                FundTypeToIndex = 5
            Case "triright"
                FundTypeToIndex = 6
            Case "rhombus"
                FundTypeToIndex = 7
            Case "product"
                FundTypeToIndex = 8
            Case "cross"
                FundTypeToIndex = 9
            Case "dbl_ellipse"
                FundTypeToIndex = 10
            Case "ellipse_product"
                FundTypeToIndex = 11
            Case "ellipse_cross"
                FundTypeToIndex = 12
            Case "dbl_rect"
                FundTypeToIndex = 13
            Case "rect_product"
                FundTypeToIndex = 14
            Case "rect_cross"
                FundTypeToIndex = 15
            Case "rect_rhombus"
                FundTypeToIndex = 16
            Case "upenta"
                FundTypeToIndex = 17
            Case "dpenta"
                FundTypeToIndex = 18
            Case "lpenta"
                FundTypeToIndex = 19
            Case "rpenta"
                FundTypeToIndex = 20
            Case "vhexa"
                FundTypeToIndex = 21
            Case "hhexa"
                FundTypeToIndex = 22
            Case "others"
                FundTypeToIndex = 23
            Case Else
                FundTypeToIndex = 0
        End Select
    End Function
    ''' <summary>
    ''' Reads series 0 to 9 from the Visual Basic registry area under section LineEdit, using one
    ''' key per field with the series number appended, for example Width3. Because of On Error
    ''' Resume Next, a value that fails to convert leaves that field unchanged and the loop moves
    ''' on.
    ''' </summary>
    Public Sub LoadRegistry()
        On Error Resume Next
        Dim i As Integer
        Dim sSection As String = "LineEdit"

        For i = 0 To 9
            'Get Properties from Registry
            With sData(i)
                .LineWidth = GetSetting("メタファイル コンポーザ", sSection, "Width" & i, 1)
                .LineStyle = CInt2(GetSetting("メタファイル コンポーザ", sSection, "Style" & i, 0))
                ' QBColor(i Mod 16) gives each of the first ten series a different default palette
                ' colour.
                .LineColor = CInt2(GetSetting("メタファイル コンポーザ", sSection, "Color" & i, VB.QBColor(i Mod 16)))
                ' The default marker code equals the series index. Series 0 therefore starts with
                ' no marker, and series 1 to 9 start with built-in shapes 1 to 9.
                .Marker = CInt2(GetSetting("メタファイル コンポーザ", sSection, "Marker" & i, i))
                .MarkerLineWidth = GetSetting("メタファイル コンポーザ", sSection, "MWidth" & i, 1)
                .MarkerLineColor = CInt2(GetSetting("メタファイル コンポーザ", sSection, "MColor" & i, 0))
                .MarkerFillColor = CInt2(GetSetting("メタファイル コンポーザ", sSection, "FColor" & i, VB.QBColor(i Mod 16)))
                .MarkerSize = GetSetting("メタファイル コンポーザ", sSection, "Size" & i, 10)
                .ErrorBarSize = GetSetting("メタファイル コンポーザ", sSection, "EBSize" & i, 10)
                .ErrorBarLWidth = GetSetting("メタファイル コンポーザ", sSection, "EBLWidth" & i, 1)
                .ErrorBarLColor = CInt2(GetSetting("メタファイル コンポーザ", sSection, "EBLColor" & i, VB.QBColor(i Mod 16)))
            End With
        Next
    End Sub
    ''' <summary>
    ''' Writes the same ten series under the same keys that LoadRegistry reads, so a save followed
    ''' by a load restores those fields.
    ''' </summary>
    Public Sub SaveRegistry()
        On Error Resume Next
        Dim i As Integer
        Dim sSection As String = "LineEdit"

        For i = 0 To 9
            'Save Properties to Registry
            With sData(i)
                Call SaveSetting("メタファイル コンポーザ", sSection, "Width" & i, .LineWidth)
                Call SaveSetting("メタファイル コンポーザ", sSection, "Style" & i, CStr(.LineStyle))
                Call SaveSetting("メタファイル コンポーザ", sSection, "Color" & i, CStr(.LineColor))
                Call SaveSetting("メタファイル コンポーザ", sSection, "Marker" & i, .Marker)
                Call SaveSetting("メタファイル コンポーザ", sSection, "MWidth" & i, .MarkerLineWidth)
                Call SaveSetting("メタファイル コンポーザ", sSection, "MColor" & i, CStr(.MarkerLineColor))
                Call SaveSetting("メタファイル コンポーザ", sSection, "FColor" & i, CStr(.MarkerFillColor))
                Call SaveSetting("メタファイル コンポーザ", sSection, "Size" & i, .MarkerSize)
                Call SaveSetting("メタファイル コンポーザ", sSection, "EBSize" & i, CStr(.ErrorBarSize))
                Call SaveSetting("メタファイル コンポーザ", sSection, "EBLWidth" & i, .ErrorBarLWidth)
                Call SaveSetting("メタファイル コンポーザ", sSection, "EBLColor" & i, CStr(.ErrorBarLColor))
            End With
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds cmbSer with the labels 1 to n. n must not exceed 100, the size of sData, because
    ''' the handlers index sData by list position. Selecting index 0 raises
    ''' cmbSer_SelectedIndexChanged, which scrolls and refreshes the preview.
    ''' </summary>
    Public Sub SetMaxSeries(ByVal n As Integer)
        Dim i As Integer
        With cmbSer
            .Items.Clear()
            For i = 1 To n
                .Items.Add(CStr(i))
            Next
            .SelectedIndex = 0
        End With
        nMaxSer = n
        ' Reordering and copying need a neighbouring series, so these four buttons are enabled
        ' only when there is more than one series.
        If n > 1 Then
            cmdCopyDown.Enabled = True
            cmdMoveDown.Enabled = True
            cmdMoveUp.Enabled = True
            cmdReverse.Enabled = True
        Else
            cmdCopyDown.Enabled = False
            cmdMoveDown.Enabled = False
            cmdMoveUp.Enabled = False
            cmdReverse.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Copies the selected series' sData into the controls. Setting a control value raises its
    ''' change handler, which writes back into sData and, for imcMarker, calls UpdateSeries again.
    ''' The static bSkip flag makes such nested calls return at once. The Finally block clears the
    ''' flag even if a step throws.
    ''' </summary>
    Public Sub UpdateSeries()
        Static bSkip As Boolean
        Dim i As Integer
        Dim n As Integer
        Dim bMarker As Boolean
        Dim nStyle As Integer

        If Not bLoaded Then
            Exit Sub
        End If
        If bSkip Then
            Exit Sub
        End If
        bSkip = True
        Try
            i = cmbSer.SelectedIndex
            If i >= 0 Then
                With sData(i)
                    If .LineColor = -1 Then
                        'x imcStyleには、-1の値を持つボタンが存在しない。
                        '  仮に有効な値を表示しておいて、colLineColor.Transparent で、
                        '  無効であることを表現する。
                        imcStyle.SelectedIndex = 0
                        colLineColor.Transparent = True
                    Else
                        ' Finds the position whose item equals the stored style constant. If none
                        ' matches, the previous selection stays.
                        For n = 0 To imcStyle.Items.Count - 1
                            If CInt(imcStyle.Items(n)) = .LineStyle Then
                                imcStyle.SelectedIndex = n
                                Exit For
                            End If
                        Next n
                        colLineColor.Transparent = False
                        colLineColor.Color = .LineColor
                    End If
                    ' The value list matches the pitches written by cmbPitch_SelectedIndexChanged,
                    ' so a stored pitch maps back to its entry.
                    cmbPitch.SelectedIndex = ChooseRevSafe(3, .LinePitch, 0.7, 1, 1.5, 2, 3)
                    ' Shows the evaluated width cut to three decimals, so "1.23456" becomes 1.234.
                    ' The Text assignment raises cmbWidth_TextChanged, which stores the shortened
                    ' text back into LineWidth.
                    cmbWidth.Text = 0.001 * Int(1000.0# * Eval(.LineWidth).Real)
                    ' The marker code is used directly as the list position. This relies on the
                    ' item order set up in the constructor.
                    imcMarker.SelectedIndex = .Marker
                    ' The marker width, colour and size controls can be used only while a marker
                    ' is chosen.
                    bMarker = .Marker > 0
                    'x それぞれの Enabled は、ユーザーが操作する可能性のある場所でのみ設定している。
                    Call EnableControl(lblMKLWidth, bMarker)
                    Call EnableControl(cmbMarkerWidth, bMarker)
                    Call EnableControl(lblMKLColor, bMarker)
                    Call EnableControl(colMarkerLine, bMarker)
                    Call EnableControl(lblMKFColor, bMarker)
                    Call EnableControl(colMarkerFill, bMarker)
                    Call EnableControl(lblMKSize, bMarker)
                    Call EnableControl(cmbSize, bMarker)
                    ' Same three-decimal display as the line width. cmbMarkerWidth_TextChanged
                    ' then stores it back as MarkerLineWidth.
                    cmbMarkerWidth.Text = 0.001 * Int(1000.0# * Eval(.MarkerLineWidth).Real)
                    ' A -1 colour shows as a transparent button rather than as a colour value.
                    If .MarkerLineColor = -1 Then
                        colMarkerLine.Transparent = True
                    Else
                        colMarkerLine.Transparent = False
                        colMarkerLine.Color = .MarkerLineColor
                    End If
                    If .MarkerFillColor = -1 Then
                        colMarkerFill.Transparent = True
                    Else
                        colMarkerFill.Transparent = False
                        colMarkerFill.Color = .MarkerFillColor
                    End If
                    ' cmbSize is refreshed the same way. Its own change event, SpinTextChanged, is
                    ' what ChangeMarkerSize listens to.
                    cmbSize.Text = 0.001 * Int(1000.0# * Eval(.MarkerSize).Real)
                    ' The vertex count is shown only when its label is visible and a count was
                    ' stored for this series through LinePoint.
                    If lblNumPoints.Visible Then
                        If bLinePointInit Then
                            If i <= UBound(nLinePoints) Then
                                lblNumPoints.Text = "頂点の数: " & nLinePoints(i)
                            Else
                                lblNumPoints.Text = ""
                            End If
                        Else
                            lblNumPoints.Text = ""
                        End If
                    End If
                    ' Example: a style of 6 gives (6 And 3) = 2, so cmbErrorY shows entry 1. It
                    ' also gives (6 And 12) = 4, so cmbErrorX shows entry 4 / 4 - 1 = 0.
                    nStyle = .ErrorBarStyle
                    ' A style of 0, or a disabled error-bar group, greys every error-bar control
                    ' and hides both direction lists, so nothing in that area can be edited.
                    If nStyle = 0 Or Not GroupBox3.Enabled Then
                        lblErrorY.Text = "Y軸誤差: 未定"
                        EnableControl(lblErrorY, False)
                        cmbErrorY.Visible = False
                        lblErrorX.Text = "X軸誤差: 未定"
                        EnableControl(lblErrorX, False)
                        cmbErrorX.Visible = False
                        EnableControl(lblErrorLen, False)
                        EnableControl(cmbErrorLen, False)
                        EnableControl(lblEBLWidth, False)
                        EnableControl(cmbEBLWidth, False)
                        EnableControl(lblEBLColor, False)
                        EnableControl(colEBLColor, False)
                        EnableControl(chkRemoveErrorBar, False)
                    Else
                        'Y誤差
                        If (nStyle And 3) = 0 Then
                            lblErrorY.Text = "Y軸誤差: なし"
                            EnableControl(lblErrorY, False)
                            cmbErrorY.Visible = False
                        Else
                            lblErrorY.Text = "Y軸誤差:"
                            EnableControl(lblErrorY, True)
                            cmbErrorY.Visible = True
                            ' Y modes 1 to 3 map to entries 0 to 2: up, down, and up and down.
                            cmbErrorY.SelectedIndex = (nStyle And 3) - 1
                        End If
                        'X誤差
                        If (nStyle And 12) = 0 Then
                            lblErrorX.Text = "X軸誤差: なし"
                            EnableControl(lblErrorX, False)
                            cmbErrorX.Visible = False
                        Else
                            lblErrorX.Text = "X軸誤差:"
                            EnableControl(lblErrorX, True)
                            cmbErrorX.Visible = True
                            ' The X mode is stored times 4, so (nStyle And 12) values of 4, 8 or
                            ' 12 give entries 0, 1 or 2: left, right, and both.
                            cmbErrorX.SelectedIndex = CInt2((nStyle And 12) / 4 - 1)
                        End If
                        EnableControl(lblEBLWidth, True)
                        EnableControl(cmbEBLWidth, True)
                        ' The error-bar width is shown as stored, without the truncation used for
                        ' the other widths.
                        cmbEBLWidth.Text = .ErrorBarLWidth
                        EnableControl(lblEBLColor, True)
                        EnableControl(colEBLColor, True)
                        colEBLColor.Color = .ErrorBarLColor
                        EnableControl(lblErrorLen, True)
                        EnableControl(cmbErrorLen, True)
                        'x 0.23 -> 0.23"
                        '  0.23" -> 0.23" : TextChanged が呼ばれ -> 0.23
                        cmbErrorLen.Text = 0.001 * Int(1000 * .ErrorBarSize)
                        EnableControl(chkRemoveErrorBar, True)
                    End If
                    ' Ensures vXOffset has a slot for the selected series before it is read below.
                    If Not bXOffsetInit Then
                        ReDim vXOffset(0)
                        bXOffsetInit = True
                    End If
                    If i > UBound(vXOffset) Then
                        ReDim Preserve vXOffset(i)
                    End If
                    ' Series 0 is the reference for offsets. Its box is fixed at 0 and disabled,
                    ' which matches the XOffset setter ignoring index 0.
                    If i = 0 Then
                        lblXOffset.ForeColor = System.Drawing.SystemColors.GrayText
                        txtXOffset.Text = "0"
                        txtXOffset.Enabled = False
                    Else
                        lblXOffset.ForeColor = System.Drawing.SystemColors.ControlText
                        ' Shows the offset cut to three decimals. txtXOffset_TextChanged then
                        ' evaluates the text and stores it back.
                        txtXOffset.Text = 0.001 * Int(1000 * vXOffset(i))
                        txtXOffset.Enabled = True
                    End If
                End With
            End If
        Finally
            bSkip = False
        End Try
    End Sub

    ''' <summary>
    ''' Owner-draws each style entry from an image resource. The cases follow the order in which the
    ''' constructor added the items. An index outside 0 to 10 draws nothing.
    ''' </summary>
    Private Sub imcStyle_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles imcStyle.DrawItem
        Select Case e.Index
            Case 0
                Call DrawButtonImage(e, My.Resources.LS_SOLID, Color.White)
            Case 1
                Call DrawButtonImage(e, My.Resources.LS_DASH, Color.White)
            Case 2
                Call DrawButtonImage(e, My.Resources.LS_DOT, Color.White)
            Case 3
                Call DrawButtonImage(e, My.Resources.LS_DASHDOT, Color.White)
            Case 4
                Call DrawButtonImage(e, My.Resources.LS_DASHDOTDOT, Color.White)
            Case 5
                Call DrawButtonImage(e, My.Resources.LS_CIRCLE, Color.White)
            Case 6
                Call DrawButtonImage(e, My.Resources.LS_BOX, Color.White)
            Case 7
                Call DrawButtonImage(e, My.Resources.LS_TRIANGLE, Color.White)
            Case 8
                Call DrawButtonImage(e, My.Resources.LS_RHOMBUS, Color.White)
            Case 9
                Call DrawButtonImage(e, My.Resources.LS_CROSS, Color.White)
            Case 10
                Call DrawButtonImage(e, My.Resources.LS_PLUS, Color.White)
        End Select
    End Sub

    ''' <summary>
    ''' SelectedItem is a LineStyleConstants value and is stored directly as the series' style.
    ''' </summary>
    Private Sub imcStyle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles imcStyle.SelectedIndexChanged
        Dim i As Integer
        i = cmbSer.SelectedIndex
        If i >= 0 Then
            sData(i).LineStyle = imcStyle.SelectedItem
        End If
        PictureBox1.Refresh()
    End Sub

    ''' <summary>
    ''' A trailing asterisk applies the width to every listed series: "2*" stores "2" in all of
    ''' them. Without it, only the selected series changes. The text is stored without being
    ''' evaluated.
    ''' </summary>
    Private Sub ChangeLineWidth()
        Dim i As Integer
        Dim sSetting As String

        sSetting = cmbWidth.Text
        If VB.Right(sSetting, 1) = "*" Then
            sSetting = VB.Left(sSetting, VB.Len(sSetting) - 1)
            For i = 0 To cmbSer.Items.Count - 1
                sData(i).LineWidth = sSetting
            Next
        Else
            i = cmbSer.SelectedIndex
            If i >= 0 Then
                sData(i).LineWidth = sSetting
            End If
        End If
        PictureBox1.Refresh()
    End Sub

    ''' <summary>
    ''' Uses the same asterisk rule as ChangeLineWidth, applied to MarkerLineWidth.
    ''' </summary>
    Private Sub ChangeMarkerLineWidth()
        Dim i As Integer
        Dim sSetting As String

        sSetting = cmbMarkerWidth.Text

        If VB.Right(sSetting, 1) = "*" Then
            sSetting = VB.Left(sSetting, VB.Len(sSetting) - 1)
            For i = 0 To cmbSer.Items.Count - 1
                sData(i).MarkerLineWidth = sSetting
            Next
        Else
            i = cmbSer.SelectedIndex
            If i >= 0 Then
                sData(i).MarkerLineWidth = sSetting
            End If
        End If
        PictureBox1.Refresh()
    End Sub

    ''' <summary>
    ''' A transparent button is stored as -1. The preview and CopyStyle treat that value as an
    ''' invisible line.
    ''' </summary>
    Private Sub colLineColor_ColorChanged() Handles colLineColor.ColorChanged
        Dim i As Integer
        'x colLineColor は、色を指定できるカラーボタン
        '  ただし colLineColor.Transparent を true にすると、同様に無効色になる。
        i = cmbSer.SelectedIndex
        If i >= 0 Then
            If colLineColor.Transparent Then
                sData(i).LineColor = -1
            Else
                sData(i).LineColor = colLineColor.Color
            End If
            PictureBox1.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Turns the list position into the stored pitch. Any other position, such as -1 after the list
    ''' is cleared, falls back to 2.
    ''' </summary>
    Private Sub cmbPitch_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPitch.SelectedIndexChanged
        Dim i As Integer
        i = cmbSer.SelectedIndex
        If i >= 0 Then
            Select Case cmbPitch.SelectedIndex
                Case 0
                    sData(i).LinePitch = 0.7
                Case 1
                    sData(i).LinePitch = 1
                Case 2
                    sData(i).LinePitch = 1.5
                Case 3
                    sData(i).LinePitch = 2
                Case 4
                    sData(i).LinePitch = 3
                Case Else
                    sData(i).LinePitch = 2
            End Select
            PictureBox1.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Marker entries are drawn by the shared DrawButtonImageForMarker routine, given the event
    ''' data and the list itself.
    ''' </summary>
    Private Sub imcMarker_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles imcMarker.DrawItem
        Call DrawButtonImageForMarker(e, sender, 0)
    End Sub

    ''' <summary>
    ''' Stores the chosen marker code, with two adjustments. Switching from no marker to a shape
    ''' while the size evaluates to 0 puts 8 in the size box. Choosing the last entry with no
    ''' user-defined marker in sMarker reverts the code to 0; the warning appears only while the
    ''' form is visible. UpdateSeries then resynchronises the controls, which moves the list back to
    ''' entry 0 after a revert.
    ''' </summary>
    Private Sub imcMarker_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles imcMarker.SelectedIndexChanged
        Dim i As Integer

        i = cmbSer.SelectedIndex
        If i >= 0 Then
            If sData(i).Marker = 0 And imcMarker.SelectedIndex > 0 Then
                If Eval(sData(i).MarkerSize).Real = 0 Then
                    cmbSize.Text = "8"
                End If
            End If
            sData(i).Marker = imcMarker.SelectedIndex
            If imcMarker.SelectedIndex = (imcMarker.Items.Count - 1) Then
                If sMarker(i) Is Nothing Then
                    If Me.Visible Then
                        Call GMsgBox("その他のマーカーは設定されていません。", MsgBoxStyle.OkOnly, "", Nothing, 0)
                    End If
                    sData(i).Marker = 0
                End If
            End If
            UpdateSeries()
            PictureBox1.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Runs when the line colour button loads. It stores cmbMarkerWidth's text as the marker line
    ''' width, using the asterisk rule.
    ''' </summary>
    Private Sub colLineColor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles colLineColor.Load
        On Error Resume Next
        Dim i As Integer
        Dim sSetting As String

        ' The first time the form is shown, the colour button loads before the form does, while
        ' cmbMarkerWidth still holds its default text and not the series' width.
        If Not bLoaded Then Exit Sub
        sSetting = cmbMarkerWidth.Text

        If VB.Right(sSetting, 1) = "*" Then
            sSetting = VB.Left(sSetting, VB.Len(sSetting) - 1)
            For i = 0 To cmbSer.Items.Count - 1
                sData(i).MarkerLineWidth = sSetting
            Next
        Else
            i = cmbSer.SelectedIndex
            If i >= 0 Then
                sData(i).MarkerLineWidth = sSetting
            End If
        End If
        PictureBox1.Refresh()
    End Sub

    ''' <summary>
    ''' -1 is the transparent value read by PicReflesh, CopyStyle and CreateMarker.
    ''' </summary>
    Private Sub colMarkerLine_ColorChanged() Handles colMarkerLine.ColorChanged
        Dim i As Integer
        'x colMarkerLine は一色選択用のカラーピッカー。
        '  同時に透明色にすることも可能である。
        i = cmbSer.SelectedIndex
        If i >= 0 Then
            If colMarkerLine.Transparent Then
                sData(i).MarkerLineColor = -1
            Else
                sData(i).MarkerLineColor = colMarkerLine.Color
            End If
            PictureBox1.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' As with the marker line, -1 makes PicReflesh, CopyStyle and CreateMarker use a transparent
    ''' fill.
    ''' </summary>
    Private Sub colMarkerFill_ColorChanged() Handles colMarkerFill.ColorChanged
        Dim i As Integer
        'x colMarkerFill は一色選択用のカラーピッカー。
        '  同時に透明色にすることも可能である。
        i = cmbSer.SelectedIndex
        If i >= 0 Then
            If colMarkerFill.Transparent Then
                sData(i).MarkerFillColor = -1
            Else
                sData(i).MarkerFillColor = colMarkerFill.Color
            End If
            PictureBox1.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Applies the asterisk rule to MarkerSize and is called from cmbSize's SpinTextChanged. On
    ''' Error Resume Next lets a failing step be skipped rather than interrupt typing.
    ''' </summary>
    Private Sub ChangeMarkerSize()
        On Error Resume Next
        Dim i As Integer
        Dim sSetting As String

        sSetting = cmbSize.Text

        If VB.Right(sSetting, 1) = "*" Then
            sSetting = VB.Left(sSetting, VB.Len(sSetting) - 1)
            For i = 0 To cmbSer.Items.Count - 1
                sData(i).MarkerSize = sSetting
            Next
        Else
            i = cmbSer.SelectedIndex
            If i >= 0 Then
                sData(i).MarkerSize = sSetting
            End If
        End If
        PictureBox1.Refresh()
    End Sub

    Private Sub cmbWidth_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbWidth.TextChanged
        Call ChangeLineWidth()
    End Sub

    ''' <summary>
    ''' Rewrites only the Y bits and keeps the X bits. With style 9 (Y 1, X 2) and entry 2 chosen,
    ''' the result is 8 + 3 = 11. When the list is disabled, the Y bits are cleared instead.
    ''' </summary>
    Private Sub cmbErrorY_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbErrorY.SelectedIndexChanged
        Dim i, j As Integer
        i = cmbSer.SelectedIndex
        j = cmbErrorY.SelectedIndex
        If i >= 0 Then
            If cmbErrorY.Enabled Then
                sData(i).ErrorBarStyle = (sData(i).ErrorBarStyle And 12) + (j + 1)
            Else
                sData(i).ErrorBarStyle = (sData(i).ErrorBarStyle And 12)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The X counterpart keeps the Y bits. With style 9 and entry 0 chosen, the result is 1 + 4 * 1
    ''' = 5.
    ''' </summary>
    Private Sub cmbErrorX_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbErrorX.SelectedIndexChanged
        Dim i, j As Integer
        i = cmbSer.SelectedIndex
        j = cmbErrorX.SelectedIndex
        If i >= 0 Then
            If cmbErrorX.Enabled Then
                sData(i).ErrorBarStyle = (sData(i).ErrorBarStyle And 3) + 4 * (j + 1)
            Else
                sData(i).ErrorBarStyle = (sData(i).ErrorBarStyle And 3)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike the width fields, the error-bar length is evaluated before it is stored, because
    ''' ErrorBarSize is a Single. An exception from the evaluation is ignored, and values already
    ''' assigned stay as they are.
    ''' </summary>
    Private Sub ChangeErrorLen()
        Try
            Dim i As Integer
            Dim sSetting As String

            sSetting = cmbErrorLen.Text

            If VB.Right(sSetting, 1) = "*" Then
                sSetting = VB.Left(sSetting, VB.Len(sSetting) - 1)
                For i = 0 To cmbSer.Items.Count - 1
                    sData(i).ErrorBarSize = Eval(sSetting).Real
                Next
            Else
                i = cmbSer.SelectedIndex
                If i >= 0 Then
                    sData(i).ErrorBarSize = Eval(sSetting).Real
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Stores the error-bar line width text using the asterisk rule. Exceptions are ignored.
    ''' </summary>
    Private Sub ChangeErrorLWidth()
        'x cmbEBLWidth.TextChanged から呼ばれている。
        Try
            Dim i As Integer
            Dim sSetting As String

            sSetting = cmbEBLWidth.Text

            If VB.Right(sSetting, 1) = "*" Then
                sSetting = VB.Left(sSetting, VB.Len(sSetting) - 1)
                For i = 0 To cmbSer.Items.Count - 1
                    sData(i).ErrorBarLWidth = sSetting
                Next
            Else
                i = cmbSer.SelectedIndex
                If i >= 0 Then
                    sData(i).ErrorBarLWidth = sSetting
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Offsets are stored as evaluated numbers. The asterisk form starts at series 1, so series 0
    ''' keeps offset 0. Errors are skipped by On Error Resume Next.
    ''' </summary>
    Private Sub txtXOffset_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtXOffset.TextChanged
        On Error Resume Next
        Dim i As Integer
        Dim sSetting As String
        sSetting = CType(txtXOffset, TextBox).Text

        If VB.Right(sSetting, 1) = "*" Then
            sSetting = VB.Left(sSetting, VB.Len(sSetting) - 1)
            For i = 1 To cmbSer.Items.Count - 1
                vXOffset(i) = Eval(sSetting).Real
            Next
        Else
            i = cmbSer.SelectedIndex
            If i > 0 Then
                vXOffset(i) = Eval(sSetting).Real
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns a click into a series number. The preview shows between 10 and 20 equal rows, shifted
    ''' by the scroll position. Example: 30 series, height 400, scroll value 5 and a click at y =
    ''' 130 give Int(20 * 130 / 400) = 6, so series 11 is selected. The result is clamped to 0 to
    ''' nMaxSer - 1, so a click on an empty row picks the last series.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Dim i As Integer
        Dim x, y As Single
        Dim m, n As Integer
        x = e.X
        y = e.Y
        i = nMaxSer
        If i < 10 Then
            i = 10
        End If
        n = i
        If n > 20 Then
            n = 20
        End If
        m = 0
        If VScrollBar1.Enabled Then
            m = VScrollBar1.Value
        End If
        i = m + CInt2(Int(n * y / PictureBox1.ClientRectangle.Height))
        If i < 0 Then
            i = 0
        End If
        If i >= nMaxSer Then
            i = nMaxSer - 1
        End If
        cmbSer.SelectedIndex = i
    End Sub
    ''' <summary>
    ''' Scales the group so that its width becomes w, keeping its aspect ratio and its minimum
    ''' corner. Example: a 20 by 10 group with w = 8 becomes 8 by 4. A w of 0 leaves the group
    ''' untouched.
    ''' </summary>
    Private Sub ResizeGroup(ByVal mm As MfMake, ByVal w As Single)
        If w = 0 Then
            Exit Sub
        End If
        With mm
            Dim b As Boolean = False
            Dim SizeX As Single = .SizeX()
            Dim SizeY As Single = .SizeY()
            Dim MinX As Single = .MinX
            Dim MaxX As Single = .MaxX
            Dim MinY As Single = .MinY
            Dim MaxY As Single = .MaxY
            .StretchGroup(MinX, MaxX, MinY, MaxY, MinX, MinX + w, MinY, MinY + SizeY * w / SizeX, b)
        End With
    End Sub
    Private Overloads Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        PicReflesh(e.Graphics)
    End Sub
    ''' <summary>
    ''' Redraws the preview. Each series gets one row with its number, a five-point line in its
    ''' style and, where one is set, its marker. Each row is drawn through MfMake.Render on a device
    ''' context. The context is taken after the row's text is drawn and released before the next
    ''' row, since Graphics drawing calls cannot run while it is held. On Error Resume Next lets a
    ''' failing row be skipped.
    ''' </summary>
    Private Sub PicReflesh(ByVal g As Graphics)
        On Error Resume Next

        Dim i As Integer
        Dim k As Integer
        Dim d As Single
        Dim n, nCntVisible, nTopSer As Integer
        Dim mmT, mmF As MfMake
        Dim pp1(,) As Single
        Dim fInfo() As Byte
        Dim si As Integer
        Dim sizeText As SizeF
        Dim nLDC As Integer

        ' At least 10 rows are laid out, and scrolling starts above 20 series. For example, 35
        ' series give Maximum = 15 with a large change of 1, while 50 series give Maximum = 30
        ' with a large change of 10.
        n = nMaxSer
        If n < 10 Then
            n = 10
        End If
        If n <= 20 Then
            VScrollBar1.Enabled = False
        Else
            VScrollBar1.Enabled = True
            VScrollBar1.Minimum = 0
            VScrollBar1.Maximum = n - 20
            VScrollBar1.SmallChange = 1
            If n - 20 > 20 Then
                VScrollBar1.LargeChange = 10
            Else
                VScrollBar1.LargeChange = 1
            End If
        End If
        nCntVisible = n
        If n > 20 Then
            nCntVisible = 20
        End If
        ' The scroll value is the series shown in the top row; MouseDown and
        ' cmbSer_SelectedIndexChanged use the same mapping.
        nTopSer = VScrollBar1.Value

        ' Lines run from x = 35 to 35 + nWidth. This leaves room for the series number on the left
        ' and 15 pixels on the right.
        Dim nWidth As Integer = PictureBox1.ClientSize.Width - 50
        Dim nHeight As Integer = PictureBox1.ClientSize.Height
        ' These shared render settings are reset before any Render call in the loop below.
        pubRenderMetafile = False
        pubRenderScaling = 1.0#
        With g
            .Clear(PictureBox1.BackColor)
            .SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            Dim sText As String
            For i = 0 To (nMaxSer - 1) Step 1
                ' The selected series' number is shown in brackets.
                If i = cmbSer.SelectedIndex Then
                    sText = "[" & (i + 1) & "]"
                Else
                    sText = " " & (i + 1) & " "
                End If
                sizeText = .MeasureString(sText, lblFont.Font)
                Using sf As New StringFormat
                    sf.Alignment = StringAlignment.Far
                    sf.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
                    ' Each row is Int(nHeight / nCntVisible) high, and the number is centred on
                    ' the row's middle. For example, height 400 with 20 rows and scroll 0 puts
                    ' series 3 at y = 70. Rows outside the scroll window get coordinates outside
                    ' the box and do not show.
                    .DrawString(sText, lblFont.Font, Brushes.Black, 28,
                        ((i - nTopSer) + 0.5) * Int(nHeight / nCntVisible) - (sizeText.Height / 2), sf)
                End Using
                ' The handle is passed as an Integer to Render. It must be released before the
                ' next DrawString.
                nLDC = .GetHdc().ToInt32()
                mmT = New MfMake
                With mmT
                    .FigType = FigTypeConstants.FIG_LINE
                    ' A -1 line colour becomes an invisible line, so the marker still shows on its
                    ' own.
                    If sData(i).LineColor = -1 Then
                        .LineStyle = LineStyleConstants.Invisible
                    Else
                        .LineStyle = sData(i).LineStyle
                        .LineColor = sData(i).LineColor
                    End If
                    .LineWidth = Eval(sData(i).LineWidth).Real
                    .LinePitch = sData(i).LinePitch
                    ' Points are spaced nWidth / 4 apart, so k = 4 lands on the right end at 35 +
                    ' nWidth.
                    For k = 0 To 4
                        'x 5個のポイントを追加する。
                        Call .AddData(35 + nWidth / 4 * k, (i - nTopSer + 0.5) * Int(nHeight / nCntVisible))
                    Next
                    Call .CalcPoints(False)

                    'x マーカーの追加
                    If sData(i).Marker <> 0 Then
                        mmF = New MfMake()
                        'x sData(i).Marker の定義は
                        '  1:矩形 2:楕円 etc.
                        Dim vMarkerName As String = IndexToFundType(sData(i).Marker)
                        ' The user-defined marker is styled in place, because GroupApply and
                        ' ResizeGroup change sMarker(i) itself. A copy made by CopyGroup becomes
                        ' the line's child.
                        If vMarkerName = "others" Then
                            'その他のマーカーを設定していない場合は、マーカーなしとする。
                            If Not sMarker(i) Is Nothing Then
                                With sMarker(i)
                                    If sData(i).MarkerLineColor = -1 Then
                                        Call .GroupApply("LineStyle", LineStyleConstants.Invisible)
                                    Else
                                        Call .GroupApply("LineStyle", LineStyleConstants.Solid)
                                        Call .GroupApply("LineColor", sData(i).MarkerLineColor)
                                    End If
                                    If sData(i).MarkerFillColor = -1 Then
                                        Call .GroupApply("FillStyle", FillStyleConstants.FSTransparent)
                                    Else
                                        Call .GroupApply("FillStyle", FillStyleConstants.FSSolid)
                                        Call .GroupApply("FillColor", sData(i).MarkerFillColor)
                                    End If
                                    Call .GroupApply("LineWidth", Eval(sData(i).MarkerLineWidth).Real)
                                End With
                                ' The evaluated marker size becomes the group's width, with its
                                ' height scaled to match.
                                Call ResizeGroup(sMarker(i), Eval(sData(i).MarkerSize).Real)
                                'ユーザー設定のマーカーデータを mmF にコピーする。
                                Call sMarker(i).CopyGroup(mmF)
                                Call .Children.Add(mmF, Nothing, Nothing, Nothing)
                            End If
                        Else
                            With mmF
                                ' The marker's box spans -d to d around the origin, so a size of
                                ' 10 gives -5 to 5.
                                d = 0.5 * Eval(sData(i).MarkerSize).Real
                                Call .SetDiagonal(-d, -d, d, d, False)
                                ' When FuncMarker returns False, the marker is built as a
                                ' fundamental figure with the same shape name and equal x and y
                                ' scaling.
                                If .FuncMarker(vMarkerName, True) = False Then
                                    .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                                    .FundType = vMarkerName
                                    .Isotropic = True
                                    Call .CalcPoints(False)
                                End If
                                If sData(i).MarkerLineColor = -1 Then
                                    .LineStyle = LineStyleConstants.Invisible
                                Else
                                    .LineStyle = LineStyleConstants.Solid
                                    .LineColor = sData(i).MarkerLineColor
                                End If
                                If sData(i).MarkerFillColor = -1 Then
                                    .FillStyle = FillStyleConstants.FSTransparent
                                Else
                                    .FillStyle = FillStyleConstants.FSSolid
                                    .FillColor = sData(i).MarkerFillColor
                                End If
                                .LineWidth = Eval(sData(i).MarkerLineWidth).Real
                                .IsLineMarker = True
                            End With
                            Call .Children.Add(mmF, Nothing, Nothing, Nothing)
                        End If
                    End If
                    ' Render draws the line and its marker children onto the device context taken
                    ' above.
                    Call .Render(nLDC, pp1, fInfo, si, False)
                End With
                .ReleaseHdc()
            Next i
        End With
    End Sub
    ''' <summary>
    ''' Keeps the selection inside the 20-row window. If the selection is above the top row, the
    ''' window starts at it. If it is 20 or more rows below, the window moves so it becomes the last
    ''' row. Example: scroll 0 and selection 25 give value 6, showing rows 6 to 25.
    ''' </summary>
    Private Sub cmbSer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSer.SelectedIndexChanged
        Dim i, j As Integer

        i = cmbSer.SelectedIndex
        If i >= 0 Then
            If VScrollBar1.Enabled Then
                j = i - VScrollBar1.Value
                If j < 0 Then
                    VScrollBar1.Value = i
                ElseIf j >= 20 Then
                    i = i - 19
                    If i < 0 Then
                        i = 0
                    End If
                    VScrollBar1.Value = i
                End If
            End If
            UpdateSeries()
            PictureBox1.Refresh()
        End If
    End Sub

    Private Sub cmbMarkerWidth_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMarkerWidth.TextChanged
        ChangeMarkerLineWidth()
    End Sub

    ''' <summary>
    ''' Swaps the whole TypeSeries entries of the selected series and the one above it. sMarker,
    ''' vXOffset and nLinePoints stay at their indexes. Changing the selection runs
    ''' cmbSer_SelectedIndexChanged, which refreshes the controls and the preview.
    ''' </summary>
    Private Sub cmdMoveUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMoveUp.Click
        Dim i, j As Integer
        Dim sSeries As TypeSeries

        i = cmbSer.SelectedIndex
        'i := 1..
        If i > 0 Then
            j = i - 1
            sSeries = sData(j)
            sData(j) = sData(i)
            sData(i) = sSeries
            cmbSer.SelectedIndex = j
        End If

    End Sub

    ''' <summary>
    ''' Performs the same swap with the series below. The last series cannot move down.
    ''' </summary>
    Private Sub cmdMoveDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMoveDown.Click
        Dim i, j As Integer
        Dim sSeries As TypeSeries

        i = cmbSer.SelectedIndex
        'i := 0..
        If i < cmbSer.Items.Count - 1 Then
            j = i + 1
            sSeries = sData(j)
            sData(j) = sData(i)
            sData(i) = sSeries
            cmbSer.SelectedIndex = j
        End If

    End Sub

    ''' <summary>
    ''' Overwrites the next series with the selected one's style and selects it, so repeated clicks
    ''' fill downward.
    ''' </summary>
    Private Sub cmdCopyDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCopyDown.Click
        Dim i, j As Integer

        i = cmbSer.SelectedIndex
        If i < cmbSer.Items.Count - 1 Then
            j = i + 1
            sData(j) = sData(i)
            cmbSer.SelectedIndex = j
        End If

    End Sub

    ''' <summary>
    ''' Reverses the styles of all listed series through a temporary copy, so A, B, C becomes C, B,
    ''' A. Assigning in place would overwrite entries that have not yet moved.
    ''' </summary>
    Private Sub cmdReverse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdReverse.Click
        Dim i, n As Integer
        Dim sSeries() As TypeSeries

        n = cmbSer.Items.Count - 1
        ReDim sSeries(n)
        For i = 0 To n
            sSeries(i) = sData(i)
        Next
        For i = 0 To n
            sData(i) = sSeries(n - i)
        Next
        UpdateSeries()
    End Sub

    Private Sub cmdCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCopy.Click
        Call CopyStyle()
    End Sub

    ''' <summary>
    ''' Puts all 100 series on the clipboard as figures and closes the dialog with OK. The
    ''' collection starts with a text figure marked COPYSTYLE in both caption and comment. It then
    ''' holds exactly three figures per series: line, marker and error bar. Series i therefore sits
    ''' at positions 2 + 3i, 3 + 3i and 4 + 3i, which cmdPaste relies on.
    ''' </summary>
    Private Sub CopyStyle()
        Static bMsgStyle As Boolean

        ' A new collection replaces the shared ClipCollection before it is filled.
        ClipCollection = New MfPageObj
        Dim i As Integer
        Dim mSize As Single
        Dim mmT As MfMake = New MfMake

        Call ClipCollection.Add(mmT, Nothing, Nothing, Nothing)
        With mmT
            ' Each figure's ID is its position in the collection at the time it is added.
            .ID = ClipCollection.Count
            .FigType = FigTypeConstants.FIG_FUNDAMENTAL
            .FundType = "string"
            .Caption = "COPYSTYLE"
            .CommentStr = "COPYSTYLE"
            Call .SetDiagonal(20, 20, 120, 40, False)
            Call .CalcPoints(False)
        End With

        Dim mmM As MfMake
        For i = 0 To UBound(sData)
            'x 直線
            mmT = New MfMake
            Call ClipCollection.Add(mmT, Nothing, Nothing, Nothing)
            With mmT
                .ID = ClipCollection.Count
                .FigType = FigTypeConstants.FIG_LINE
                ' Each series' sample sits 20 units below the previous one, so series 2 is at y =
                ' 90.
                Call .AddData(20, 50 + 20 * i)
                Call .AddData(120, 50 + 20 * i)
                If sData(i).LineColor = -1 Then
                    .LineStyle = LineStyleConstants.Invisible
                    .LineColor = 0
                Else
                    .LineStyle = sData(i).LineStyle
                    .LineColor = sData(i).LineColor
                End If
                ' The width text is converted with CSng here, unlike the Eval(...).Real conversion
                ' used in the preview.
                .LineWidth = CSng(sData(i).LineWidth)
                .LinePitch = sData(i).LinePitch
                Call .CalcPoints(False)
            End With

            'x マーカー
            mmM = New MfMake
            Call ClipCollection.Add(mmM, Nothing, Nothing, Nothing)
            With mmM
                .ID = ClipCollection.Count
                .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                mSize = CType(sData(i).MarkerSize, Single)
                If sData(i).MarkerLineColor = -1 Then
                    .LineStyle = LineStyleConstants.Invisible
                    .LineColor = 0
                Else
                    .LineStyle = LineStyleConstants.Solid
                    .LineColor = sData(i).MarkerLineColor
                End If
                If sData(i).MarkerFillColor = -1 Then
                    .FillStyle = FillStyleConstants.FSTransparent
                    .FillColor = 0
                Else
                    .FillStyle = FillStyleConstants.FSSolid
                    .FillColor = sData(i).MarkerFillColor
                End If
                ' A series without a marker still gets an invisible ellipse. This keeps three
                ' figures per series, and paste reads code 0 back from Invisible.
                If sData(i).Marker = 0 Then
                    'マーカーなしの場合は、代わりに楕円を入れておく。
                    .FundType = "ellipse"
                    .Invisible = True
                    Call .SetDiagonal(140, 50 + 20 * i, 140 + mSize, 50 + 20 * i + mSize, False)
                Else
                    If .FuncMarker(IndexToFundType(sData(i).Marker), True) = False Then
                        .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                        .FundType = IndexToFundType(sData(i).Marker)
                    End If
                    ' Sized markers become children of the line, so their box starts at the origin
                    ' rather than at a page position.
                    Call .SetDiagonal(0, 0, mSize, mSize, False)
                    .IsLineMarker = True
                    'x mmM を mmT の子オブジェクトにしている。
                    Call mmT.Children.Add(mmM, Nothing, Nothing, Nothing)
                    .MfParent = mmT
                End If
                Call .CalcPoints(False)
            End With

            'x エラーバー
            mmT = New MfMake
            Call ClipCollection.Add(mmT, Nothing, Nothing, Nothing)
            With mmT
                .ID = ClipCollection.Count
                .FigType = FigTypeConstants.FIG_LINE
                .LineStyle = LineStyleConstants.Solid
                .LineColor = sData(i).ErrorBarLColor
                .LineWidth = sData(i).ErrorBarLWidth
                ' The error-bar sample is a short vertical line with arrows at both ends. Its
                ' arrow length carries ErrorBarSize, and paste reads that back from ArrowLength.
                .ArrowLength = sData(i).ErrorBarSize
                .ArrowStyle = MfMake.ArrowStyleConstants.ARROW_BOTH
                Call .AddData(20, 50 + 20 * i - 5)
                Call .AddData(20, 50 + 20 * i + 5)
                Call .CalcPoints(False)
            End With

        Next

        Call ClipboardSetLink(frmMain, LinkInfo)

        CopyFromNowhere = False
        cmdOK.Focus()
        ' Lets pending window messages, such as the focus move to OK, be handled before the
        ' message box opens.
        System.Windows.Forms.Application.DoEvents()
        ' The static bMsgStyle keeps the state of the box ticked in frmMsgBox. Once it is ticked,
        ' the explanation does not appear again during the session.
        If Not bMsgStyle Then
            frmMsgBox.SetFeedback()
            Call GMsgBox("系列のスタイルをクリップボードにコピーしました。<BR>コピーしたスタイルは、次の方法で他の直線グループに貼り付けることができます。<BR 2>①グループ化した直線オブジェクトを選択してから、そのまま<Blue>[編集]→[貼り付け]</Col>を実行する。<BR 2>②グループ化した直線オブジェクトをダブルクリックして<blue>[スタイルの設定]</Col>ダイアログを開いてから、スタイルの<Blue>[貼り付け]</Col>ボタンをクリックする。", MsgBoxStyle.Information, "", Nothing, 0)
            bMsgStyle = frmMsgBox.Checked()
        End If

        ' Copying also saves the first ten series to the registry and records a snapshot before
        ' the dialog result is set.
        SaveRegistry()
        Call Push()
        DialogResult = System.Windows.Forms.DialogResult.OK

    End Sub
    ''' <summary>
    ''' Records sData as a new snapshot only if it differs from the current one. The first call
    ''' fills column 0. Later calls compare the line and marker fields of all 100 series with column
    ''' iPush, and the loop exits at the first difference. The ring grows to ten columns and then
    ''' reuses slots: with nPush = 10 and iPush = 9, the next snapshot goes to column 0.
    ''' </summary>
    Private Sub Push()
        Dim i As Integer
        If nPush = 0 Then
            For i = 0 To 99
                sPush(i, 0) = sData(i)
            Next
            iPush = 0
            nPush = 1
        Else
            For i = 0 To 99
                With sPush(i, iPush)
                    If .LineWidth <> sData(i).LineWidth _
                        OrElse .LineColor <> sData(i).LineColor _
                        OrElse .LineStyle <> sData(i).LineStyle _
                        OrElse .LinePitch <> sData(i).LinePitch _
                        OrElse .Marker <> sData(i).Marker _
                        OrElse .MarkerLineWidth <> sData(i).MarkerLineWidth _
                        OrElse .MarkerLineColor <> sData(i).MarkerLineColor _
                        OrElse .MarkerFillColor <> sData(i).MarkerFillColor _
                        OrElse .MarkerSize <> sData(i).MarkerSize Then
                        Exit For
                    End If
                End With
            Next
            ' The loop ends with i = 100 only when no series differed, so i <= 99 means a change
            ' was found.
            If i <= 99 Then
                If nPush < 10 Then
                    nPush = nPush + 1
                End If
                ' While the ring is growing, this usually moves to the newly added column: with
                ' nPush going from 3 to 4 and iPush at 2, it becomes 3.
                iPush = (iPush + 1) Mod nPush
                For i = 0 To 99
                    sPush(i, iPush) = sData(i)
                Next
            End If
        End If
        ' Both step buttons become usable once at least one snapshot exists.
        cmdPop_0.Enabled = True
        cmdPop_1.Enabled = True
    End Sub

    ''' <summary>
    ''' Reads styles back from the clipboard collection built by CopyStyle. It first checks that the
    ''' link data holds and that item 1 carries the COPYSTYLE mark in both fields. Series are filled
    ''' in order until the collection runs short. On Error Resume Next skips fields that cannot be
    ''' read.
    ''' </summary>
    Private Sub cmdPaste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPaste.Click
        On Error Resume Next
        Dim i As Integer
        Dim mmT As MfMake

        If Not frmMain.CheckLinkData Then
            Exit Sub
        End If
        If ClipCollection.Count = 0 Then
            Call GMsgBox("クリップボードが空です。", MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub
        End If
        mmT = ClipCollection(1)
        If mmT.Caption <> "COPYSTYLE" Or mmT.CommentStr <> "COPYSTYLE" Then
            Call GMsgBox("クリップボードが系列スタイルを含んでいません。", MsgBoxStyle.Information, "", Nothing, 0)
            Exit Sub
        End If

        For i = 0 To UBound(sData)
            ' Series i needs its line figure at position 2 + 3i. When the collection is shorter,
            ' series from i on keep their current style.
            If ClipCollection.Count < 2 + 3 * i Then
                Exit For
            End If
            'x 直線
            mmT = ClipCollection(2 + 3 * i)
            With mmT
                ' An invisible line maps back to the -1 colour, with the style reset to 0.
                If .LineStyle = LineStyleConstants.Invisible Then
                    sData(i).LineStyle = 0
                    sData(i).LineColor = -1
                Else
                    sData(i).LineStyle = .LineStyle
                    sData(i).LineColor = .LineColor
                End If
                sData(i).LineWidth = .LineWidth
                sData(i).LinePitch = CSng(.LinePitch)
            End With
            'x マーカー
            mmT = ClipCollection(3 + 3 * i)
            With mmT
                ' An invisible marker is the placeholder for no marker. Otherwise the shape name
                ' is turned back into a code, and names outside the table give 0.
                If .Invisible Then
                    sData(i).Marker = 0
                Else
                    sData(i).Marker = FundTypeToIndex(.FundType)
                End If
                sData(i).MarkerLineWidth = .LineWidth
                If .LineStyle = LineStyleConstants.Invisible Then
                    sData(i).MarkerLineColor = -1
                Else
                    sData(i).MarkerLineColor = .LineColor
                End If
                If .FillStyle = FillStyleConstants.FSTransparent Then
                    sData(i).MarkerFillColor = -1
                Else
                    sData(i).MarkerFillColor = .FillColor
                End If
                ' The figure's width becomes the marker size.
                sData(i).MarkerSize = .SizeX
            End With
            'x エラーバー
            mmT = ClipCollection(4 + 3 * i)
            With mmT
                sData(i).ErrorBarLColor = .LineColor
                sData(i).ErrorBarLWidth = .LineWidth
                sData(i).ErrorBarSize = .ArrowLength
            End With
        Next
        ' Setting the selection runs cmbSer_SelectedIndexChanged only if it actually changes. The
        ' explicit calls below cover the case where series 0 was already selected.
        cmbSer.SelectedIndex = 0
        UpdateSeries()
        PictureBox1.Refresh()

    End Sub

    Private Sub cmdPop_0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPop_0.Click
        cmdPop(0)
    End Sub

    Private Sub cmdPop_1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPop_1.Click
        cmdPop(1)
    End Sub

    ''' <summary>
    ''' Moves through the snapshot ring and restores all 100 series. Index 0 steps back and 1 steps
    ''' forward, both wrapping around. Example: with three snapshots and iPush = 0, stepping back
    ''' restores column 2. With no snapshots, only the controls are refreshed.
    ''' </summary>
    Private Sub cmdPop(ByVal Index As Integer)
        If nPush > 0 Then
            If Index = 0 Then
                iPush = (iPush + nPush - 1) Mod nPush
            Else
                iPush = (iPush + 1) Mod nPush
            End If
            Dim i As Integer
            For i = 0 To 99
                sData(i) = sPush(i, iPush)
            Next
        End If
        UpdateSeries()
    End Sub

    ''' <summary>
    ''' Resynchronises the controls each time the form is activated, so changes made through the
    ''' properties while it was inactive show up.
    ''' </summary>
    Private Sub frmSeries_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        UpdateSeries()
    End Sub

    ''' <summary>
    ''' F1 opens the help topic. Shift+F5 calls frmMain.AlphaHide.
    ''' </summary>
    Private Sub frmSeries_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F1 Then
            Call ShowHelp(0, "styledata", "")
            e.Handled = True
        ElseIf e.KeyCode = Keys.F5 Then
            If e.Shift Then
                frmMain.AlphaHide()
            End If
        End If
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Call ShowHelp(0, "styledata", "")
    End Sub

    ''' <summary>
    ''' Before the dialog closes, asks about each listed series that has a marker whose size
    ''' evaluates to 0. Answering No sets DialogResult to None, so the form stays open. Errors
    ''' during the check are skipped.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        On Error Resume Next
        Dim i As Integer
        For i = 0 To cmbSer.Items.Count - 1
            If sData(i).Marker <> 0 And Eval(sData(i).MarkerSize).Real = 0 Then
                If GMsgBox("系列" & CStr(i + 1) & "のマーカーのサイズが 0 になっていますが、そのまま続行しますか。", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "", Nothing, 0) = MsgBoxResult.No Then
                    Me.DialogResult = System.Windows.Forms.DialogResult.None
                    Exit Sub
                End If
            End If
        Next
    End Sub

    'フォームをロードしようとするときに発生します。
    Private Sub frmSeries_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' From here on UpdateSeries and colLineColor_Load do their work.
        bLoaded = True
    End Sub

    ''' <summary>
    ''' Labels stay enabled and are only greyed by colour. Combo boxes are disabled and take the
    ''' form's background. Check boxes are disabled and greyed. Any other control only has Enabled
    ''' switched.
    ''' </summary>
    Private Sub EnableControl(ByVal l As Windows.Forms.Control, ByVal b As Boolean)
        If b Then
            If TypeOf l Is Label Then
                l.ForeColor = System.Drawing.SystemColors.ControlText
            ElseIf TypeOf l Is ComboBox Then
                l.Enabled = True
                l.ForeColor = System.Drawing.SystemColors.WindowText
                l.BackColor = System.Drawing.SystemColors.Window
            ElseIf TypeOf l Is CheckBox Then
                l.Enabled = True
                l.ForeColor = System.Drawing.SystemColors.ControlText
            Else
                l.Enabled = True
            End If
        Else
            If TypeOf l Is Label Then
                l.ForeColor = System.Drawing.SystemColors.GrayText
            ElseIf TypeOf l Is ComboBox Then
                l.Enabled = False
                l.ForeColor = System.Drawing.SystemColors.GrayText
                l.BackColor = Me.BackColor
            ElseIf TypeOf l Is CheckBox Then
                l.Enabled = False
                l.ForeColor = System.Drawing.SystemColors.GrayText
            Else
                l.Enabled = False
            End If
        End If
    End Sub

    Private Sub cmbEBLWidth_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbEBLWidth.TextChanged
        Call ChangeErrorLWidth()
    End Sub

    ''' <summary>
    ''' A transparent button is stored as -1, as with the other colour buttons.
    ''' </summary>
    Private Sub colEBLColor_ColorChanged() Handles colEBLColor.ColorChanged
        Dim i As Integer
        'x colEBLColor は、色を指定できるカラーボタン
        '  ただし colEBLColor.Transparent を true にすると、同様に無効色になる。
        i = cmbSer.SelectedIndex
        If i >= 0 Then
            If colEBLColor.Transparent Then
                sData(i).ErrorBarLColor = -1
            Else
                sData(i).ErrorBarLColor = colEBLColor.Color
            End If
            PictureBox1.Refresh()
        End If
    End Sub

    Private Sub cmbErrorLen_SpinTextChanged() Handles cmbErrorLen.SpinTextChanged
        Call ChangeErrorLen()
    End Sub

    Private Sub cmbSize_SpinTextChanged() Handles cmbSize.SpinTextChanged
        Call ChangeMarkerSize()
    End Sub

    ''' <summary>
    ''' Delete clears the marker by selecting entry 0. Suppressing the key stops the list from
    ''' handling it further.
    ''' </summary>
    Private Sub imcMarker_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles imcMarker.KeyDown
        If e.KeyCode = Keys.Delete Then
            imcMarker.SelectedIndex = 0
            e.SuppressKeyPress = True
        End If
    End Sub

    ''' <summary>
    ''' Keeps the 16-pixel scroll bar attached to the right edge of the preview, at the same height.
    ''' </summary>
    Private Sub frmSeries_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim x, y As Integer

        x = PictureBox1.Left + PictureBox1.Width
        y = PictureBox1.Top
        VScrollBar1.Location = New Point(x, y)
        VScrollBar1.Size = New Size(16, PictureBox1.Height)
    End Sub

    ''' <summary>
    ''' PicReflesh reads VScrollBar1.Value as the top row, so a repaint is all that scrolling needs.
    ''' </summary>
    Private Overloads Sub VScrollBar1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VScrollBar1.Scroll
        PictureBox1.Refresh()
    End Sub

    ''' <summary>
    ''' A Tag that is not Nothing marks the object as linked to a table. Ticking the box is then
    ''' undone and the reason is shown.
    ''' </summary>
    Private Sub chkRemoveErrorBar_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRemoveErrorBar.CheckedChanged
        If chkRemoveErrorBar.Checked AndAlso chkRemoveErrorBar.Tag IsNot Nothing Then
            chkRemoveErrorBar.Checked = False
            Call GMsgBox("このオブジェクトはテーブルとリンクされています。<BR>エラーバーを削除するには、リンクを解除してから、再度、スタイルの設定を実行してください。", MsgBoxStyle.OkOnly, "", Nothing, 0)
        End If
    End Sub
    ''' <summary>
    ''' Opens the colour-list menu at the top centre of the button, using integer division for the x
    ''' position.
    ''' </summary>
    Private Sub cmdColList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdColList.Click
        Try
            PopupMenuColList.Show(cmdColList, New Point(cmdColList.Width \ 2, 0))

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds a marker figure for series j1 from its stored style, or returns Nothing when the
    ''' series has no marker. The shape is defined by four points forming a w by w square from the
    ''' origin. With bSizeUnity the square is 1 by 1 so the caller can scale it. Otherwise w is the
    ''' evaluated marker size, so 10 gives corners (0,0) and (10,10).
    ''' </summary>
    Friend Function CreateMarker(ByVal j1 As Integer, Optional bSizeUnity As Boolean = False) As MfMake
        Dim m As Integer
        Dim mmT As MfMake
        Dim w As Single

        m = SeriesMarker(j1)
        If m = 0 Then
            Return Nothing
        End If
        mmT = New MfMake
        With mmT
            .FigType = FigTypeConstants.FIG_FUNDAMENTAL
            .FundType = IndexToFundType(m)
            If SeriesMarkerColor(j1) = -1 Then
                .LineStyle = LineStyleConstants.Invisible
                .LineColor = 0
            Else
                .LineStyle = LineStyleConstants.Solid
                .LineColor = SeriesMarkerColor(j1)
            End If
            If SeriesMarkerFColor(j1) = -1 Then
                .FillStyle = FillStyleConstants.FSTransparent
                .FillColor = 0
            Else
                .FillStyle = FillStyleConstants.FSSolid
                .FillColor = SeriesMarkerFColor(j1)
            End If
            .LineWidth = Eval(SeriesMarkerWidth(j1)).Real
            If bSizeUnity Then
                w = 1
            Else
                w = Eval(SeriesMarkerSize(j1)).Real
            End If
            .Isotropic = True
            Call .AddData(0, 0)
            Call .AddData(w, 0)
            Call .AddData(w, w)
            Call .AddData(0, w)
            Call .CalcPoints(False)
            .IsLineMarker = True
        End With
        Return mmT

    End Function

    ''' <summary>
    ''' Assigns one of ten fixed colours by j Mod 10, so series 10 repeats series 0's colour. The
    ''' marker outline and fill take the same colour as the line.
    ''' </summary>
    Private Sub PopupMenuColList_Default_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuColList_Default.Click
        Dim j As Integer
        For j = 0 To cmbSer.Items.Count - 1
            With sData(j)
                Select Case j Mod 10
                    Case 0
                        .LineColor = &H0
                    Case 1
                        .LineColor = &HFF0000
                    Case 2
                        .LineColor = &HC000
                    Case 3
                        .LineColor = &HFF
                    Case 4
                        .LineColor = &HC000C0
                    Case 5
                        .LineColor = &H8080
                    Case 6
                        .LineColor = &HFFC000
                    Case 7
                        .LineColor = &H40F040
                    Case 8
                        .LineColor = &HA0
                    Case 9
                        .LineColor = &H80FF
                End Select
                .MarkerLineColor = .LineColor
                .MarkerFillColor = .LineColor
            End With
        Next
        UpdateSeries()
        PictureBox1.Refresh()

    End Sub
    ''' <summary>
    ''' Reads up to 99 lines from a Shift-JIS text file, one per series starting at series 0. Each
    ''' line holds up to three fields separated by "|": line colour, marker line colour and marker
    ''' fill colour. A missing third field copies the second, and a single field sets all three. Any
    ''' exception ends the import silently, leaving the series read so far changed.
    ''' </summary>
    Private Sub popupMenuColList_Import_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuColList_Import.Click
        Dim sFileName As String
        With OpenFileDialog1
            .AddExtension = True
            .CheckFileExists = True
            .CheckPathExists = True
            .DefaultExt = "txt"
            .Filter = "テキスト(*.txt)|*.txt"
            .InitialDirectory = pubWorkDir
            .Title = "色リストのインポート"
            .FileName = "MfColList.txt"
            If .ShowDialog() <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If
            sFileName = .FileName
        End With
        Try
            Using stReader As New System.IO.StreamReader(sFileName, EncodingShiftJIS)
                Dim sLine As String
                Dim i As Integer
                For i = 0 To 98
                    If stReader.EndOfStream Then
                        Exit For
                    End If
                    sLine = stReader.ReadLine()
                    Dim c As Integer
                    With sData(i)
                        ' Example: "a|b" gives line colour a, with marker line and fill both b.
                        c = InStr(sLine, "|")
                        If c = 0 Then
                            .LineColor = DecodeRGB(sLine)
                            .MarkerLineColor = .LineColor
                            .MarkerFillColor = .MarkerLineColor
                        Else
                            .LineColor = DecodeRGB(VB.Left(sLine, c - 1))
                            sLine = Mid(sLine, c + 1)
                            c = InStr(sLine, "|")
                            If c = 0 Then
                                .MarkerLineColor = DecodeRGB(sLine)
                                .MarkerFillColor = .MarkerLineColor
                            Else
                                .MarkerLineColor = DecodeRGB(VB.Left(sLine, c - 1))
                                .MarkerFillColor = DecodeRGB(Mid(sLine, c + 1))
                            End If
                        End If
                    End With
                Next
            End Using
            UpdateSeries()
            PictureBox1.Refresh()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub popupMenuColList_Export_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PopupMenuColList_Export.Click
        Dim sFileName As String
        With SaveFileDialog1
            .AddExtension = True
            .CheckFileExists = False
            .CheckPathExists = True
            .OverwritePrompt = True
            .DefaultExt = "txt"
            .Filter = "テキスト(*.txt)|*.txt"
            .InitialDirectory = pubWorkDir
            .Title = "色リストのエクスポート"
            .FileName = "MfColList.txt"
            If .ShowDialog() <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If
            sFileName = .FileName
        End With
        Try
            ' Writes 99 lines, one per series, with the three colours as numbers in the field
            ' order that Import splits. A -1 transparent colour is written as -1. Any error is
            ' reported in a message box.
            Dim stWriter As New System.IO.StreamWriter(sFileName, False, EncodingShiftJIS)
            Dim i As Integer
            For i = 0 To 98
                With sData(i)
                    stWriter.WriteLine("{0}|{1}|{2}", .LineColor, .MarkerLineColor, .MarkerFillColor)
                End With
            Next
            stWriter.Close()
            stWriter.Dispose()
        Catch ex As Exception
            Call GMsgBox(ex.Message, MsgBoxStyle.Exclamation, "", Nothing, 0)
        End Try
    End Sub
End Class
