' A dialog that picks another page to display, by page name or page number, with a help panel and
' a text preview. On first activation mLabel is set up as a wrapped text figure that fills
' Picture1, and each focus change calls UpdateExp, which swaps its caption and repaints the
' preview. UpdatePageList fills the combo box with the names of the other pages and disables OK.
' OK and Move both go through DoOk, which can turn a page number into a page name, and then set
' Tag to "OK" or "MOVE" before closing with DialogResult.OK.
Option Strict Off
Option Explicit On 

Imports System.Drawing.Imaging
Imports System.Windows.Forms
Public Class frmPageArea
    '
    '   他ページの表示属性設定ダイアログ
    '

    Public Centered As Boolean             'センタリングを行ったときに変更する


    ''' <summary>
    ''' Text figure that holds the explanation shown in Picture1; its Caption is replaced by
    ''' UpdateExp.
    ''' </summary>
    Private mLabel As New MfMake
    '

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        ShowHelp(0, "pagearea", "")
    End Sub

    Private Sub frmPageArea_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        '
        With mLabel
            ' Setup runs only while DataCount is 0, but UpdateExp runs on every activation.
            If .DataCount = 0 Then
                .FigType = FigTypeConstants.FIG_FUNDAMENTAL
                .FundType = "string"
                .FontName = Me.Font.Name
                .FontSize = Me.Font.Size
                ' The diagonal covers the whole client area of Picture1, so folded text wraps at
                ' the width of the preview box.
                .SetDiagonal(0, 0, Picture1.ClientSize.Width, Picture1.ClientSize.Height, False)
                .CalcPoints(False)
                .WrapMode = MfMake.WrapModeConstants.WRAP_FOLD
                .WrapOption = 1
                .TextAlign = (TextAlignConstants.TA_LEFT Or TextAlignConstants.TA_TOP)
            End If
        End With
        '
        UpdateExp()
    End Sub

    Private Sub frmPageArea_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode

        If KeyCode = System.Windows.Forms.Keys.F1 Then
            ShowHelp(0, "pagearea", "")
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when a non-empty name remains. A number is read after StrConv narrows
    ''' full-width digits, so "３" and "3" both mean page 3. If page 3 is named "Map", the text box
    ''' becomes "Map". If the page has no name, the user is prompted until a name is accepted.
    ''' </summary>
    Private Function DoOk() As Boolean
        DoOk = False
        '
        On Error Resume Next
        Dim s As String
        Dim ss As String
        Dim p As Integer
        Dim p2 As Integer
        Dim ret As MsgBoxResult
        Dim ds As String
        '
        '   ページ番号式って必要ないネェ、という話が出て、入力時は
        '   ページ名しかチェックしないことにのじゃ
        s = Trim(txtPageName.Text)
        If Len(s) = 0 Then
            Exit Function
        End If
        '   以下、是非チェックを行う
        '   まず、数字単独で設定されていないかを調べる
        If IsNumeric(StrConv(s, vbNarrow)) Then
            p2 = CInt2(Val(StrConv(s, vbNarrow)))
            ' Page numbers are 1-based and MfCollection is 0-based, so p2 - 1 is the index. The
            ' valid range is 1 to MfPageMax + 1 because UpdatePageList walks indices 0 to
            ' MfPageMax.
            If p2 <= 0 Or p2 > MfPageMax + 1 Then
                GMsgBox("ページ番号が適切ではありません。", MsgBoxStyle.Exclamation, "", Nothing, 0)
                Exit Function
            End If
            s = MfCollection(p2 - 1).PageName
            '   やっぱり、ページ名の定義も必要ないというクレームが出たため、
            '   ページ番号は通過儀礼だけにする
            '
            '   ついでに番号付与を行う
            If Len(s) = 0 Then
                ds = "にはページ名が設定されていません。<BR>"
                ' Repeats until a name is accepted. Empty input or Cancel returns False without
                ' renaming, and a numeric-only name asks again.
                Do
                    ss = p2 & "ページ" & ds & "ページ名を付けてください。<BR>ページ名の大文字と小文字は区別されません。"
                    s = Trim(GInputBox(Nothing, ss, "", "", "", "", False))
                    If Len(s) = 0 Then
                        Exit Function
                    End If
                    If IsNumeric(StrConv(s, vbNarrow)) Then
                        If GMsgBox("数字だけからなるページ名は使えません。", MsgBoxStyle.OkCancel Or MsgBoxStyle.Exclamation, "", Nothing, 0) = MsgBoxResult.Cancel Then
                            Exit Function
                        Else
                            '   ループを抜けずに再入力
                        End If
                    Else
                        ' FindPage returns an index of 0 or more when the name is already in use.
                        ' No accepts the duplicate name. Yes falls through the Select and loops to
                        ' ask again, and ds changes so the next prompt reads differently.
                        p = FindPage(s)
                        If p >= 0 Then
                            '   同じページ名があるときは、より小さいページ番号のものが参照されます。
                            '   という表示．でも．この文章だけでは，何のことかよくわからないので改良
                            ret = GMsgBox(p + 1 & "ページに同じページ名が使われています。<BR>同じページ名があるときは、より小さいページ番号のものが参照されます。" & "<BR>" & p2 & "ページのページ名を付け直しますか。", MsgBoxStyle.YesNoCancel, "", Nothing, 0)
                            '   2001.10.19 OkCancelは混乱を招きます．
                            '              YesNoCancelにしました．
                            Select Case ret
                                Case MsgBoxResult.Cancel
                                    Exit Function
                                Case MsgBoxResult.No
                                    Exit Do
                            End Select
                            ds = "の"
                        Else
                            Exit Do
                        End If
                    End If
                Loop
                ' The new name is stored on the target page itself, so it stays after the dialog
                ' closes.
                MfCollection(p2 - 1).PageName = s
            End If
        End If
        ' The caller reads the resolved page name from the text box, not the number the user
        ' typed.
        txtPageName.Text = s
        DoOk = Len(s) > 0
    End Function

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        If DoOk() Then
            ' Tag is the only thing that tells OK apart from Move, because both close with
            ' DialogResult.OK.
            Tag = "OK" '   OK!
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub Picture1_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles Picture1.Paint
        If Not mLabel Is Nothing Then
            ' Screen drawing uses scale 1 and no metafile. pubOutEMF is saved, then restored after
            ' the Try block, so the global export flag is unchanged even if rendering throws.
            pubRenderScaling = 1
            pubRenderMetafile = False
            '
            Dim sOutEmf As Boolean
            sOutEmf = pubOutEMF
            Try
                pubOutEMF = False
                eventArgs.Graphics.Clear(SystemColors.Control)
                '   行間補正，線幅，フォント，中心寄せは，関数本体で設定してしまう
                mLabel.Render(eventArgs.Graphics.GetHdc().ToInt32(), Nothing, Nothing, Nothing, False)
                eventArgs.Graphics.ReleaseHdc()
            Catch ex As Exception

            End Try
            '
            pubOutEMF = sOutEmf
        End If
    End Sub

    '   選択されている項目に応じて説明を表示
    Private Sub UpdateExp()
        ' The explanation depends on the focused control; anything other than the two adjust boxes
        ' gets the page-name text.
        If ActiveControl Is txtLineAdjust Then
            mLabel.Caption = "他ページを縮小表示するときの線幅の補正を設定します。" _
                           & "<BR>補正が0%のとき、ページの縮小表示に比例して線幅も細くなります。" _
                           & "<BR>補正が100%のとき、ページの縮小に関わらず、" _
                           & "<Blue>線幅=1</Col>の線分を<Blue>線幅=1</Col>で表示します。" _
                           & "<BR>補正をかけると小さな図形では輪郭線が相対的に太くなりすぎることがあるので、0～100%の間で調整してください。"
        ElseIf ActiveControl Is txtMarkerAdjust Then
            mLabel.Caption = "他ページを縮小表示するときの頂点図形（折れ線のマーカー）のサイズの補正を設定します。" _
                           & "<BR>補正が0%のとき、ページの縮小表示に比例して頂点図形も縮小されます。" _
                           & "<BR>補正が100%のとき、ページの縮小に関わらず、" _
                           & "<Blue>サイズ=10</Col>の頂点図形を<Blue>サイズ=10</Col>で表示します。" _
                           & "<BR>補正をかけると頂点図形が大きくなりすぎることがあるので、0～100%の間で調整してください。"
        Else
            mLabel.Caption = "表示するページのページ名またはページ番号を設定します。" _
                           & "<BR>ページ番号を入力したときは、ページ名に変換されます。<BR 2>" _
                           & "[制限事項]<BR>" _
                           & "他ページ表示は入れ子にできません。表示先ページにある [他ページ表示]の基本図形オブジェクトは無視されます。<BR>" _
                           & "表示先のページを編集しただけでは、サムネイルは更新されません。[他ページ表示]の基本図形を含むページを編集するときに更新されます。"
        End If
        ' Refresh causes Picture1_Paint to run, which renders the new caption.
        Picture1.Refresh()
    End Sub

    '   選択されている項目が変わったときに、説明文を更新
    Private Sub txtPageName_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _
        txtPageName.GotFocus
        UpdateExp()
    End Sub

    Private Sub txtMarkerAdjust_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _
        txtMarkerAdjust.GotFocus
        UpdateExp()
    End Sub

    Private Sub txtLineAdjust_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _
        txtLineAdjust.GotFocus
        UpdateExp()
    End Sub

    Private Sub cmdMove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMove.Click
        If DoOk() Then
            Tag = "MOVE" '   OK!
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' Lists only named pages other than the current MfPage, so unnamed pages can be chosen only by
    ''' number. Clearing the text leaves OK disabled until something is entered.
    ''' </summary>
    Public Sub UpdatePageList()
        Dim i As Integer
        Dim pn As String
        '
        txtPageName.Items.Clear()
        For i = 0 To MfPageMax
            If i <> MfPage Then
                pn = MfCollection(i).PageName
                If Len(pn) > 0 Then
                    Me.txtPageName.Items.Add(pn)
                End If
            End If
        Next i
        txtPageName.SelectedItem = Nothing
        txtPageName.Text = ""
        cmdOK.Enabled = False
    End Sub

    Private Sub txtPageName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPageName.SelectedIndexChanged
        ' OK is enabled whenever the trimmed text is non-empty; cmdMove is not enabled or disabled
        ' here.
        cmdOK.Enabled = Len(Trim(txtPageName.Text)) > 0
    End Sub

    Private Sub txtPageName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPageName.TextChanged
        cmdOK.Enabled = Len(Trim(txtPageName.Text)) > 0
    End Sub
End Class
