' Helpers for the current page's drawing-object collection, message and input dialogs, device
' scaling, OS version and key state. Objects join the collection held in MfCollection(MfPage)
' before a key, index or neighbour, and each insert also sets the object's PageObject to that
' collection. Group helpers recurse so that children land in the collection ahead of their group.
' CopyMfCollection rebuilds a whole collection with its prev, next, parent, child and old-parent
' links remapped onto the copies. GMsgBox and GInputBox drive shared frmMsgBox and frmInput
' instances and restore the wait cursor and pubScaleDPI around their work.
Imports System.Drawing.Imaging

Partial Module modMain

#Region "Declarations"


#End Region

#Region "Declarations"


#End Region

#Region "Metafile functions"
    ''' <summary>
    ''' The insert goes before the object whose key is keyBefore, and PageObject then points back to
    ''' the page collection so the object knows which collection holds it.
    ''' </summary>
    Public Sub AddMfItemBeforeKey(ByRef mNew As MfMake, ByRef keyBefore As String)
        MfCollection(MfPage).Add(mNew, mNew.Key, keyBefore)
        mNew.PageObject = MfCollection(MfPage)
    End Sub

    Public Sub AddMfItemBefore(ByRef mNew As MfMake, ByRef mBefore As MfMake)
        MfCollection(MfPage).Add(mNew, mNew.Key, mBefore.Key)
        mNew.PageObject = MfCollection(MfPage)
    End Sub


    ''' <summary>
    ''' Children are added first, recursively, and the group itself is appended last. A group with
    ''' two leaf children therefore lands as child1, child2, group at the end of the page.
    ''' </summary>
    Public Sub AddGroup(ByVal mNewGroup As MfMake)
        If mNewGroup.ChildrenCount Then
            For Each m As MfMake In mNewGroup.Children
                AddGroup(m)
            Next m
        End If
        MfCollection(MfPage).Add(mNewGroup, mNewGroup.Key)
        mNewGroup.PageObject = MfCollection(MfPage)
    End Sub

    ''' <summary>
    ''' When m belongs to a group, the whole parent group is copied, not just m. Every copied member
    ''' is deselected and the copy is inserted just before m. A loose object is copied alone.
    ''' </summary>
    Public Sub AddCopyBefore(m As MfMake)
        Dim mCopy As New MfMake
        If m.HasParent Then
            m.MfParent.CopyGroup(mCopy)
            mCopy.GroupApply("Selected", False)
            AddGroupBefore(mCopy, m)
        Else
            m.CopyObject(mCopy)
            mCopy.Selected = False
            AddMfItemBefore(mCopy, m)
        End If
    End Sub

    ''' <summary>
    ''' Each child is placed before mBefore before the group is, which gives the order children,
    ''' group, mBefore, with grandchildren ahead of their own parents.
    ''' </summary>
    Public Sub AddGroupBefore(ByRef mNewGroup As MfMake, ByRef mBefore As MfMake)
        If mNewGroup.ChildrenCount Then
            For Each m As MfMake In mNewGroup.Children
                AddGroupBefore(m, mBefore)
            Next m
        End If
        MfCollection(MfPage).Add(mNewGroup, mNewGroup.Key, mBefore.Key)
        mNewGroup.PageObject = MfCollection(MfPage)
    End Sub

    ''' <summary>
    ''' Same ordering as AddGroupBefore, but it works on the given collection c instead of the
    ''' current page, and PageObject is set to c.
    ''' </summary>
    Public Sub AddGroupBeforeInCollection(mNewGroup As MfMake, mBefore As MfMake, c As MfPageObj)
        If mNewGroup.ChildrenCount Then
            For Each m As MfMake In mNewGroup.Children
                AddGroupBeforeInCollection(m, mBefore, c)
            Next m
        End If
        c.Add(mNewGroup, mNewGroup.Key, mBefore.Key)
        mNewGroup.PageObject = c
    End Sub

    ''' <summary>
    ''' The group goes in right after mAfter, and then each child is inserted just before the group.
    ''' The result is mAfter, child1, child2, group, so children still precede their parent.
    ''' </summary>
    Public Sub AddGroupAfter(ByRef mNewGroup As MfMake, ByRef mAfter As MfMake)
        MfCollection(MfPage).Add(mNewGroup, mNewGroup.Key, , mAfter.Key)
        mNewGroup.PageObject = MfCollection(MfPage)
        If mNewGroup.ChildrenCount Then
            For Each m As MfMake In mNewGroup.Children
                AddGroupBefore(m, mNewGroup)
            Next m
        End If
    End Sub

    Public Sub AddMfItemAfterIndex(ByRef m As MfMake, Index As Integer)
        MfCollection(MfPage).Add(m, m.Key, , Index)
        m.PageObject = MfCollection(MfPage)
    End Sub

    Public Sub AddMfItemBeforeIndex(ByRef m As MfMake, Index As Integer)
        MfCollection(MfPage).Add(m, m.Key, Index)
        m.PageObject = MfCollection(MfPage)
    End Sub

    ''' <summary>
    ''' The child sits just before its parent in the page, is listed in the parent's Children and
    ''' starts deselected.
    ''' </summary>
    Public Sub AddMfChild(ByRef mParent As MfMake, ByRef mChild As MfMake)
        AddMfItemBefore(mChild, mParent)
        mParent.Children.Add(mChild)
        mChild.MfParent = mParent
        mChild.Selected = False
    End Sub

    ''' <summary>
    ''' Only the global Err is read. The box shows its description only when Err.Number is non-zero.
    ''' </summary>
    Public Sub ErrBox(ByRef e As ErrObject)
        If Err.Number Then
            GMsgBox(Err.Description, MsgBoxStyle.Exclamation)
        End If
    End Sub

    Public Sub ClearSelection()
        ' Parallel.ForEach clears the Selected flag on each object of the current page in any
        ' order, and the call returns after all of them are done.
        Parallel.ForEach(MfCollection(MfPage).Cast(Of MfMake), Sub(m As MfMake)
                                                                   m.Selected = False
                                                               End Sub)
    End Sub

    Public Sub ClearSelections(c As MfPageObj)
        Parallel.ForEach(c.Cast(Of MfMake), Sub(m As MfMake)
                                                m.Selected = False
                                            End Sub)
    End Sub

    Public Sub SetSelections(c As MfPageObj)
        Parallel.ForEach(c.Cast(Of MfMake), Sub(m As MfMake)
                                                m.Selected = True
                                            End Sub)
    End Sub

    ''' <summary>
    ''' Builds a new collection of copies with all links remapped. The source objects are changed as
    ''' a side effect: each one's IDKey is left holding its copy's key. mMustActive, or MfActive
    ''' when it is omitted, decides which copy's key becomes ActiveObjectKey.
    ''' </summary>
    Public Function CopyMfCollection(ByRef cSrc As MfPageObj, Optional ByRef mMustActive As MfMake = Nothing) As MfPageObj
        Dim m As MfMake, mCopy As MfMake, mA As MfMake
        Dim cDest As MfPageObj
        Dim mo As MfPageObj
        Dim c As MfPageObj
        If mMustActive Is Nothing Then
            mA = MfActive
        Else
            mA = mMustActive
        End If
        cDest = New MfPageObj
        With cSrc
            If .Count Then
                c = New MfPageObj
                ' First pass: each copy gets a fresh key in cDest, and the source's IDKey records
                ' that key so the link pass can find the copy. Distinct old parents are gathered
                ' in c.
                For Each m In cSrc
                    mCopy = New MfMake
                    cDest.Add(mCopy, mCopy.Key)
                    mCopy.PageObject = cDest
                    With m
                        .IDKey = mCopy.Key
                        .CopyObject(mCopy)
                        mCopy.Selected = .Selected
                        If .HasOldParent Then
                            If Not c.Exists(.MfOldParent.Key) Then
                                c.Add(.MfOldParent, .MfOldParent.Key)
                            End If
                        End If
                    End With
                    If m Is mA Then
                        cDest.ActiveObjectKey = mCopy.Key
                    End If
                Next m
                ' Old parents are copied into mo under their source keys, not IDKey, so that
                ' several objects sharing one old parent share one copied old parent.
                mo = New MfPageObj
                For Each m In c
                    mCopy = New MfMake
                    m.CopyObject(mCopy)
                    mo.Add(mCopy, m.Key)
                Next m
                ' Second pass: prev, next, parent and child links are looked up through IDKey in
                ' cDest. These lookups rely on linked objects being in cSrc, since only those got
                ' their IDKey set in the first pass.
                With cDest
                    For Each m In cSrc
                        mCopy = .Item(m.IDKey)
                        If m.HasPrev Then
                            mCopy.MfPrev = .Item(m.MfPrev.IDKey)
                        End If
                        If m.HasNext Then
                            mCopy.MfNext = .Item(m.MfNext.IDKey)
                        End If
                        If m.HasParent Then
                            mCopy.MfParent = .Item(m.MfParent.IDKey)
                        End If
                        If m.HasOldParent Then
                            mCopy.MfOldParent = mo.Item(m.MfOldParent.Key)
                            ' The copy is also registered as a child of the copied old parent, so
                            ' that parent's Children list is rebuilt from the copies.
                            mCopy.MfOldParent.Children.Add(mCopy)
                        End If
                        ' mA is reused as the loop variable here. This is safe only because the
                        ' active copy was already recorded in the first pass.
                        For Each mA In m.Children
                            mCopy.Children.Add(.Item(mA.IDKey))
                        Next mA
                    Next m
                End With
            End If
        End With
        CopyMfCollection = cDest
    End Function

#End Region

#Region "Dimension conversion functions"
    Public Sub Pixel2Himetric(refhDC As Integer, ByRef kx As Single, ByRef ky As Single)

        kx = (C_NMAXSER * GetDeviceCaps(refhDC, 4)) / GetDeviceCaps(refhDC, 8)
        ky = (C_NMAXSER * GetDeviceCaps(refhDC, 6)) / GetDeviceCaps(refhDC, 10)

    End Sub

    Public Sub Pixel2Twip(refhDC As Integer, ByRef kx As Single, ByRef ky As Single)
        ' Both factors are 1440 divided by a per-axis device value. A device value of 96 gives 15
        ' for that axis.
        kx = 1440 / GetDeviceCaps(refhDC, 88)
        ky = 1440 / GetDeviceCaps(refhDC, 90)
    End Sub

    Public Function HimetricMaxWidth(refhDC As Integer) As Integer
        HimetricMaxWidth = C_NMAXSER * (GetDeviceCaps(refhDC, 4) - 1)
    End Function

    Public Function HimetricMaxHeight(refhDC As Integer) As Integer
        HimetricMaxHeight = C_NMAXSER * (GetDeviceCaps(refhDC, 6) - 1)
    End Function

    ''' <summary>
    ''' Returns False without changes when v is already in c. Otherwise it returns True and adds v
    ''' unless bGrid is set. With c = {1, 2}: v = 2 gives False, v = 3 gives True and c = {1, 2, 3},
    ''' and v = 3 with bGrid gives True but c stays {1, 2}.
    ''' </summary>
    Private Function AxisAdd(ByRef c As List(Of Single), v As Single, Optional bGrid As Boolean = False) As Boolean
        For Each u As Single In c
            If u = v Then Exit Function
        Next u
        If Not bGrid Then
            c.Add(v)
        End If
        AxisAdd = True
    End Function
#End Region

#Region "pubOSVersion"
    Public Function IsWin9x() As Boolean
        ' 37 four-byte integers make 148 bytes, and the first element is set to that size before
        ' the call fills the rest of the array.
        Dim oi(36) As Integer
        oi(0) = 148

        GetVersionExA(oi(0))
        IsWin9x = (oi(4) = 1)
    End Function

    Public Sub GetOSVersion()
        Dim oi(36) As Integer
        oi(0) = 148

        GetVersionExA(oi(0))
        ' Two filled fields are packed into one number: values 6 and 1 give 6001.
        pubOSVersion = oi(1) * 1000 + oi(2)
    End Sub
#End Region

    ''' <summary>
    ''' Shows frmInput as a modal prompt with either a text box or a drop-down, and returns the
    ''' entered text, or an empty result on cancel. In drop-down mode Candidates is a "|"-separated
    ''' list that is updated ByRef so the chosen value moves to the front.
    ''' </summary>
    Public Function GInputBox(
        picKey As Image,
        Optional Prompt As String = "",
        Optional title As String = "",
        Optional Default_Renamed As String = "",
        Optional Default2 As String = "",
        Optional ByRef Candidates As String = "",
        Optional ByVal bDropDown As Boolean = False
    ) As String

        On Error Resume Next

        Dim c As Cursor
        Dim nScale As Integer
        Dim se() As String
        Dim nLoop As Integer

        c = Cursor.Current
        ' The cursor is forced to Default while the dialog is up and restored at the end only if
        ' it was something else.
        Cursor.Current = Cursors.Default

        With frmInput
            If bDropDown Then
                .cmbInput.Items.Clear()
                ' Empty entries, such as the one made by a trailing "|", are skipped, and the
                ' first real entry starts selected.
                se = Split(Candidates, "|")
                For nLoop = 0 To UBound(se)
                    If Len(se(nLoop)) Then
                        .cmbInput.Items.Add(se(nLoop))
                    End If
                Next
                If .cmbInput.Items.Count Then
                    .cmbInput.SelectedIndex = 0
                End If
                .cmbInput.Visible = True
                .txtInput.Visible = False
            Else
                .txtInput.Visible = True
                .cmbInput.Visible = False
            End If

            If Len(title) = 0 Then
                If Len(pubDialogTitle) Then
                    title = pubDialogTitle
                Else
                    title = My.Application.Info.Title
                End If
            End If
            .SetImage(picKey)

            nScale = pubScaleDPI
            ' pubScaleDPI is zeroed only for the SetCaption call and restored right after, so
            ' later code sees its usual value.
            pubScaleDPI = 0
            .SetCaption(Prompt)
            pubScaleDPI = nScale

            If Len(Default_Renamed) = 0 Then Default_Renamed = Default2
            .Text = title
            If bDropDown Then
                ' Clearing SelectedIndex before setting Text lets the default show even when it is
                ' not one of the candidates.
                .cmbInput.SelectedIndex = -1
                .cmbInput.Text = Default_Renamed
            Else
                .txtInput.Text = Default_Renamed
            End If

            ' The form's ReturnOK and ReturnCancel flags are reset here so that after the call
            ' they describe only this dialog.
            .ReturnCancel = False
            .ReturnOK = False

            ' With no active form the dialog centres on the screen; otherwise it is owned by and
            ' centred on the active form.
            If Form.ActiveForm Is Nothing Then
                .StartPosition = FormStartPosition.CenterScreen
                If .ShowDialog() = DialogResult.OK Then
                    .ReturnOK = True
                    If bDropDown Then
                        GInputBox = .cmbInput.Text
                    Else
                        GInputBox = .txtInput.Text
                    End If
                Else
                    .ReturnCancel = True
                End If
            Else
                .StartPosition = FormStartPosition.CenterParent
                If .ShowDialog(Form.ActiveForm) = DialogResult.OK Then
                    .ReturnOK = True
                    If bDropDown Then
                        GInputBox = .cmbInput.Text
                    Else
                        GInputBox = .txtInput.Text
                    End If
                Else
                    .ReturnCancel = True
                End If
            End If
            .ColButton1.Visible = False
            .hscNumeric.Visible = False
        End With

        ' Most-recently-used update: bDropDown is reused as a "not yet found" flag. With "a|b|c",
        ' choosing "c" gives "c|a|b", and choosing "d" gives "d|a|b|c". A single entry "a" with
        ' choice "b" becomes "b|a".
        If bDropDown Then
            If Len(GInputBox) > 0 Then
                If InStr(Candidates, "|") > 0 Then
                    se = Split(Candidates, "|")
                    For nLoop = 0 To UBound(se)
                        If se(nLoop) = GInputBox Then
                            If nLoop > 0 Then
                                For nShift As Integer = nLoop To 1 Step -1
                                    se(nShift) = se(nShift - 1)
                                Next nShift
                                se(0) = GInputBox
                                Candidates = Join(se, "|")
                            End If
                            bDropDown = False
                            Exit For
                        End If
                    Next nLoop
                    If bDropDown Then
                        Candidates = GInputBox & "|" & Candidates
                    End If
                Else
                    If Len(Candidates) > 0 Then
                        If Candidates <> GInputBox Then
                            Candidates = GInputBox & "|" & Candidates
                        End If
                    Else
                        Candidates = GInputBox
                    End If
                End If
            End If
        End If
        If c <> Cursors.Default Then
            Cursor.Current = c
        End If

    End Function

    ''' <summary>
    ''' Builds and shows frmMsgBox in place of MsgBox: it chooses an icon, lays out the buttons for
    ''' the requested set, places the optional check box and maps the clicked button's Tag to a
    ''' MsgBoxResult.
    ''' </summary>
    Public Function GMsgBox(
        Optional ByVal Prompt As String = "",
        Optional ByVal Buttons As MsgBoxStyle = MsgBoxStyle.OkOnly,
        Optional ByVal title As String = "",
        Optional ByVal picKey As Image = Nothing,
        Optional VertPos As Integer = 0
    ) As MsgBoxResult

        ' While pubErrorOccurred is set, no box is shown and Ok is returned at once.
        If pubErrorOccurred Then
            GMsgBox = MsgBoxResult.Ok
            Exit Function
        End If

        Dim c As Cursor
        c = Cursor.Current
        If c <> Cursors.Default Then
            Cursor.Current = Cursors.Default
        End If

        Dim f As frmMsgBox
        Dim Button1 As Button, Button2 As Button
        Dim Button3 As Button, Button4 As Button
        Dim needbox As Single, needChk As Single, MarginLR As Single

        Dim nScale As Integer

        f = frmMsgBox
        If Len(title) = 0 Then
            If Len(pubDialogTitle) > 0 Then
                title = pubDialogTitle
            Else
                title = My.Application.Info.Title
            End If
        End If
        f.Text = title

        Dim uSize As Size
        Dim BIT As Bitmap
        Dim ia As ImageAttributes
        Dim clrkey As Color
        ' The top-left pixel's colour becomes transparent through the colour key, and the image is
        ' drawn over the form's back colour so keyed areas blend into the dialog.
        If TypeOf picKey Is Image Then
            uSize = picKey.Size
            BIT = New Bitmap(uSize.Width, uSize.Height)
            ia = New ImageAttributes
            clrkey = CType(picKey, Bitmap).GetPixel(0, 0)
            ia.SetColorKey(clrkey, clrkey)

            With Graphics.FromImage(BIT)
                .Clear(frmMsgBox.BackColor)
                .DrawImage(picKey, New Rectangle(0, 0, uSize.Width, uSize.Height), 0, 0, uSize.Width, uSize.Height, GraphicsUnit.Pixel, ia)
                .Dispose()
            End With

            f.Image1.Image = BIT
        Else
            ' The mask 112 keeps only the icon bits of Buttons. A value with no icon bits, or one
            ' given together with a custom image, gets no system icon here.
            Select Case Buttons And 112
                Case MsgBoxStyle.Critical
                    f.Image1.Image = SystemIcons.Hand.ToBitmap
                Case MsgBoxStyle.Question
                    f.Image1.Image = SystemIcons.Question.ToBitmap
                Case MsgBoxStyle.Exclamation
                    f.Image1.Image = SystemIcons.Exclamation.ToBitmap
                Case MsgBoxStyle.Information
                    f.Image1.Image = SystemIcons.Information.ToBitmap
                Case Else
                    f.Image1.Image = Nothing
            End Select
        End If

        nScale = pubScaleDPI
        pubScaleDPI = 0
        f.SetString(Prompt)
        pubScaleDPI = nScale

        ' The buttons are hidden first so that only those chosen below become visible.
        f.DesiredWidth += 8
        f.cmdOK.Visible = False
        f.cmdCancel.Visible = False
        f.cmdYes.Visible = False
        f.cmdNo.Visible = False
        f.cmdOptional.Visible = False

        Button1 = Nothing
        Button2 = Nothing
        Button3 = Nothing
        Button4 = Nothing

        ' A non-empty HelpHtml adds the help bit, which moves the selection into the 16384-plus
        ' cases that add cmdOptional.
        If Len(frmMsgBox.HelpHtml) > 0 Then
            Buttons = Buttons Or MsgBoxStyle.MsgBoxHelp
        End If

        ' The mask 16391 keeps the button-set bits plus the help bit. Each case sets a minimum
        ' width and centres the row. For YesNo at the 224 minimum, Button1.Left = (224 - 208) / 2
        ' = 8, and each next button sits C_NMAXSER + 8 further right.
        Select Case Buttons And 16391
            Case MsgBoxStyle.OkOnly
                Button1 = f.cmdOK
                If f.DesiredWidth < 116 Then f.DesiredWidth = 116
                Button1.Left = (f.DesiredWidth - C_NMAXSER) / 2
            Case 16384
                Button1 = f.cmdOK
                Button2 = f.cmdOptional
                If f.DesiredWidth < 224 Then f.DesiredWidth = 224
                Button1.Left = (f.DesiredWidth - (200 + 8)) / 2
                Button2.Left = (Button1.Left + C_NMAXSER + 8)
            Case MsgBoxStyle.OkCancel, MsgBoxStyle.AbortRetryIgnore, 16386, MsgBoxStyle.RetryCancel, 16389
                ' The form has no Abort, Retry or Ignore button, so those sets show OK and Cancel
                ' too, and give Ok or Cancel back.
                Button1 = f.cmdOK
                Button2 = f.cmdCancel
                If f.DesiredWidth < 224 Then f.DesiredWidth = 224
                Button1.Left = (f.DesiredWidth - (200 + 8)) / 2
                Button2.Left = (Button1.Left + C_NMAXSER + 8)
            Case 16385
                Button1 = f.cmdOK
                Button2 = f.cmdCancel
                Button3 = f.cmdOptional
                If f.DesiredWidth < 332 Then f.DesiredWidth = 332
                Button1.Left = (f.DesiredWidth - (200 + 8 + C_NMAXSER + 8)) / 2
                Button2.Left = (Button1.Left + C_NMAXSER + 8)
                Button3.Left = (Button2.Left + C_NMAXSER + 8)
            Case MsgBoxStyle.YesNo
                Button1 = f.cmdYes
                Button2 = f.cmdNo
                If f.DesiredWidth < 224 Then f.DesiredWidth = 224
                Button1.Left = (f.DesiredWidth - (200 + 8)) / 2
                Button2.Left = (Button1.Left + C_NMAXSER + 8)
            Case 16388
                Button1 = f.cmdYes
                Button2 = f.cmdNo
                Button3 = f.cmdOptional
                If f.DesiredWidth < 332 Then f.DesiredWidth = 332
                Button1.Left = (f.DesiredWidth - (200 + 8 + C_NMAXSER + 8)) / 2
                Button2.Left = (Button1.Left + C_NMAXSER + 8)
                Button3.Left = (Button2.Left + C_NMAXSER + 8)
            Case MsgBoxStyle.YesNoCancel
                Button1 = f.cmdYes
                Button2 = f.cmdNo
                Button3 = f.cmdCancel
                If f.DesiredWidth < 332 Then f.DesiredWidth = 332
                Button1.Left = (f.DesiredWidth - (200 + 8 + C_NMAXSER + 8)) / 2
                Button2.Left = (Button1.Left + C_NMAXSER + 8)
                Button3.Left = (Button2.Left + C_NMAXSER + 8)
            Case 16387
                Button1 = f.cmdYes
                Button2 = f.cmdNo
                Button3 = f.cmdCancel
                Button4 = f.cmdOptional
                If f.DesiredWidth < 440 Then f.DesiredWidth = 440
                Button1.Left = (f.DesiredWidth - (200 + 8 + C_NMAXSER + 8 + C_NMAXSER + 8)) / 2
                Button2.Left = (Button1.Left + C_NMAXSER + 8)
                Button3.Left = (Button2.Left + C_NMAXSER + 8)
                Button4.Left = (Button3.Left + C_NMAXSER + 8)
        End Select

        Button1.Top = f.ButtonTop
        Button1.Visible = True
        Button1.BringToFront()
        If Not Button2 Is Nothing Then
            Button2.Top = f.ButtonTop
            Button2.Visible = True
            Button2.BringToFront()
        End If
        If Not Button3 Is Nothing Then
            Button3.Top = f.ButtonTop
            Button3.Visible = True
            Button3.BringToFront()
        End If
        If Not Button4 Is Nothing Then
            Button4.Top = f.ButtonTop
            Button4.Visible = True
            Button4.BringToFront()
        End If

        f.Tag = ""

        ' When both default-button bits are set, the fourth button becomes the default; otherwise
        ' the single set bit picks button 2 or 3, and with none set it is button 1.
        If (Buttons And (MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.DefaultButton3)) = (MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.DefaultButton3) Then
            f.cmdDefault = Button4
        ElseIf (Buttons And MsgBoxStyle.DefaultButton2) Then
            f.cmdDefault = Button2
        ElseIf (Buttons And MsgBoxStyle.DefaultButton3) Then
            f.cmdDefault = Button3
        Else
            f.cmdDefault = Button1
        End If

        f.SetWidth(f.DesiredWidth)

        ' When the check box is hidden, its layout is skipped and the code goes straight to
        ' showing the box.
        If Not f.CheckBoxVisible Then GoTo msgbShow

        Dim sCheck As String
        With f
            sCheck = .chkFeedback.Text

            Dim g As Graphics
            g = .CreateGraphics()

            ' The width of one "W" serves as a gap, and the label plus seven extra "W"s estimates
            ' the space the check box needs.
            needbox = g.MeasureString("W", frmMsgBox.Font).Width

            needChk = g.MeasureString(sCheck & "WWWWWWW", frmMsgBox.Font).Width
            g.Dispose()

            If Not f.Image1.Image Is Nothing Then

                ' With an image, the check box is centred in the space right of the image, clamped
                ' so that it never starts left of the image plus one gap. Without an image, it is
                ' centred in the whole client width. In both cases it sits two check-box heights
                ' above the button row.
                MarginLR = (f.ClientRectangle.Width - f.Image1.Left - f.Image1.Width - needChk) / 2 - needbox
                If MarginLR < 0 Then MarginLR = 0.0!
                .chkFeedback.Location = New System.Drawing.Point(f.Image1.Left + f.Image1.Width + needbox + MarginLR, f.ButtonTop - f.chkFeedback.Height * 2)

            Else
                .chkFeedback.Location = New System.Drawing.Point((f.ClientRectangle.Width - needChk) / 2, f.ButtonTop - f.chkFeedback.Height * 2)

            End If
        End With

msgbShow:
        Dim frmShowOwner As Form

        With f
            frmShowOwner = Form.ActiveForm

            Application.DoEvents()
            .Centered = False
            CenterAlign(frmMsgBox, VertPos)

            ' The box is owned by the active form unless that form is the box itself. If showing
            ' with an owner throws, it falls back to an ownerless ShowDialog.
            If Form.ActiveForm IsNot Nothing AndAlso Form.ActiveForm IsNot My.Forms.m_frmMsgBox Then
                Try
                    .ShowDialog(Form.ActiveForm)
                Catch ex As Exception
                    .ShowDialog()
                End Try
            Else
                .ShowDialog()
            End If

            ' Help text and the check box are cleared after each use, so the next call starts
            ' without them.
            .SetHtmlHelp("")
            Application.DoEvents()

            If c IsNot Cursors.Default Then
                Cursor.Current = c
            End If

            ' The buttons report through Tag, which was cleared before showing. "OPTIONAL" returns
            ' LR_COPYFROMSOURCE, not a standard MsgBoxResult.
            Select Case .Tag
                Case "OK"
                    ReturnMsgBox = MsgBoxResult.Ok
                Case "CANCEL"
                    ReturnMsgBox = MsgBoxResult.Cancel
                Case "YES"
                    ReturnMsgBox = MsgBoxResult.Yes
                Case "NO"
                    ReturnMsgBox = MsgBoxResult.No
                Case "OPTIONAL"
                    ReturnMsgBox = LR_COPYFROMSOURCE
            End Select

            GMsgBox = ReturnMsgBox

            .chkFeedback.Visible = False
            .CheckBoxVisible = False
        End With
        f = Nothing

        If c <> Cursors.Default Then
            Cursor.Current = c
        End If

    End Function

    Public Function RButtonDown() As Boolean
        ' GetAsyncKeyState returns a negative value when the key is down at the moment of the
        ' call. This helper and the four below it test the current key state, not queued input.
        RButtonDown = (GetAsyncKeyState(Keys.RButton) < 0)
    End Function

    Public Function ShiftKeyDown() As Boolean
        ShiftKeyDown = (GetAsyncKeyState(Keys.ShiftKey) < 0)
    End Function

    Public Function CtrlKeyDown() As Boolean
        CtrlKeyDown = (GetAsyncKeyState(Keys.ControlKey) < 0)
    End Function

    Public Function AltKeyDown() As Boolean
        AltKeyDown = (GetAsyncKeyState(Keys.Menu) < 0)
    End Function

    Public Function EscKeyDown() As Boolean
        EscKeyDown = (GetAsyncKeyState(Keys.Escape) < 0)
    End Function

    ' ** ChooseRev() The inverse of Choose(). Returns the position of the value.
    Public Function ChooseRev(nFindValue As Object, ByVal ParamArray pm() As Object) As Integer
        Dim nLoop As Integer

        ' -1 means not found, and Nothing entries are skipped. With exactly one argument, that
        ' argument is searched as an indexed list; otherwise the arguments themselves are
        ' searched. ChooseRev(3, 5, 3, 7) returns 1.
        ChooseRev = -1
        If UBound(pm) = 0 Then
            For nLoop = 0 To UBound(pm(0))
                If pm(0)(nLoop) IsNot Nothing Then
                    If pm(0)(nLoop).Equals(nFindValue) Then
                        ChooseRev = nLoop
                        Exit For
                    End If
                End If
            Next nLoop
        Else
            For nLoop = 0 To UBound(pm)
                If pm(nLoop) IsNot Nothing Then
                    If pm(nLoop).Equals(nFindValue) Then
                        ChooseRev = nLoop
                        Exit For
                    End If
                End If
            Next nLoop
        End If
    End Function

End Module
