' 英単語専用スペルチェッカー

Public Class SpellChecker

    ''' <summary>
    ''' Words in a 1-based Collection, kept in ascending order with no duplicates when added through
    ''' AddWord; Find's binary search depends on that order.
    ''' </summary>
    Private cWords As New Collection

    ''' <summary>
    ''' Returns True after writing each non-empty word on its own line; on any error it shows a
    ''' message and returns the default False.
    ''' </summary>
    Public Function SaveDictionary(ByVal fdic As String) As Boolean

        On Error GoTo ErrorHandler

        Dim i As Integer
        Dim w As Object
        ' 辞書保存
        i = FreeFile()
        ' Output mode replaces any existing file contents.
        FileOpen(i, fdic, OpenMode.Output)
        For Each w In cWords
            If Len(w) > 0 Then
                PrintLine(i, w)
            End If
        Next
        FileClose(i)

        SaveDictionary = True
        Exit Function

ErrorHandler:  '*** エラー補足処理 ***
        ' Error 75 on an existing file marked read-only gets a specific message; any other error
        ' shows its own description.
        If Err.Number = 75 AndAlso System.IO.File.Exists(fdic) AndAlso (System.IO.File.GetAttributes(fdic) And System.IO.FileAttributes.ReadOnly) <> 0 Then
            GMsgBox(fdic & "<BR 2>は書込み禁止です。", vbExclamation, "", Nothing, 0)
        Else
            GMsgBox(fdic & "<BR 2>" & Err.Description, vbExclamation, "", Nothing, 0)
            ' Reset closes every file opened with FileOpen, including the handle left open when a
            ' write fails.
            FileSystem.Reset()
        End If

    End Function

    ''' <summary>
    ''' A missing file is not an error: it returns True with nothing loaded.
    ''' </summary>
    Public Function LoadDictionary(ByVal fdic As String, ByVal bSort As Boolean) As Boolean

        On Error GoTo ErrorHandler

        Dim i As Integer
        Dim s As String
        ' 辞書読み込み
        If System.IO.File.Exists(fdic) Then
            i = FreeFile()
            FileOpen(i, fdic, OpenMode.Input)
            Do Until EOF(i)
                s = LineInput(i)
                ' With bSort, each line goes through AddWord, which sorts and drops duplicates;
                ' otherwise lines are appended as they are, so the file must already be sorted and
                ' unique for Find to work.
                If bSort Then
                    AddWord(s)
                Else
                    cWords.Add(s)
                End If
            Loop
            FileClose(i)
        End If

        LoadDictionary = True
        Exit Function

ErrorHandler:  '*** エラー補足処理 ***
        GMsgBox(Err.Description, vbExclamation, "", Nothing, 0)
        FileSystem.Reset()

    End Function

    ''' <summary>
    ''' Returns False without adding when w is already present, otherwise inserts it at its sorted
    ''' position and returns True.
    ''' </summary>
    Public Function AddWord(ByVal w As String) As Boolean
        ' 単語追加

        ' 連想配列 cWords に単語を追加する。
        ' 添字は小文字に限る。

        Dim i As Integer        ' < cWords の始点
        Dim j As Integer        ' > cWords の終点
        Dim k As Integer        ' i < k < j

        ' 二分探索法により挿入位置を決定する。
        i = 1
        j = cWords.Count
        If j = 0 Then
            ' 最初の単語
            cWords.Add(w)
            AddWord = True
            Exit Function
        End If

        Do
            ' Once i and j are adjacent or equal, w is placed before i, before j, or after j; the
            ' last case covers a new largest word and, with one entry (i = j = 1), anything after
            ' it.
            If j - i <= 1 Then
                ' 終了条件
                If w < CStr(cWords(i)) Then
                    ' (i-1)番目と i 番目の間に挿入
                    cWords.Add(w, , i)
                    AddWord = True
                ElseIf w = CStr(cWords(i)) Then
                    ' 重複単語発見
                    AddWord = False
                ElseIf w < CStr(cWords(j)) Then
                    ' i 番目と j 番目の間に挿入
                    cWords.Add(w, , j)
                    AddWord = True
                ElseIf w = CStr(cWords(j)) Then
                    ' 重複単語発見
                    AddWord = False
                Else
                    ' (j+1)番目に追加
                    cWords.Add(w, , , j)
                    AddWord = True
                End If
                Exit Do
            Else
                ' cWords[i] < cWords[k] < cWords[j]
                k = (i + j) \ 2
                ' A word equal to cWords(k) moves i, so a duplicate ends at a bound and is caught
                ' there.
                If w < CStr(cWords(k)) Then
                    ' 新しいj
                    j = k
                Else
                    ' 新しいi
                    i = k
                End If
            End If
        Loop

    End Function

    ''' <summary>
    ''' The first search is exact. A miss is retried in lower case, so "The" matches a stored "the",
    ''' while a stored "Paris" matches only "Paris".
    ''' </summary>
    Public Function Find(ByVal w As String) As Boolean
        ' 単語検索

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim bFound As Boolean

        ' 二分探索法により単語を検索する。
        i = 1 : j = cWords.Count
        If j = 0 Then
            ' 登録単語なし
            Find = False
            Exit Function
        End If

        Do
            ' Both bounds are tested because the search stops with up to two candidates left.
            If j - i <= 1 Then
                If w = CStr(cWords(i)) Then
                    ' 単語発見
                    bFound = True
                End If
                If w = CStr(cWords(j)) Then
                    ' 単語発見
                    bFound = True
                End If
                Exit Do
            Else
                ' cWords[i] <= cWords[k] <= cWords[j]
                k = (i + j) \ 2
                If w < CStr(cWords(k)) Then
                    j = k
                Else
                    i = k
                End If
            End If
        Loop

        If Not bFound Then
            ' The retry runs only when lower-casing changes w.
            If LCase$(w) <> w Then
                ' すべて小文字の単語のみが辞書に登録されている。
                ' 先の検索で w が見つからなかったときは、すべて小文字に変換してから
                ' 辞書検索する。
                w = LCase$(w)
                i = 1 : j = cWords.Count
                Do
                    If j - i <= 1 Then
                        If w = CStr(cWords(i)) Then
                            ' 単語発見
                            bFound = True
                        End If
                        If w = CStr(cWords(j)) Then
                            ' 単語発見
                            bFound = True
                        End If
                        Exit Do
                    Else
                        ' cWords[i] <= cWords[k] <= cWords[j]
                        k = (i + j) \ 2
                        If w < CStr(cWords(k)) Then
                            j = k
                        Else
                            i = k
                        End If
                    End If
                Loop
            End If
        End If

        ' 戻り値
        Find = bFound

    End Function

End Class
