''' <summary>
''' Exposes two parallel sets of controls, numbered 0 and 1, each with line, fill, background and
''' text color buttons and a line-width combo box. The constructor fills both combo boxes with the
''' same eight width strings and preselects a different width for each set. Each indexed property
''' maps index 1 to the _1 control and every other index to the _0 control.
''' </summary>
Public Class frmChgColor

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        With cmbLW_0.Items
            .Add("0.5")
            .Add("1")
            .Add("1.5")
            .Add("2")
            .Add("2.5")
            .Add("3")
            .Add("4")
            .Add("5")
        End With
        ' Index 1 is "1", so set 0 starts at width 1.
        cmbLW_0.SelectedIndex = 1

        With cmbLW_1.Items
            .Add("0.5")
            .Add("1")
            .Add("1.5")
            .Add("2")
            .Add("2.5")
            .Add("3")
            .Add("4")
            .Add("5")
        End With
        ' Index 3 in the same list is "2", so set 1 starts at width 2.
        cmbLW_1.SelectedIndex = 3

    End Sub


    Public Centered As Boolean

    '-------------------------------------
    ' プロパティ
    '-------------------------------------

    '線の色
    Default Public ReadOnly Property colLine(ByVal Index As Integer) As ColorButton
        Get
            ' Only 1 selects set 1; 0, negative or larger indexes all return colLine_0 rather than
            ' throwing. As the Default property, form(1) means colLine(1).
            If Index = 1 Then
                Return colLine_1
            Else
                Return colLine_0
            End If
        End Get
    End Property

    Public ReadOnly Property colFill(ByVal Index As Integer) As ColorButton
        Get
            If Index = 1 Then
                Return colFill_1
            Else
                Return colFill_0
            End If
        End Get
    End Property

    Public ReadOnly Property colBack(ByVal Index As Integer) As ColorButton
        Get
            If Index = 1 Then
                Return colBack_1
            Else
                Return colBack_0
            End If
        End Get
    End Property

    Public ReadOnly Property colText(ByVal Index As Integer) As ColorButton
        Get
            If Index = 1 Then
                Return colText_1
            Else
                Return colText_0
            End If
        End Get
    End Property

    Public ReadOnly Property cmbLW(ByVal Index As Integer) As ComboBox
        Get
            If Index = 1 Then
                Return cmbLW_1
            Else
                Return cmbLW_0
            End If
        End Get
    End Property

End Class
