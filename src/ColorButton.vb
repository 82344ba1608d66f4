' A user control that shows a color, or the word 透明 for transparent, in an owner-drawn single-item
' combo box. Opening the drop-down instead opens the shared frmColor dialog through ShowAt, and a
' timer closes the combo's own list. The state is an OLE color integer pCol plus a transparency
' flag pTrp. Its properties expose that state as separate components, as "R,G,B" text, as
' System.Drawing.Color, and as a single integer where -1 means transparent. A context menu copies
' the color as tab-separated RGB and pastes tab- or comma-separated RGB or a plain number.
' DialogOpening, DialogClosed and ColorChanged report the dialog lifecycle and color changes to
' the host.
Imports MetafileComposer.frmColor

''' <summary>
''' 色選択用コントロール
''' </summary>
Public Class ColorButton
    ''' <summary>
    ''' Set only in the Load handler; the setters refresh the combo box only once it is True.
    ''' </summary>
    Private bLoaded As Boolean
    ''' <summary>
    ''' OLE color layout 0x00BBGGRR: red is the low byte and blue the third byte.
    ''' </summary>
    Private pCol As Integer
    ''' <summary>
    ''' 1 means transparent and 0 opaque; it is passed to ShowAt together with pCol.
    ''' </summary>
    Private pTrp As Integer
    Private bSkip As Boolean

    ''' <summary>
    ''' Used in the drop-down handler to remove the close command from the dialog's system menu.
    ''' </summary>
    Private Declare Function DeleteMenu Lib "user32" (ByVal hMenu As Integer, ByVal nPosition As Integer, ByVal nFlag As Integer) As Integer
    Private Declare Function GetSystemMenu Lib "user32" (ByVal hWnd As Integer, ByVal bRevert As Integer) As Integer

    ''' <summary>
    ''' Raised after the dialog reports success and after each paste that throws no exception.
    ''' </summary>
    Public Event ColorChanged()
    Public Event DialogOpening()
    Public Event DialogClosed()

    ''' <summary>
    ''' 透明色を無効にするか
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private m_DisableTransparent As Boolean
    ''' <summary>
    ''' Read only in the drop-down handler, where it disables the dialog's transparent-color button
    ''' for that one opening.
    ''' </summary>
    Public Property DisableTransparent() As Boolean
        Get
            Return m_DisableTransparent
        End Get
        Set(ByVal Value As Boolean)
            m_DisableTransparent = Value
        End Set
    End Property

    ''' <summary>
    ''' 色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Color() As Integer
        Get
            Return pCol
        End Get
        Set(ByVal Value As Integer)
            ' Does not clear pTrp, so a transparent control keeps drawing the text even after a
            ' new color is set.
            pCol = Value
            If bLoaded Then
                Me.ComboBox1.Refresh()
            End If
        End Set
    End Property

    ' 透明色か
    Public Property Transparent() As Boolean
        Get
            ' Any value other than 1 reads as False.
            Return pTrp = 1
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                pTrp = 1
            Else
                pTrp = 0
            End If
            If bLoaded Then
                Me.ComboBox1.Refresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 赤
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Red() As Integer
        Get
            ' For pCol = &H200CE8, the low byte &HE8 gives 232.
            Return pCol And &HFF
        End Get
    End Property

    ''' <summary>
    ''' 緑
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Green() As Integer
        Get
            ' &H200CE8 And &HFF00 = &H0C00, and dividing by &H100 gives 12.
            Return (pCol And &HFF00) \ &H100
        End Get
    End Property

    ''' <summary>
    ''' 青
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Blue() As Integer
        Get
            ' &H200CE8 And &HFF0000 = &H200000, and dividing by &H10000 gives 32.
            Return (pCol And &HFF0000) \ &H10000
        End Get
    End Property

    ''' <summary>
    ''' R, G, Bを「"232,12,32"」形式で返す
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ColorText() As String
        Get
            Dim R, G, B As Integer
            R = pCol And &HFF
            G = (pCol And &HFF00) \ &H100
            B = (pCol And &HFF0000) \ &H10000
            ' For &H200CE8 this yields "232,12,32", the same layout the comma branch of the paste
            ' handler reads back.
            Return R & "," & G & "," & B
        End Get
    End Property

    ''' <summary>
    ''' 様々な色に対応したColorプロパティ
    ''' 色，外枠の線等に使用
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DefaultColor() As System.Drawing.Color
        Get
            ' Converts in both directions through the OLE integer form, so the getter reflects
            ' only what pCol can hold.
            Return System.Drawing.ColorTranslator.FromOle(pCol)
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Goes through the Color setter, so the same refresh rule applies.
            Me.Color = System.Drawing.ColorTranslator.ToOle(Value)
        End Set
    End Property

    Private Sub ComboBox1_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles ComboBox1.DrawItem
        Dim rc2, rc As Rectangle
        Dim p As Pen
        ' Example: bounds 100×20 at (0,0) give rc2 = 99×19 for the outer focus outline, and rc =
        ' (2,2) 95×15 for the swatch.
        rc = e.Bounds
        rc.Width -= 1
        rc.Height -= 1
        rc2 = rc
        rc.Inflate(-2, -2)
        ' A transparent color draws no swatch; the text is centered horizontally using the
        ' measured width and placed at a fixed y of 3.
        If pTrp = 1 Then
            ' 透明だったら
            Dim s As SizeF = e.Graphics.MeasureString("透　明", Me.Font)
            ' The state flags are combined with And; a nonzero result means the item is disabled.
            If e.State And DrawItemState.Disabled Then
                e.Graphics.DrawString("透　明", Me.Font, _
                                      SystemBrushes.GrayText, _
                                      (rc2.Width - s.Width) / 2, 3)
            Else
                e.Graphics.DrawString("透　明", Me.Font, _
                                      SystemBrushes.WindowText, _
                                      (rc2.Width - s.Width) / 2, 3)
            End If
        Else
            If e.State And DrawItemState.Disabled Then
                e.Graphics.FillRectangle(SystemBrushes.Control, rc)
                e.Graphics.DrawRectangle(Pens.White, rc)
            Else
                Using br As New SolidBrush(System.Drawing.ColorTranslator.FromOle(pCol))
                    e.Graphics.FillRectangle(br, rc)
                End Using
                ' RGB(255,255,255) is &HFFFFFF, the only value that gets the black outline.
                If pCol = RGB(255, 255, 255) Then
                    ' 全体の色が白の時のコントロール色を表示する場合に白で隠れているため
                    ' 白枠を黒に
                    e.Graphics.DrawRectangle(Pens.Black, rc)
                End If
            End If
        End If
        ' Focus draws a dotted black outline on the outer rectangle in addition to the standard
        ' focus rectangle.
        If e.State And DrawItemState.Focus Then
            p = New Pen(System.Drawing.Color.Black, 1)
            p.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
            e.Graphics.DrawRectangle(p, rc2)
            p.Dispose()
        End If
        e.DrawFocusRectangle()
    End Sub

    Private Sub ComboBox1_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.DropDown
        Dim hWnd As System.IntPtr
        Const SC_CLOSE As Integer = &HF060&
        Const MF_BYCOMMAND As Integer = 0
        Dim bRet As Boolean
        Try
            ' The timer starts first so its tick can close the combo's list opened by this event;
            ' BeginUpdate here is paired with EndUpdate in the tick.
            Timer1.Enabled = True
            ComboBox1.BeginUpdate()
            RaiseEvent DialogOpening()
            hWnd = My.Forms.frmColor.Handle
            ' Removes the close command from the dialog's system menu before showing it.
            DeleteMenu(GetSystemMenu(hWnd.ToInt32, 0), SC_CLOSE, MF_BYCOMMAND)
            ' frmColor is a shared default instance, so the button is re-enabled after the dialog
            ' to restore its state for the next use.
            My.Forms.frmColor.btnTransparentColor.Enabled = Not Me.m_DisableTransparent
            bRet = My.Forms.frmColor.ShowAt(Me, pCol, pTrp, "色の設定")
            My.Forms.frmColor.btnTransparentColor.Enabled = True
            RaiseEvent DialogClosed()
            ' ColorChanged is raised only when ShowAt returned True. Any exception is swallowed,
            ' which also skips DialogClosed.
            If bRet Then RaiseEvent ColorChanged()
        Catch ex As Exception
        End Try
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Gives the combo box exactly one blank item, whose drawing is done by the DrawItem
        ' handler.
        ComboBox1.Items.Add(" ")
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The tick does nothing until the list is actually open; it then closes the list, stops
        ' the timer, and ends the update begun in the drop-down handler.
        If Me.ComboBox1.DroppedDown = True Then
            Me.ComboBox1.DroppedDown = False
            Timer1.Enabled = False
            ComboBox1.EndUpdate()
        End If
    End Sub

    Public Property Color2() As Integer
        Get
            ' pTrp is used as a Boolean, so any nonzero value returns -1.
            If pTrp Then
                Return -1
            Else
                Return pCol
            End If
        End Get
        Set(ByVal Value As Integer)
            ' -1 sets transparency and keeps the previous pCol; any other value clears
            ' transparency and stores the color.
            If Value = -1 Then
                pTrp = 1
            Else
                pTrp = 0
                pCol = Value
            End If
            If bLoaded Then
                Me.ComboBox1.Refresh()
            End If
        End Set
    End Property

    Private Sub ColorButton_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.bLoaded = True
    End Sub
    ''' <summary>
    ''' ツールチップテキスト
    ''' </summary>
    ''' <remarks>設定するプロパティ</remarks>
    Private tts As String
    Public Property ToolTipString() As String
        Get

            Return Me.tts

        End Get
        Set(ByVal Value As String)

            ' The raw text is stored, so the getter returns it without the line-break conversion.
            Me.tts = Value
            ' Example: "赤。青" becomes "赤。\n青" and then "赤。" CRLF "青". A literal \n typed in the
            ' text also becomes a line break.
            Value = Replace(Value, "。", "。\n")
            Value = Replace(Value, "\n", vbCrLf)
            Me.ToolTip1.SetToolTip(Me.ComboBox1, Value)

        End Set
    End Property


    ''' <summary>
    ''' While the list is closed, Down and Up move focus to the next or previous control instead of
    ''' changing the selection; Handled suppresses the default key handling.
    ''' </summary>
    Private Sub ComboBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox1.KeyDown
        If Me.ComboBox1.DroppedDown = False Then
            If e.KeyCode = Keys.Down Then
                e.Handled = True
                Call modMain.SelectNextControl(Me)
            ElseIf e.KeyCode = Keys.Up Then
                e.Handled = True
                Call SelectPrevControl(Me)
            End If
        End If
    End Sub

    Private Sub ColorButton_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim w As Integer = Me.ClientSize.Width
        Me.ComboBox1.Width = w
        ' 1の意味不明だけど、+1しないとダメ
        Me.Height = Me.ComboBox1.Height + 1
    End Sub

    Private Sub PopupMenuCopyRGB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuCopyRGB.Click
        Try
            Dim inputText As String
            ' Tab-separated so that pasting into a spreadsheet fills three cells, e.g. "232" Tab
            ' "12" Tab "32"; the paste handler accepts the same form.
            inputText = Me.Red & vbTab & Me.Green & vbTab & Me.Blue
            ' クリップボードのクリア
            Clipboard.Clear()
            ' クリップボードに書き込み(設定)
            Clipboard.SetText(inputText)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub PopupMenuPasteRGB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopupMenuPasteRGB.Click
        Try
            Dim inputText As String
            inputText = Clipboard.GetText()
            ' クリップボードからテキスト取得
            Dim ary() As String
            ' A tab takes precedence over a comma; text with neither goes through Val as a single
            ' color number.
            If InStr(inputText, vbTab) > 0 Then
                ary = Split(inputText, vbTab)
                ' UBound = 2 means exactly three fields; any other count leaves Color unchanged.
                If UBound(ary) = 2 Then
                    ' エクセルのセルからペースト（タブ区切り）
                    Me.Color = RGB(CInt2(ary(0)), CInt2(ary(1)), CInt2(ary(2)))
                End If
            ElseIf InStr(inputText, ",") > 0 Then
                ary = Split(inputText, ",")
                If UBound(ary) = 2 Then
                    ' カンマ区切り（R,G,Bの順で貼り付ける場合）
                    Me.Color = RGB(CInt2(ary(0)), CInt2(ary(1)), CInt2(ary(2)))
                End If
            Else
                ' 指定無し
                Me.Color = CInt2(Val(inputText))
            End If
            ' Raised whenever no exception occurred, including when the field count was not three
            ' and Color was left unchanged.
            RaiseEvent ColorChanged()
        Catch ex As Exception
        End Try
    End Sub

End Class
