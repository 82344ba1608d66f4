' Resolves lookup expressions that pull text from other objects on a drawing page: parameter lists
' of function objects, table cells, and arbitrary properties of neighbouring objects. Each lookup
' first swaps the calling object for its MfCopySource, so a temporary copy searches the original's
' page and measures from the original's position. Among all matching objects the one whose centre
' is nearest the reference point wins; "N/A" means nothing matched and "Page N/A" means a named
' page was not found. Property values are read through CallByNameEx, and CopyTextOut renders a
' caption on a throwaway copy to capture its text. Small helpers grey out form controls and set up
' or reset the evaluator for numeric checks.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports System.Text
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D

Partial Module modMain

    ''' <summary>
    ''' Returns the parameter text of the function object (FIG_FUNC1 or FIG_FUNC2) nearest to who,
    ''' picked by name, optionally on another page given as "PAGE\NAME". The text after the first
    ''' comma selects the output: nothing gives the whole list, VALUES or NAMES gives one column,
    ''' and any other word returns the value of that named parameter.
    ''' </summary>
    Public Function GetFunctionParam(ByVal who As MfMake, ByVal s As String) As String

        Dim i As Integer
        Dim f1 As String
        Dim f2 As String
        Dim ptr As MfPageObj
        Dim m As MfMake

        GetFunctionParam = "N/A"
        ' Only the first comma splits the argument, so f1 is the object name and f2 is everything
        ' after it, both trimmed and upper-cased; f2 stays empty when there is no comma.
        i = InStr(s, ",")
        If i = 0 Then
            f1 = UCase(Trim(s))
        Else
            f1 = UCase(Trim(Left(s, i - 1)))
            f2 = UCase(Trim(Mid(s, i + 1)))
        End If
        'GetFunctionParam function1 [\function2]
        'GetFunctionParam function1 [\function2], values 
        'GetFunctionParam function1 [\function2], names 
        'GetFunctionParam function1 [\function2], Level=A
        ' choose nearest

        '---------------------------get the parameter(s)
        If InStr(f2, ",") = 0 Then
            ' This block runs only when f2 holds no further comma; otherwise the function returns
            ' "N/A" without searching.
            Dim pn As Integer
            Dim cx As Single
            Dim cy As Single
            Dim dist As Single
            Dim prevdist As Single
            Dim s1() As String
            If who.MfCopySource IsNot Nothing Then who = who.MfCopySource
            cx = who.CenterX()
            cy = who.CenterY()
            ' Starting distance is far larger than any page, so the first match always wins; the
            ' <= tests below let a later object at equal distance replace an earlier one.
            prevdist = 1.0E+33
            ' A backslash names a page, looked up through FindPage with the upper-cased page name,
            ' and the search moves to that page's object collection instead of who's own page.
            i = InStr(f1, "\")
            If i > 0 Then
                pn = FindPage(Left(f1, i - 1))
                If pn < 0 Then
                    GetFunctionParam = "Page N/A"
                    Exit Function
                End If
                f1 = Mid(f1, i + 1)
                ptr = MfCollection(pn)
            End If
            If ptr Is Nothing Then ptr = who.PageObject
            For Each m In ptr
                If m.FigType = FigTypeConstants.FIG_FUNC1 OrElse m.FigType = FigTypeConstants.FIG_FUNC2 Then
                    s = m.ObjectName
                    ' An unnamed function object that is the only child of its parent is matched
                    ' by the parent's name.
                    If Len(s) = 0 AndAlso m.HasParent AndAlso m.MfParent.ChildrenCount = 1 Then s = m.MfParent.ObjectName
                    If UCase(s) = f1 Then
                        s = Trim(m.LoopStr)
                        ' Parameters are read only from a LoopStr that starts with "{" and has a
                        ' closing "}"; anything after the brace is ignored.
                        If Left(s, 1) = "{" Then
                            i = InStr(s, "}")
                            If i Then
                                ' Example: LoopStr "{a=1: b=2} x" gives s = "a=1:b=2", since
                                ' spaces are removed and the list is ":"-separated name=value
                                ' pairs.
                                s = Replace(Mid(Left(s, i - 1), 2), " ", "")
                                dist = Math.Sqrt((((m.CenterX - cx) ^ 2) + ((m.CenterY - cy) ^ 2)))
                                If Len(f2) Then
                                    ' For "a=1:b=2", VALUES yields "1<BR>2" and NAMES yields
                                    ' "a<BR>b"; entries without "=" pass through unchanged.
                                    If f2 = "VALUES" Then
                                        If dist <= prevdist Then
                                            prevdist = dist
                                            Dim z As Integer
                                            s1 = Split(s, ":")
                                            For z = 0 To UBound(s1)
                                                i = InStr(s1(z), "=")
                                                If i > 0 Then s1(z) = Trim(Mid(s1(z), i + 1))
                                            Next
                                            GetFunctionParam = Join(s1, "<BR>")
                                        End If
                                    ElseIf f2 = "NAMES" Then
                                        If dist <= prevdist Then
                                            prevdist = dist
                                            Dim z As Integer
                                            s1 = Split(s, ":")
                                            For z = 0 To UBound(s1)
                                                i = InStr(s1(z), "=")
                                                If i > 0 Then s1(z) = Trim(Left(s1(z), i - 1))
                                            Next
                                            GetFunctionParam = Join(s1, "<BR>")
                                        End If
                                    Else 'look for particular value
                                        ' Looks for an entry whose upper-cased text starts with f2
                                        ' followed by "=", so the name match ignores case; only
                                        ' the first such entry per object is used, and the
                                        ' distance is recorded only when a match exists.
                                        Dim z As Integer
                                        s1 = Split(s, ":")
                                        For z = 0 To UBound(s1)
                                            If InStr(UCase(s1(z)), f2 & "=") = 1 Then
                                                If dist <= prevdist Then
                                                    prevdist = dist
                                                    ' Skips the name and the "=" sign: for f2 = "B" and
                                                    ' entry "b=2", Mid from position 3 returns "2".
                                                    GetFunctionParam = Mid(s1(z), Len(f2) + 2)
                                                End If
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Else
                                    ' With no selector the whole list is returned for display,
                                    ' e.g. "a=1:b=2" becomes "a = 1<BR>b = 2".
                                    If dist <= prevdist Then
                                        prevdist = dist
                                        GetFunctionParam = Replace(Replace(s, ":", "<BR>"), "=", " = ")
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next m
        End If

    End Function

    ''' <summary>
    ''' Returns cell text from the named table object nearest to who. The argument is "[PAGE\]NAME,
    ''' rows, cols[, asTable]", where rows and cols are evaluated expressions, each either one index
    ''' or "first:last", counted from 1.
    ''' </summary>
    Public Function GetTableCell(ByVal who As MfMake, ByVal s As String) As String
        '"GetTableData function, row,coll"
        GetTableCell = "N/A"
        Dim s1() As String
        Dim i As Integer
        Dim j As Integer
        Dim firstrow As Integer, lastrow As Integer, firstcol As Integer, lastcol As Integer
        Dim tablerows As Integer, tablecols As Integer
        Dim asTable As Boolean
        Dim pn As Integer
        Dim ptr As MfPageObj
        s1 = Split(s, ",")
        ' Fewer than three comma-separated fields leaves "N/A"; a comma inside an expression also
        ' splits the field.
        If UBound(s1) < 2 Then Exit Function
        s1(0) = s1(0).Trim().ToUpper()
        'get rows
        i = InStr(s1(1), ":")
        ' Each bound goes through Eval and is truncated to Integer by CInt, so "1+1" selects row
        ' 2.
        If i = 0 Then
            firstrow = CInt(Eval(s1(1)).Real)
            lastrow = firstrow
        Else
            firstrow = CInt(Eval(Left(s1(1), i - 1)).Real)
            lastrow = CInt(Eval(Mid(s1(1), i + 1)).Real)
        End If
        'get columns
        i = InStr(s1(2), ":")
        If i = 0 Then
            firstcol = CInt(Eval(s1(2)).Real)
            lastcol = firstcol
        Else
            firstcol = CInt(Eval(Left(s1(2), i - 1)).Real)
            lastcol = CInt(Eval(Mid(s1(2), i + 1)).Real)
        End If
        ' Any bound below 1 aborts with "N/A"; upper bounds are checked against each table's real
        ' size later.
        If firstrow < 1 OrElse firstcol < 1 OrElse lastrow < 1 OrElse lastcol < 1 Then Exit Function
        ' The flag is read only when there are exactly four fields, and CellTextEx receives its
        ' negation.
        If UBound(s1) = 3 Then
            asTable = Eval(s1(3)).Real
        End If
        If who.MfCopySource IsNot Nothing Then who = who.MfCopySource
        i = InStr(s1(0), "\")
        If i > 0 Then
            pn = FindPage(Left(s1(0), i - 1))
            If pn < 0 Then
                GetTableCell = "Page N/A"
                Exit Function
            End If
            s1(0) = Mid(s1(0), i + 1)
            ptr = MfCollection(pn)
        End If
        If ptr Is Nothing Then ptr = who.PageObject

        'the table returned from GetTableData is likely to be different from the actual table because we may have some missing cells,
        'Here we use this table, but need to add any cells that are defined in XSHeet but missing in the returned table.
        Dim t1 As XSheet
        t1 = New XSheet
        Dim cx As Single
        Dim cy As Single
        ' --- At least an initial value is required
        cx = who.CenterX()
        cy = who.CenterY()
        ' Set distance and row/column to be initially too high and
        ' values of row/column to be passed ByRef to other routines not set
        Dim dist As Single
        Dim prevdist As Single
        prevdist = 1.0E+33
        Dim m As MfMake
        Dim sb As New System.Text.StringBuilder()
        For Each m In ptr
            ' Only fundamental table objects whose upper-cased name equals the requested name are
            ' candidates.
            If m.FigType = FigTypeConstants.FIG_FUNDAMENTAL AndAlso m.FundType = FUND_TABLE AndAlso UCase(m.ObjectName) = s1(0) Then
                ' The same XSheet is reused for each candidate, so it is reset and put in table
                ' mode before GetTableData fills it and reports the table's row and column counts.
                t1.Clear(1, 1, False)
                t1.TableMode = True
                GetTableData(m, tablerows, tablecols, t1)
                ' A table that cannot hold the whole requested range is skipped, so a smaller but
                ' nearer table never wins.
                If firstrow <= tablerows AndAlso firstcol <= tablecols AndAlso lastrow <= tablerows AndAlso lastcol <= tablecols Then
                    dist = Math.Sqrt((((m.CenterX - cx) ^ 2) + ((m.CenterY - cy) ^ 2)))
                    If dist <= prevdist Then
                        prevdist = dist
                        ' The four branches cover a single cell, a column range, a row range and a
                        ' block; each range branch runs only when its bounds differ, so the
                        ' Math.Sign step is never zero.
                        If firstrow = lastrow AndAlso firstcol = lastcol Then
                            GetTableCell = t1.CellTextEx(firstrow - 1, firstcol - 1, Not asTable)
                        ElseIf firstrow <> lastrow AndAlso firstcol = lastcol Then
                            sb.Clear()
                            ' The signed step also allows reversed ranges: rows "3:1" visit 3, 2,
                            ' 1 in that order; indices are shifted by one because the sheet counts
                            ' from 0.
                            For i = firstrow To lastrow Step Math.Sign(lastrow - firstrow)
                                If i <> firstrow Then sb.Append("<BR>")
                                sb.Append(t1.CellTextEx(i - 1, firstcol - 1, Not asTable))
                            Next
                            GetTableCell = sb.ToString()
                        ElseIf firstrow = lastrow AndAlso firstcol <> lastcol Then
                            sb.Clear()
                            For j = firstcol To lastcol Step Math.Sign(lastcol - firstcol)
                                If j <> firstcol Then sb.Append("<TAB>")
                                sb.Append(t1.CellTextEx(firstrow - 1, j - 1, Not asTable))
                            Next
                            GetTableCell = sb.ToString()
                        Else
                            ' Example: rows "1:2" and cols "2:3" give
                            ' "R1C2<TAB>R1C3<BR>R2C2<TAB>R2C3", with <BR> between rows and <TAB>
                            ' between cells.
                            sb.Clear()
                            For i = firstrow To lastrow Step Math.Sign(lastrow - firstrow)
                                If i <> firstrow Then sb.Append("<BR>")
                                For j = firstcol To lastcol Step Math.Sign(lastcol - firstcol)
                                    If j <> firstcol Then sb.Append("<TAB>")
                                    sb.Append(t1.CellTextEx(i - 1, j - 1, Not asTable))
                                Next
                            Next
                            GetTableCell = sb.ToString()
                        End If
                    End If
                End If
                ' Clearing again after each candidate leaves the sheet small between tables.
                t1.Clear(1, 1, False)
            End If
        Next m
    End Function

    ''' <summary>
    ''' Returns the value of property or method w from the nearest object lying above mRef, meaning
    ''' its MaxY does not exceed mRef.MinY and its X span overlaps mRef's, touching edges included.
    ''' Distance is measured from the point (CenterX, MinY) of mRef; "N/A" if no candidate returns
    ''' non-empty text.
    ''' </summary>
    Public Function FindPropUp(ByVal mRef As MfMake, ByVal w As String) As String
        Dim m As MfMake
        Dim dist As Single
        Dim prevdist As Single
        Dim s As String
        If mRef.MfCopySource IsNot Nothing Then mRef = mRef.MfCopySource
        Dim cx As Single = mRef.CenterX
        Dim cmax As Single = mRef.MinY
        FindPropUp = "N/A"
        prevdist = 1.0E+33
        If mRef.PageObject IsNot Nothing Then
            For Each m In mRef.PageObject
                ' Candidates are top-level objects or direct children of a plain group (FundType
                ' empty), never mRef itself; for X spans 10..20 and 20..30 the overlap test passes
                ' because the edges touch.
                If If(m.HasParent, m.MfParent.FigType = FigTypeConstants.FIG_GROUP AndAlso m.MfParent.FundType = "", True) AndAlso m IsNot mRef AndAlso m.MaxY <= cmax AndAlso (m.MaxX >= mRef.MinX And mRef.MaxX >= m.MinX) Then
                    ' A group holding a single child is queried through that child, so a wrapped
                    ' object still answers for itself.
                    If m.FigType = FigTypeConstants.FIG_GROUP AndAlso m.ChildrenCount = 1 Then
                        s = CallByNameEx(m.Children(1), w)
                    Else
                        s = CallByNameEx(m, w)
                    End If
                    ' Objects that return empty text, including those without the member, are
                    ' ignored and do not block a farther object.
                    If s <> "" Then
                        dist = Math.Sqrt((((m.CenterX - cx) ^ 2) + ((m.CenterY - cmax) ^ 2)))
                        If dist <= prevdist Then
                            FindPropUp = s
                            prevdist = dist
                        End If
                    End If
                End If
            Next m
        End If
    End Function

    ''' <summary>
    ''' Mirror of FindPropUp for objects below mRef: their MinY must be at least mRef.MaxY, with
    ''' overlapping X spans, and distance runs from (CenterX, MaxY) of mRef.
    ''' </summary>
    Public Function FindPropDown(ByVal mRef As MfMake, ByVal w As String) As String
        Dim m As MfMake
        Dim dist As Single
        Dim prevdist As Single
        Dim s As String
        If mRef.MfCopySource IsNot Nothing Then mRef = mRef.MfCopySource
        Dim cx As Single = mRef.CenterX
        Dim cmax As Single = mRef.MaxY
        FindPropDown = "N/A"
        prevdist = 1.0E+33
        If mRef.PageObject IsNot Nothing Then
            For Each m In mRef.PageObject
                If If(m.HasParent, m.MfParent.FigType = FigTypeConstants.FIG_GROUP AndAlso m.MfParent.FundType = "", True) AndAlso m IsNot mRef AndAlso m.MinY >= cmax AndAlso (m.MaxX >= mRef.MinX And mRef.MaxX >= m.MinX) Then
                    If m.FigType = FigTypeConstants.FIG_GROUP AndAlso m.ChildrenCount = 1 Then
                        s = CallByNameEx(m.Children(1), w)
                    Else
                        s = CallByNameEx(m, w)
                    End If
                    If s <> "" Then
                        dist = Math.Sqrt((((m.CenterX - cx) ^ 2) + ((m.CenterY - cmax) ^ 2)))
                        If dist <= prevdist Then
                            FindPropDown = s
                            prevdist = dist
                        End If
                    End If
                End If
            Next m
        End If
    End Function

    ''' <summary>
    ''' Mirror of FindPropUp for objects to the left: their MaxX must not exceed mRef.MinX, their Y
    ''' spans must overlap mRef's, and distance runs from (MinX, CenterY) of mRef.
    ''' </summary>
    Public Function FindPropLeft(ByVal mRef As MfMake, ByVal w As String) As String
        Dim m As MfMake
        Dim dist As Single
        Dim prevdist As Single
        Dim s As String
        If mRef.MfCopySource IsNot Nothing Then mRef = mRef.MfCopySource
        Dim cx As Single = mRef.MinX
        Dim cmax As Single = mRef.CenterY
        FindPropLeft = "N/A"
        prevdist = 1.0E+33
        If mRef.PageObject IsNot Nothing Then
            For Each m In mRef.PageObject
                If If(m.HasParent, m.MfParent.FigType = FigTypeConstants.FIG_GROUP AndAlso m.MfParent.FundType = "", True) AndAlso m IsNot mRef AndAlso m.MaxX <= cx AndAlso (m.MaxY >= mRef.MinY And mRef.MaxY >= m.MinY) Then
                    If m.FigType = FigTypeConstants.FIG_GROUP AndAlso m.ChildrenCount = 1 Then
                        s = CallByNameEx(m.Children(1), w)
                    Else
                        s = CallByNameEx(m, w)
                    End If
                    If s <> "" Then
                        dist = Math.Sqrt((((m.CenterX - cx) ^ 2) + ((m.CenterY - cmax) ^ 2)))
                        If dist <= prevdist Then
                            FindPropLeft = s
                            prevdist = dist
                        End If
                    End If
                End If
            Next m
        End If
    End Function
    ''' <summary>
    ''' Mirror of FindPropLeft for objects to the right: their MinX must be at least mRef.MaxX, with
    ''' overlapping Y spans, and distance runs from (MaxX, CenterY) of mRef.
    ''' </summary>
    Public Function FindPropRight(ByVal mRef As MfMake, ByVal w As String) As String
        Dim m As MfMake
        Dim dist As Single
        Dim prevdist As Single
        Dim s As String
        If mRef.MfCopySource IsNot Nothing Then mRef = mRef.MfCopySource
        Dim cx As Single = mRef.MaxX
        Dim cmax As Single = mRef.CenterY
        FindPropRight = "N/A"
        prevdist = 1.0E+33
        If mRef.PageObject IsNot Nothing Then
            For Each m In mRef.PageObject
                If If(m.HasParent, m.MfParent.FigType = FigTypeConstants.FIG_GROUP AndAlso m.MfParent.FundType = "", True) AndAlso m IsNot mRef AndAlso m.MinX >= cx AndAlso (m.MaxY >= mRef.MinY And mRef.MaxY >= m.MinY) Then
                    If m.FigType = FigTypeConstants.FIG_GROUP AndAlso m.ChildrenCount = 1 Then
                        s = CallByNameEx(m.Children(1), w)
                    Else
                        s = CallByNameEx(m, w)
                    End If
                    If s <> "" Then
                        dist = Math.Sqrt((((m.CenterX - cx) ^ 2) + ((m.CenterY - cmax) ^ 2)))
                        If dist <= prevdist Then
                            FindPropRight = s
                            prevdist = dist
                        End If
                    End If
                End If
            Next m
        End If
    End Function


    ''' <summary>
    ''' Searches only mRef's siblings under the same parent, measuring from mRef's centre; without a
    ''' parent the result is "N/A".
    ''' </summary>
    Public Function FindPropGroup(ByVal mRef As MfMake, ByVal w As String) As String
        Dim m As MfMake
        Dim m1 As MfMake
        Dim dist As Single
        Dim prevdist As Single
        Dim s As String
        If mRef.MfCopySource IsNot Nothing Then mRef = mRef.MfCopySource
        Dim cx As Single = mRef.CenterX
        Dim cy As Single = mRef.CenterY
        FindPropGroup = "N/A"
        prevdist = 1.0E+33
        If mRef.HasParent Then
            For Each m In mRef.MfParent.Children
                If m IsNot mRef Then
                    ' A sibling that is a plain group is opened one level and its children compete
                    ' instead of the group itself, each unwrapped if it is a single-child group.
                    If m.FigType = FigTypeConstants.FIG_GROUP AndAlso m.FundType = "" Then
                        For Each m1 In m.Children
                            If m1.FigType = FigTypeConstants.FIG_GROUP AndAlso m1.ChildrenCount = 1 Then
                                s = CallByNameEx(m1.Children(1), w)
                            Else
                                s = CallByNameEx(m1, w)
                            End If
                            If s <> "" Then
                                dist = Math.Sqrt((((m1.CenterX - cx) ^ 2) + ((m1.CenterY - cy) ^ 2)))
                                If dist <= prevdist Then
                                    FindPropGroup = s
                                    prevdist = dist
                                End If
                            End If
                        Next m1
                    Else
                        If m.FigType = FigTypeConstants.FIG_GROUP AndAlso m.ChildrenCount = 1 Then
                            s = CallByNameEx(m.Children(1), w)
                        Else
                            s = CallByNameEx(m, w)
                        End If
                        If s <> "" Then
                            dist = Math.Sqrt((((m.CenterX - cx) ^ 2) + ((m.CenterY - cy) ^ 2)))
                            If dist <= prevdist Then
                                FindPropGroup = s
                                prevdist = dist
                            End If
                        End If
                    End If
                End If
            Next m
        End If
    End Function


    ''' <summary>
    ''' Reads member w from the nearest other object. With "NAME, member" the search targets objects
    ''' of that name, optionally on "PAGE\NAME"; otherwise it targets objects whose bounding box
    ''' overlaps mRef's.
    ''' </summary>
    Public Function FindProp(ByVal mRef As MfMake, ByVal w As String) As String
        If mRef.MfCopySource IsNot Nothing Then mRef = mRef.MfCopySource
        Dim m As MfMake
        Dim dist As Single
        Dim prevdist As Single
        Dim s As String
        Dim cx As Single = mRef.CenterX
        Dim cy As Single = mRef.CenterY
        FindProp = "N/A"
        prevdist = 1.0E+33
        ' Only the first comma separates the object name from the member text; the name is
        ' upper-cased and compared with each upper-cased ObjectName.
        Dim i As Integer = InStr(w, ",")
        If i > 0 Then 'specific named object
            Dim pn As Integer
            Dim item As String = UCase(Left(w, i - 1))
            w = Trim(Mid(w, i + 1))
            Dim ptr As MfPageObj
            i = InStr(item, "\")
            If i > 0 Then
                pn = FindPage(Left(item, i - 1))
                If pn < 0 Then
                    FindProp = "Page N/A"
                    Exit Function
                End If
                item = Mid(item, i + 1)
                ptr = MfCollection(pn)
            End If
            If ptr Is Nothing Then ptr = mRef.PageObject
            If ptr IsNot Nothing Then
                For Each m In ptr
                    ' In the named search any object with that name counts, whatever its parent,
                    ' and single-child groups are queried directly rather than through their
                    ' child.
                    If m IsNot mRef AndAlso UCase(m.ObjectName) = item Then
                        s = CallByNameEx(m, w)
                        If s <> "" Then
                            dist = Math.Sqrt((((m.CenterX - cx) ^ 2) + ((m.CenterY - cy) ^ 2)))
                            If dist <= prevdist Then
                                FindProp = s
                                prevdist = dist
                            End If
                        End If
                    End If
                Next m
            End If
        Else 'any object('s)
            ' --- At least an initial value is required

            If mRef.PageObject IsNot Nothing Then
                For Each m In mRef.PageObject
                    ' Without a name, a candidate must overlap mRef on both axes and pass the same
                    ' top-level or plain-group-child rule as the directional searches.
                    If If(m.HasParent, m.MfParent.FigType = FigTypeConstants.FIG_GROUP AndAlso m.MfParent.FundType = "", True) AndAlso m IsNot mRef AndAlso m.MaxX >= mRef.MinX And mRef.MaxX >= m.MinX AndAlso (m.MaxY >= mRef.MinY And mRef.MaxY >= m.MinY) Then
                        If m.FigType = FigTypeConstants.FIG_GROUP And m.ChildrenCount = 1 Then
                            s = CallByNameEx(m.Children(1), w)
                        Else
                            s = CallByNameEx(m, w)
                        End If
                        If s <> "" Then
                            dist = Math.Sqrt((((m.CenterX - cx) ^ 2) + ((m.CenterY - cy) ^ 2)))
                            If dist <= prevdist Then
                                FindProp = s
                                prevdist = dist
                            End If
                        End If
                    End If
                Next m
            End If
        End If
    End Function

    ''' <summary>
    ''' Reads member w of m through late binding, first as a property get and, if that yields empty
    ''' text, as a method call; all runtime errors are suppressed and cleared, so an unknown member
    ''' gives empty text instead of an exception.
    ''' </summary>
    Public Function CallByNameEx(ByVal m As MfMake, ByVal w As String) As String
        On Error Resume Next
        Dim i As Integer, j As Integer
        Dim x As String
        ' A trailing ")" means an index: "Text(2)" calls member Text with argument 2; Val reads
        ' the leading number, so a non-numeric index becomes 0, and ")" without "(" returns
        ' nothing.
        If Right(w, 1) = ")" Then 'need to see if there is a value in parenthesis
            i = InStr(w, "(")
            If i = 0 Then Exit Function
            j = CInt(Val(Mid(Left(w, Len(w) - 1), i + 1)))
            w = Left(w, i - 1)
            x = CallByName(m, w, vbGet, j)
            If x = "" Then x = CallByName(m, w, vbMethod, j)
        Else
            x = CallByName(m, w, vbGet)
            If x = "" Then x = CallByName(m, w, vbMethod)
        End If
        If Err.Number Then Err.Clear()
        CallByNameEx = x

    End Function
    ''' <summary>
    ''' Renders caption w as a standalone string object copied from m and returns the text that the
    ''' render leaves in sCopyFaceText, drawing into a memory device context compatible with the
    ''' screen.
    ''' </summary>
    Public Function CopyTextOut(ByVal m As MfMake, ByVal w As String) As String
        Dim hdc As Integer = CreateCompatibleDC(0)
        Dim pPnts(,) As Single
        Dim pTypes() As Byte
        Dim ptsCount As Integer
        ' The global capture flag and buffer are saved and restored around the render, so a
        ' caption that itself triggers CopyTextOut during rendering does not lose the outer call's
        ' captured text.
        Dim bc As Boolean = bCopyFaceText
        Dim sc As String = sCopyFaceText
        bCopyFaceText = True
        sCopyFaceText = ""
        Dim mm As MfMake
        mm = New MfMake
        ' Pointing the copy's MfCopySource at m makes lookups inside the caption resolve against
        ' m's page and position rather than the unplaced temporary copy.
        mm.MfCopySource = m
        m.CopyObject(mm, False, True)
        mm.FigType = FigTypeConstants.FIG_FUNDAMENTAL
        mm.FundType = FUND_STRINGALONE
        mm.Caption = w
        ' The context is deleted right after rendering; the captured text is read before the
        ' globals are restored.
        mm.Render(hdc, pPnts, pTypes, ptsCount, False)
        DeleteDC(hdc)
        CopyTextOut = sCopyFaceText
        sCopyFaceText = sc
        bCopyFaceText = bc
    End Function

    ''' <summary>
    ''' Shows a control as enabled or disabled using system colours. Labels change only their text
    ''' colour and keep Enabled unchanged, combo boxes also switch background colour, and any other
    ''' control only toggles Enabled.
    ''' </summary>
    Public Sub EnableControl(ByVal l As System.Windows.Forms.Control, ByVal b As Boolean)
        If b Then
            If TypeOf l Is System.Windows.Forms.Label Then
                l.ForeColor = System.Drawing.SystemColors.ControlText
            ElseIf TypeOf l Is System.Windows.Forms.ComboBox Then
                l.Enabled = True
                l.ForeColor = System.Drawing.SystemColors.WindowText
                l.BackColor = System.Drawing.SystemColors.Window
            ElseIf TypeOf l Is System.Windows.Forms.CheckBox Then
                l.Enabled = True
                l.ForeColor = System.Drawing.SystemColors.ControlText
            Else
                l.Enabled = True
            End If
        Else
            If TypeOf l Is System.Windows.Forms.Label Then
                l.ForeColor = System.Drawing.SystemColors.GrayText
            ElseIf TypeOf l Is System.Windows.Forms.ComboBox Then
                l.Enabled = False
                l.ForeColor = System.Drawing.SystemColors.GrayText
                l.BackColor = System.Drawing.SystemColors.Control
            ElseIf TypeOf l Is System.Windows.Forms.CheckBox Then
                l.Enabled = False
                l.ForeColor = System.Drawing.SystemColors.GrayText
            Else
                l.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prepares the evaluator for testing whether input is numeric: variables are cleared,
    ''' evaluation errors are not shown, and undefined names raise an error. Pair every call with
    ''' EndCheckNumeric.
    ''' </summary>
    Public Sub StartCheckNumeric()
        VarClear()
        SetEvalErrorMode(EvalErrorMode.EEM_NoShow)
        SetAllowUndefined(AllowUndefinedMode.AUD_RaiseError)
    End Sub

    ''' <summary>
    ''' Restores the default error display and the default handling of undefined names set aside by
    ''' StartCheckNumeric; variables cleared there are not restored.
    ''' </summary>
    Public Sub EndCheckNumeric()
        SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)
        SetAllowUndefined(AllowUndefinedMode.AUD_DefaultAllow)
    End Sub

End Module
