' Handles the output button: it checks the destination folder and the WebView's current page, runs
' a script to read the page text, and cuts that text into order blocks at the EncodedText15 and
' EncodedText16 markers. Each block's lines pass through a step machine kept in
' _formState.ParseStep, which fills _pageEntries from index 1 up: step 0 waits for a date, step 1
' for a total, and step 2 collects item name and value lines. The filled entries are then written
' as HTML, CSV or plain text, chosen by the radio buttons, into one file whose path BuildPagePath
' builds from the folder, the first order's year and _formState.SourceUri.
' _formState.IsSaveRunning and SetSaveButtonBusy bracket the run, and the handled exits after the
' re-entry check clear both. Option Compare Text makes = and Select Case on strings
' case-insensitive, while the .NET methods used throughout (IndexOf, Contains, StartsWith, Equals)
' keep their own ordinal comparison.
Option Compare Text

Imports System.IO
Imports System.Net
Imports System.Text

Partial Public Class HistoryForm
    Inherits Form

    ''' <summary>
    ''' Async Sub running on the UI thread: each Await hands control back to the message loop, so
    ''' the button can be clicked again while the page is being read. That is why the busy state is
    ''' set before the first Await and why the guard below is checked first.
    ''' </summary>
    Private Async Sub ButtonOUT_Click(sender As Object, e As EventArgs)

        ' IsSaveRunning guards against re-entry. Once the path check passes it is True, and every
        ' exit resets it. Without it, a second click during an Await would start a second run
        ' over the same _pageEntries.
        If _formState.IsSaveRunning Then Exit Sub

        ' The busy state is switched on before the folder check, so each early exit below has to
        ' call SetSaveButtonBusy(False) itself to restore the button.
        SetSaveButtonBusy(True)

        ' Clearing the result label first stops a message from an earlier run from standing beside
        ' the outcome of this one.
        LabelOutPutResult.Text = ""

        ' ParseStep is shared form state, and a run that aborted in the middle of a block could
        ' have left it at 1 or 2. Resetting it here makes parsing start by looking for a date.
        _formState.ParseStep = 0
        ' _orderCount is both the number of orders accepted so far and the index of the entry
        ' being filled. _rowCount counts date-marker hits and carries over from line to line.
        Dim _orderCount As Integer = 0
        Dim _rowCount As Integer = 0

        ' Cleared so that OutputFileName only ever names a file written by this run.
        _formState.OutputFileName = ""

        ' Slot 0 is created but never filled; orders occupy slots 1 to _orderCount. A Length of 1
        ' after parsing therefore means no order was found.
        _pageEntries = New OrderRecord(0) {}

        ' The two item-step flags: _isFirstPage means the next unmatched line is an item name, and
        ' _isSaving means the next unmatched line is the value for the last name. When both are
        ' False, unmatched lines are dropped.
        Dim _isFirstPage As Boolean = False
        Dim _isSaving As Boolean = False

        ' 保存先、テキスト チェック 
        If String.IsNullOrEmpty(Me.TextBoxPath.Text) Or Not IO.Directory.Exists(Me.TextBoxPath.Text) Then
            ' An empty or missing folder stops the run here, before IsSaveRunning is set. Or
            ' evaluates both operands, which does no harm because Directory.Exists returns False
            ' for an empty string instead of throwing.
            MessageBox.Show(Me, "保存先に問題があります。", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            _formState.IsSaveRunning = False

            SetSaveButtonBusy(False)
            Exit Sub
        Else
            ' From this point on, each exit path sets IsSaveRunning back to False before leaving.
            _formState.IsSaveRunning = True
        End If

        Dim _pageText As String

        Try
            Dim _isOrderPage As Boolean = False
            ' The page check and the script call share one Try, so a failure in either one ends in
            ' the same web-control error message and the run stops.
            If WebView IsNot Nothing And WebView.CoreWebView2 IsNot Nothing Then

                ' _isOrderPage is set when the current source contains any one of three
                ' markers. Only when none matches does the handler warn and stop.
                If Not WebView.Source.ToString().IndexOf(DecodeBase64Text(EncodedText03, False)) < 0 Then _isOrderPage = True
                If Not WebView.Source.ToString().IndexOf(DecodeBase64Text(EncodedText04, False)) < 0 Then _isOrderPage = True
                If Not WebView.Source.ToString().IndexOf(DecodeBase64Text(EncodedText05, False)) < 0 Then _isOrderPage = True

                If Not _isOrderPage Then
                    ' Stops before any page text is read, so no file is written for a page without
                    ' one of the three markers.
                    MessageBox.Show(Me, DecodeBase64Text(EncodedText120, False), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    _formState.IsSaveRunning = False
                    SetSaveButtonBusy(False)
                    Exit Sub
                End If
            End If

            ' Reads the page content as one JSON string. Everything after this works on that text,
            ' not on the live page.
            _pageText = Await WebView.ExecuteScriptAsync(DecodeBase64Text(EncodedText07, False))

        Catch _scriptError As Exception
            ' _pageText is unassigned when this branch runs, so the method has to leave rather
            ' than continue to the parsing.
            MessageBox.Show(Me, "[初期画面確認]Webコントロールに問題が発生しました。", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            _formState.IsSaveRunning = False
            SetSaveButtonBusy(False)

            LabelOutPutResult.Text = "出力に失敗しました。"
            Exit Sub
        End Try

        ' Both block markers are located so that text before the first order block can be
        ' discarded.
        Dim _blockMarkerAt As Integer = _pageText.IndexOf(DecodeBase64Text(EncodedText15, False))
        Dim _otherBlockMarkerAt As Integer = _pageText.IndexOf(DecodeBase64Text(EncodedText16, False))

        ' Starts at the second marker only when it exists and comes before the first one (or
        ' the first is missing); otherwise at the first marker, or at the start when neither is
        ' there, so that a page with no orders ends in the no-data label.
        If _otherBlockMarkerAt >= 0 AndAlso (_blockMarkerAt < 0 OrElse _blockMarkerAt > _otherBlockMarkerAt) Then
            ' Example: with EncodedText15 at 120 and EncodedText16 at 40, the text is cut at 40;
            ' with EncodedText16 absent (-1) it is cut at 120; with both absent, Math.Max(-1, 0) =
            ' 0 keeps the whole text.
            _pageText = _pageText.Substring(_otherBlockMarkerAt)
        Else
            _pageText = _pageText.Substring(Math.Max(_blockMarkerAt, 0))
        End If
        ' EncodedText14 and EncodedText09 are removed from all of the text before the split, so
        ' they can never reach a line test or a stored name or value.
        _pageText = _pageText.Replace(DecodeBase64Text(EncodedText14, False), "").Replace(DecodeBase64Text(EncodedText09, False), "")

        ' 内容を配列へ分割
        Try
            ' Splitting on both markers with RemoveEmptyEntries gives one element per order block,
            ' holding the text after its marker; the markers themselves are dropped.
            Dim _headerNames() As String = _pageText.Split(New String() {DecodeBase64Text(EncodedText15, False), DecodeBase64Text(EncodedText16, False)}, StringSplitOptions.RemoveEmptyEntries)

            ' Each block is parsed on its own: the recent lines, flags and item count are reset
            ' per block, while _orderCount and _pageEntries keep growing across blocks.
            For Each _orderDate As String In _headerNames
                ' 空白かチェック
                If String.IsNullOrEmpty(Trim(_orderDate)) = True Then
                    Continue For
                End If

                ' Slots 1 to 4 are cleared so that lines from the previous block cannot satisfy
                ' the total test at step 1, which reads RecentLines(1).
                _formState.RecentLines(1) = ""
                _formState.RecentLines(2) = ""
                _formState.RecentLines(3) = ""
                _formState.RecentLines(4) = ""

                Dim _itemCount As Integer = 0
                _isFirstPage = False
                _isSaving = False
                ' IsRequired and IsLocked are per-block modes for the item step. IsLocked makes
                ' each later unmatched line an item name, and IsRequired changes how the line
                ' after a value marker is treated.
                _formState.IsRequired = False
                _formState.IsLocked = False

                ' The test is > 0, so EncodedText12 right at the start of a block is left in
                ' place. Example: EncodedText12 at 50 and EncodedText13 at 80 keep characters 0 to
                ' 49 plus everything from index 87 (80 + 7) on.
                If _orderDate.IndexOf(DecodeBase64Text(EncodedText12, False)) > 0 Then
                    _orderDate = _orderDate.Substring(0, _orderDate.IndexOf(DecodeBase64Text(EncodedText12, False))) & _orderDate.Substring(_orderDate.IndexOf(DecodeBase64Text(EncodedText13, False)) + 7)
                End If

                ' Visual Basic Split with CompareMethod.Text matches the EncodedText08 separator
                ' case-insensitively; a limit of -1 returns all pieces. Each piece is treated as
                ' one line.
                Dim _itemTitles As String() = Split(_orderDate, DecodeBase64Text(EncodedText08, False), -1, CompareMethod.Text)
                For Each _lastLine As String In _itemTitles

                    ' 各行のタグを削除します
                    _lastLine = _lastLine.Replace("\""", "").Replace("""", "").Replace("\u003C", "<")

                    ' 空白はスルーする。
                    If String.IsNullOrEmpty(_lastLine) Then
                        Continue For
                    End If

                    ' 空白はスルーする。[TRIM]
                    If String.IsNullOrEmpty(Trim(_lastLine)) Then
                        Continue For
                    End If

                    ' ParseStep 0 looks for the date line, 1 for the total and 2 for items. It
                    ' goes back to 0 at the end of each block, so every block must present its own
                    ' date.
                    If _formState.ParseStep = 0 Then
                        ' 注文日の取得
                        If _lastLine.Contains(DecodeBase64Text(EncodedText18, False)) Then _rowCount = 1
                        If _lastLine.Contains(DecodeBase64Text(EncodedText19, False)) Then _rowCount += 1
                        If _lastLine.Contains(DecodeBase64Text(EncodedText20, False)) Then _rowCount += 1

                        ' Example: a line holding all three date markers gives 1 + 1 + 1 = 3 and
                        ' is taken. A count left at 3 from an earlier block, followed by a line
                        ' holding only EncodedText19, gives 4 and is not taken until a line
                        ' containing EncodedText18 resets the count.
                        If _rowCount = 3 Then
                            _orderCount += 1
                            ' Each accepted date adds one slot, so entries 1 to _orderCount hold
                            ' the orders, in page order.
                            ReDim Preserve _pageEntries(_orderCount)
                            ' DateTime.Parse uses the current culture. A line that passes the
                            ' marker test but is not a parseable date throws a FormatException,
                            ' and the outer Catch then aborts the whole run.
                            _pageEntries(_orderCount).OrderDate = DateTime.Parse(_lastLine)
                            _formState.RecentLines(1) = _lastLine

                            _formState.ParseStep = 1
                        End If

                        ' Each non-blank line seen while waiting for a date goes through
                        ' PushRecentLine, whether or not it was accepted as the date.
                        PushRecentLine(_lastLine)

                    ElseIf _formState.ParseStep = 1 Then
                        ' RecentLines(1) still holds the line stored at the date step. The total is
                        ' read only if it equals EncodedText21; an EncodedText31 match records
                        ' 0. If neither matches, ParseStep stays 1 and the next line is tried.
                        If _formState.RecentLines(1).Equals(DecodeBase64Text(EncodedText21, False)) Then
                            ' 価格は数値か？
                            If IsNumeric(_lastLine.Replace(DecodeBase64Text(EncodedText17, True), "").Replace(",", "").Replace(" ", "")) Then
                                ' Example: a line reading "1,234 " plus the EncodedText17 text
                                ' becomes "1234" and is stored as 1234. A string that IsNumeric
                                ' accepts but Integer.Parse rejects, such as one with a decimal
                                ' point, throws and ends in the outer Catch.
                                _pageEntries(_orderCount).Total = Integer.Parse(_lastLine.Replace(DecodeBase64Text(EncodedText17, True), "").Replace(",", "").Replace(" ", ""))
                            Else
                                ' 数値でない場合 , 0 を代入
                                _pageEntries(_orderCount).Total = 0
                            End If
                            ' The total is settled, so the following lines of this block are
                            ' treated as items.
                            _formState.ParseStep = 2

                        ElseIf _formState.RecentLines(1).Contains(DecodeBase64Text(EncodedText31, False)) Then
                            ' A line holding EncodedText31 means there is no numeric total, so 0
                            ' is stored and parsing moves on to the items.
                            _pageEntries(_orderCount).Total = 0
                            _formState.ParseStep = 2
                        End If

                        ' 見つかったらフラグを立てる
                        _isFirstPage = True
                        ' Each line at this step primes the flags, whether or not the total
                        ' matched, so the first unmatched line at the item step is taken as an
                        ' item name.
                        _isSaving = False
                        PushRecentLine(_lastLine)

                    ElseIf _formState.ParseStep = 2 Then
                        ' 数字の場合はスルー
                        Dim _number As Integer
                        ' Lines that parse as whole integers, such as "2" or "007", are dropped at
                        ' the item step. A purely numeric name or value never reaches the entry.
                        If Integer.TryParse(_lastLine, _number) Then
                            Continue For
                        End If

                        ' The tests in this chain run in order and the first match wins, so a line
                        ' that fits several markers takes the flags of the earliest test, and
                        ' reordering them changes the result. A matched line is never stored; it
                        ' only decides whether the next unmatched line is a name (True/False), a
                        ' value (False/True) or dropped (False/False).
                        If _lastLine.Trim.Equals(DecodeBase64Text(EncodedText99, False)) Then
                            _isFirstPage = False
                            _isSaving = False
                        ElseIf _lastLine.Equals(DecodeBase64Text(EncodedText97, False)) Then
                            _isFirstPage = False
                            _isSaving = False
                        ElseIf _lastLine.Equals(DecodeBase64Text(EncodedText98, False)) Then
                            _isFirstPage = False
                            _isSaving = False
                        ElseIf _lastLine.Trim.Equals(DecodeBase64Text(EncodedText100, False)) Then
                            _isFirstPage = False
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText31, False)) Then
                            ' Lines starting with EncodedText31 are skipped without touching the
                            ' flags, so the expectation set by earlier lines carries over.
                            Continue For
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText32, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText34, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText35, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText36, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.EndsWith(DecodeBase64Text(EncodedText38, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.EndsWith(DecodeBase64Text(EncodedText42, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.EndsWith(DecodeBase64Text(EncodedText43, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.IndexOf(DecodeBase64Text(EncodedText37, False)) = 10 Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.EndsWith(DecodeBase64Text(EncodedText39, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.EndsWith(DecodeBase64Text(EncodedText40, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.Equals(DecodeBase64Text(EncodedText41, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.Equals(DecodeBase64Text(EncodedText46, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText45, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText44, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.EndsWith(DecodeBase64Text(EncodedText48, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.Equals(DecodeBase64Text(EncodedText47, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.Length > 5 AndAlso _lastLine.LastIndexOf(DecodeBase64Text(EncodedText49, False)) = _lastLine.Length - 5 Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText96, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.EndsWith(DecodeBase64Text(EncodedText51, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText52, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.Equals(DecodeBase64Text(EncodedText53, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText54, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                            ' IsLocked stays True for the rest of the block, so each later
                            ' unmatched line in it is stored as an item name, whatever the flags
                            ' say.
                            _formState.IsLocked = True
                        ElseIf _lastLine.EndsWith(DecodeBase64Text(EncodedText55, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.EndsWith(DecodeBase64Text(EncodedText50, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.Equals(DecodeBase64Text(EncodedText56, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText57, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText58, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.Equals(DecodeBase64Text(EncodedText59, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText60, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf Replace(_lastLine, Space(1), String.Empty).ToLower.StartsWith(DecodeBase64Text(EncodedText63, False)) Then
                            _isFirstPage = False
                            _isSaving = True
                            _formState.IsRequired = True
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText62, False)) Then
                            _isFirstPage = False
                            _isSaving = True
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText64, False)) Then
                            _isFirstPage = False
                            _isSaving = True
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText66, False)) Then
                            _isFirstPage = False
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText33, False)) Then
                            _isFirstPage = False
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText33, False)) Then
                            _isFirstPage = False
                            _isSaving = False
                        ElseIf RTrim(_lastLine).Equals(DecodeBase64Text(EncodedText69, False)) Then
                            _isFirstPage = False
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText68, False)) AndAlso _lastLine.EndsWith(DecodeBase64Text(EncodedText70, False)) Then
                            _isFirstPage = False
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText71, False)) Then
                            _isFirstPage = False
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText72, False)) Then
                            _isFirstPage = False
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText73, False)) Then
                            _isFirstPage = False
                            _isSaving = False
                        ElseIf _lastLine.Equals(DecodeBase64Text(EncodedText74, False)) Then
                            _isFirstPage = False
                            _isSaving = False
                        ElseIf _lastLine.Equals(DecodeBase64Text(EncodedText76, False)) Then
                            _isFirstPage = False
                            _isSaving = False
                        ElseIf _lastLine.Equals(DecodeBase64Text(EncodedText75, False)) Then
                            _isFirstPage = False
                            _isSaving = False
                        ElseIf _lastLine.Equals(DecodeBase64Text(EncodedText65, False)) Then
                            _isFirstPage = False
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText77, False)) Then
                            _isFirstPage = False
                            _isSaving = False
                        ElseIf _lastLine.Equals(DecodeBase64Text(EncodedText78, False)) Then
                            _isFirstPage = False
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText79, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText80, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText81, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText82, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText83, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText84, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText85, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText87, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText88, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText86, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.Equals(DecodeBase64Text(EncodedText89, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText90, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText91, False)) Then
                            _isFirstPage = True
                            _isSaving = False
                        ElseIf _lastLine.Contains(DecodeBase64Text(EncodedText92, False)) Then
                            _isFirstPage = False
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText93, False)) Then
                            _isFirstPage = False
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText94, False)) Then
                            _isFirstPage = False
                            _isSaving = False
                        ElseIf _lastLine.StartsWith(DecodeBase64Text(EncodedText95, False)) Then
                            _isFirstPage = False
                            _isSaving = False
                            ' This marker ends a value run. If the order has no items yet, both
                            ' arrays are created with one blank slot.
                            _formState.IsRequired = False

                            ' Example: with _itemCount 0, Keys and Values get length 2 with index
                            ' 1 blank, so the output loops, which run from 1 to Length - 1, write
                            ' one empty item row for this order.
                            If IsNothing(_pageEntries(_orderCount).Keys) Then
                                ReDim Preserve _pageEntries(_orderCount).Keys(_itemCount + 1)
                                ReDim Preserve _pageEntries(_orderCount).Values(_itemCount + 1)
                                _pageEntries(_orderCount).Keys(_itemCount + 1) = ""
                                _pageEntries(_orderCount).Values(_itemCount + 1) = ""
                            End If
                        Else
                            ' IsLocked overrides whatever the marker tests set, forcing this line
                            ' to be taken as a name.
                            If _formState.IsLocked Then
                                _isFirstPage = True
                                _isSaving = False
                            End If

                            If _isFirstPage Then
                                ' 商品名の追加
                                _itemCount += 1
                                ReDim Preserve _pageEntries(_orderCount).Keys(_itemCount)
                                ReDim Preserve _pageEntries(_orderCount).Values(_itemCount)
                                _pageEntries(_orderCount).Keys(_itemCount) = _lastLine
                                ' The value starts blank, so an item whose value line never
                                ' arrives is still written with an empty value.
                                _pageEntries(_orderCount).Values(_itemCount) = ""

                                _isSaving = True
                                _formState.IsRequired = False
                                _isFirstPage = False
                                ' After a name, _isSaving is set, so the next unmatched line
                                ' becomes that item's value unless a marker changes the flags
                                ' first.
                                PushRecentLine(_lastLine)

                            ElseIf _isSaving AndAlso Not _formState.IsRequired Then
                                ' The value overwrites the blank set when the name was added. Both
                                ' flags then clear, so further unmatched lines are dropped until a
                                ' marker sets them again.
                                _pageEntries(_orderCount).Values(_itemCount) = _lastLine
                                _isFirstPage = False
                                _isSaving = False
                                PushRecentLine(_lastLine)

                            ElseIf _isSaving AndAlso _formState.IsRequired Then
                                ' In IsRequired mode the value is stored and the next unmatched
                                ' line is taken as a new name. IsRequired stays True until that
                                ' name is added.
                                _pageEntries(_orderCount).Values(_itemCount) = _lastLine
                                _isFirstPage = True
                                _isSaving = False
                                PushRecentLine(_lastLine)

                            ElseIf Not _isSaving AndAlso _formState.IsRequired Then
                                ' This line is consumed without being stored, and the unmatched
                                ' line after it becomes the value.
                                _formState.IsRequired = False
                                _isSaving = True
                                _isFirstPage = False
                                PushRecentLine(_lastLine)
                            End If
                        End If
                    End If
                Next

                ' Resetting to step 0 makes the next block look for its own date, even if this
                ' block never got past the total step.
                _formState.ParseStep = 0
            Next

        Catch _saveException As Exception
            ' Any exception from the split or parse lands here, before a file is opened, so
            ' nothing is written.
            MessageBox.Show(Me, DecodeBase64Text(EncodedText113, False) & Environment.NewLine & _saveException.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            _formState.IsSaveRunning = False

            SetSaveButtonBusy(False)
            LabelOutPutResult.Text = "出力に失敗しました。"
            Exit Sub
        End Try

        ' Only the unused slot 0 exists, which means no block produced a date line.
        If _pageEntries.Length = 1 Then
            _formState.IsSaveRunning = False
            SetSaveButtonBusy(False)
            LabelOutPutResult.Text = "出力データがありません。"
            Exit Sub
        End If

        Dim _outputText As String = ""
        ' Encoding.UTF8 includes a byte-order mark, so File.WriteAllText writes one at the start
        ' of each output file.
        Dim _encoding As Encoding = Encoding.UTF8

        ' ファイル名定義
        Dim _outputPath As String = ""

        ' Used only by the CSV branch: the first row of each order carries the total, and the
        ' later rows leave that field empty.
        Dim _isFirstRow As Boolean = True

        ' The radio buttons select exactly one branch. If none is checked, nothing is written and
        ' the label stays empty, but the flags are still reset at the end.
        If RadioButtonSaveTypeHTML.Checked Then

            Try
                Dim _htmlColumn As Integer = 0
                Dim _textColumn As Integer = 0
                _outputText = ""
                _pageText = ""
                _isFirstRow = True

                ' Reads the HTML of the first element with that class. The result is scanned
                ' forward alongside _pageEntries to find one image region per item.
                _pageText = Await WebView.ExecuteScriptAsync("document.getElementsByClassName('your-orders-content-container__content')[0].outerHTML")
                _pageText = _pageText.Replace("\n", vbNewLine).Replace("\""", """").Replace("\u003C", "<").Replace("\t" & vbNewLine, "")

                ' HTML 表
                _outputText = DecodeBase64Text(EncodedText102, False)

                ' Each order opens an area with its date and its total. N0 formats the total with
                ' group separators and no decimals, for example 1234 as 1,234 under the current
                ' culture.
                For _tableDepth As Integer = 1 To _orderCount
                    _outputText = _outputText & "<div class=""dl-area"">" & vbNewLine & "<div class=""ht-area"">" & vbNewLine &
                                  DecodeBase64Text(EncodedText110, False) & _pageEntries(_tableDepth).OrderDate.ToString("yyyy年MM月dd日") & "</h2></li></ul>" & vbNewLine &
                                  DecodeBase64Text(EncodedText111, False) & _pageEntries(_tableDepth).Total.ToString("N0") & DecodeBase64Text(EncodedText112, False) & vbNewLine &
                                  "</div><br>" & vbNewLine

                    ' _textColumn only ever moves forward through the page HTML, across every
                    ' order. Items are paired with image regions purely by order of appearance:
                    ' the n-th item overall gets the n-th region found.
                    For _cellIndex As Integer = 1 To _pageEntries(_tableDepth).Keys.Length - 1
                        Dim _spanCount As Integer = -1
                        Dim _dataRowCount As Integer = -1
                        Dim _totalRows As Integer = -1

                        ' Moves to the next "</div>" at or after the current position. The search
                        ' for this item's image starts there.
                        _textColumn = _pageText.IndexOf("</div>", _textColumn)

                        If _pageText.IndexOf(DecodeBase64Text(EncodedText103, False), _textColumn) > 0 Then
                            ' First candidate start: the position of EncodedText103 plus 14.
                            ' Example: found at 300 gives 314. A hit at index 0 is treated as not
                            ' found.
                            _htmlColumn = _pageText.IndexOf(DecodeBase64Text(EncodedText103, False), _textColumn) + 14
                        Else
                            _htmlColumn = -1
                        End If

                        If _pageText.IndexOf(DecodeBase64Text(EncodedText106, False), _textColumn) > 0 Then
                            ' Second candidate: find EncodedText106, search backwards from it for
                            ' the last EncodedText105 and add 5. Example: EncodedText106 at 500
                            ' and EncodedText105 at 470 give 475, which is discarded if
                            ' _textColumn is already past it, say at 480.
                            _spanCount = _pageText.LastIndexOf(DecodeBase64Text(EncodedText105, False), _pageText.IndexOf(DecodeBase64Text(EncodedText106, False), _textColumn)) + 5
                            If _spanCount < _textColumn Then _spanCount = -1
                        Else
                            _spanCount = -1
                        End If

                        ' When neither candidate exists, the item's name and value are written
                        ' without an image.
                        If _htmlColumn > -1 OrElse _spanCount > -1 Then
                            If _htmlColumn > -1 Then
                                ' The earlier of the two candidates wins. Example: 314 and 475
                                ' give 314; if only one exists, that one is used.
                                If _spanCount > -1 AndAlso _htmlColumn < _spanCount Then
                                    _textColumn = _htmlColumn
                                ElseIf _spanCount > -1 AndAlso _htmlColumn > _spanCount Then
                                    _textColumn = _spanCount
                                Else
                                    _textColumn = _htmlColumn
                                End If
                            Else
                                _textColumn = _spanCount
                            End If

                            _outputText &= "<div class=""pt"">" & vbNewLine

                            ' Three end markers are searched from the chosen start. The nearest
                            ' one found decides both the image prefix and where the slice passed
                            ' to DownloadImageAsBase64 ends.
                            _spanCount = _pageText.IndexOf(DecodeBase64Text(EncodedText26, False), _textColumn)
                            _dataRowCount = _pageText.IndexOf(DecodeBase64Text(EncodedText27, False), _textColumn)
                            _totalRows = _pageText.IndexOf(DecodeBase64Text(EncodedText28, False), _textColumn)

                            ' The keys are the encoded constants themselves, not decoded text.
                            ' Select Case below compares against the same constants,
                            ' case-insensitively because of Option Compare Text.
                            Dim _columnMap As New Dictionary(Of String, Integer) From {
                                {EncodedText26, _spanCount},
                                {EncodedText27, _dataRowCount},
                                {EncodedText28, _totalRows}
                            }

                            ' 最初に見つかった位置を使う
                            Dim _currentPair As KeyValuePair(Of String, Integer) = _columnMap.Where(Function(value) value.Value > -1).OrderBy(Function(value) value.Value).First()

                            ' If none of the three end markers is found, First throws, and the
                            ' Catch below reports the failure with EncodedText115.
                            Select Case _currentPair.Key
                                Case EncodedText26
                                    ' The slice runs from the start to four characters past the
                                    ' end marker. Example: start 314 and marker at 380 give
                                    ' Substring(314, 70), covering indices 314 to 383. The
                                    ' returned text is placed between EncodedText107 and a closing
                                    ' quote and bracket.
                                    _outputText = _outputText & DecodeBase64Text(EncodedText107, False) & DownloadImageAsBase64(_pageText.Substring(_textColumn, _currentPair.Value + 4 - _textColumn)) & """>"
                                Case EncodedText27
                                    _outputText = _outputText & DecodeBase64Text(EncodedText108, False) & DownloadImageAsBase64(_pageText.Substring(_textColumn, _currentPair.Value + 4 - _textColumn)) & """>"
                                Case EncodedText28
                                    _outputText = _outputText & DecodeBase64Text(EncodedText109, False) & DownloadImageAsBase64(_pageText.Substring(_textColumn, _currentPair.Value + 4 - _textColumn)) & """>"
                            End Select
                        End If

                        ' Item names and values are HTML-encoded, so characters such as < or & in
                        ' scraped text cannot break the markup.
                        _outputText = _outputText & "<div class=""product-name"">" & WebUtility.HtmlEncode(_pageEntries(_tableDepth).Keys(_cellIndex)) & "</div><br>" & vbNewLine &
                                      "<div class=""product-name"">" & WebUtility.HtmlEncode(_pageEntries(_tableDepth).Values(_cellIndex)) & "</div><br clear=""all"">" & vbNewLine &
                                      "</div>" & vbNewLine
                    Next

                    _outputText &= "</div>" & vbNewLine
                Next

                ' Closes the document whose opening part comes from EncodedText102.
                _outputText &= "</body>" & vbNewLine & "</html>" & vbNewLine

                ' The year comes from the first order only, so a page holding orders from two
                ' years is saved under the first order's year.
                _outputPath = BuildPagePath(TextBoxPath.Text, _pageEntries(1).OrderDate.ToString("yyyy"), DecodeBase64Text(EncodedText23, False), _formState.SourceUri)
                _formState.OutputFileName = Path.GetFileName(_outputPath)
                ' WriteAllText replaces any existing file with the same path.
                File.WriteAllText(_outputPath, _outputText, _encoding)

                LabelOutPutResult.Text = "[" & _formState.OutputFileName & "] " & DecodeBase64Text(EncodedText30, False)

            Catch _ioErr As IOException
                ' A locked file is recognised only when this text appears in the exception
                ' message. Any IOException whose message lacks it gets the general failure
                ' message.
                If _ioErr.Message.Contains("別のプロセスで使用されているため") Then
                    MessageBox.Show(Me, DecodeBase64Text(EncodedText114, False) & vbNewLine & "ファイルが他のプロセスで使用されています。",
                                    Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show(Me, DecodeBase64Text(EncodedText115, False),
                                    Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If

                _formState.IsSaveRunning = False

                SetSaveButtonBusy(False)
                Exit Sub

            Catch _fatalException As Exception
                MessageBox.Show(Me, DecodeBase64Text(EncodedText115, False), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)

                _formState.IsSaveRunning = False

                SetSaveButtonBusy(False)
                Exit Sub
            End Try

        ElseIf RadioButtonSaveTypeCSV.Checked Then
            ' CSV の場合
            Try
                _outputText = ""
                ' One row per item, with EncodedText10 around each row and EncodedText11 between
                ' fields. Example: an order with two items gives date, total, name, value on its
                ' first row and date, empty field, name, value on its second.
                For _maxRetries As Integer = 1 To _orderCount

                    For _bufferOffset As Integer = 1 To _pageEntries(_maxRetries).Keys.Length - 1
                        If _isFirstRow Then
                            ' The total is written with its default ToString, without the group
                            ' separators used in the HTML output.
                            _outputText = _outputText & DecodeBase64Text(EncodedText10, False) & _pageEntries(_maxRetries).OrderDate.ToString("yyyy年MM月dd日") & DecodeBase64Text(EncodedText11, False) & _pageEntries(_maxRetries).Total & DecodeBase64Text(EncodedText11, False)
                        Else
                            _outputText = _outputText & DecodeBase64Text(EncodedText10, False) & _pageEntries(_maxRetries).OrderDate.ToString("yyyy年MM月dd日") & DecodeBase64Text(EncodedText11, False) & DecodeBase64Text(EncodedText11, False)
                        End If

                        _outputText = _outputText & _pageEntries(_maxRetries).Keys(_bufferOffset) & DecodeBase64Text(EncodedText11, False) & _pageEntries(_maxRetries).Values(_bufferOffset) & DecodeBase64Text(EncodedText10, False) & vbNewLine
                        _isFirstRow = False
                    Next

                    ' Reset after each order so that the next order's first row carries its own
                    ' total.
                    _isFirstRow = True
                Next

                ' Same naming as the HTML file; only the EncodedText24 part differs, so the two
                ' formats can sit side by side in one folder.
                _outputPath = BuildPagePath(TextBoxPath.Text, _pageEntries(1).OrderDate.ToString("yyyy"), DecodeBase64Text(EncodedText24, False), _formState.SourceUri)
                _formState.OutputFileName = Path.GetFileName(_outputPath)
                File.WriteAllText(_outputPath, _outputText, _encoding)

                LabelOutPutResult.Text = "[" & _formState.OutputFileName & "] " & DecodeBase64Text(EncodedText30, False)

            Catch _pendingIoError As IOException
                If _pendingIoError.Message.Contains("別のプロセスで使用されているため") Then
                    MessageBox.Show(Me, DecodeBase64Text(EncodedText116, False) & vbNewLine & "ファイルが他のプロセスで使用されています。",
                                    Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show(Me, DecodeBase64Text(EncodedText117, False),
                                    Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If

                _formState.IsSaveRunning = False

                SetSaveButtonBusy(False)
                Exit Sub

            Catch _pendingException As Exception
                MessageBox.Show(Me, DecodeBase64Text(EncodedText117, False),
                                Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)

                _formState.IsSaveRunning = False

                SetSaveButtonBusy(False)
                Exit Sub
            End Try

        ElseIf RadioButtonSaveTypeTEXT.Checked Then
            ' Text の場合
            Try
                _outputText = ""

                ' Plain text: one date line, one total line ending in 円, then each item's name and
                ' value on alternating lines.
                For _nodeDepth As Integer = 1 To _orderCount

                    ' The quoted format puts literal text around a four-digit year and two-digit
                    ' month and day. The total line uses the default integer format, with no group
                    ' separators.
                    _outputText = _outputText & _pageEntries(_nodeDepth).OrderDate.ToString("注文日： yyyy年MM月dd日") &
                                  vbNewLine & "合計：" &
                                  _pageEntries(_nodeDepth).Total & "円" & vbNewLine

                    For _rowsSkipped As Integer = 1 To _pageEntries(_nodeDepth).Keys.Length - 1
                        _outputText = _outputText & _pageEntries(_nodeDepth).Keys(_rowsSkipped) & vbNewLine & _pageEntries(_nodeDepth).Values(_rowsSkipped) & vbNewLine
                    Next
                Next

                ' The file name comes from EncodedText25 and, as in the other formats, the first
                ' order's year.
                _outputPath = BuildPagePath(TextBoxPath.Text, _pageEntries(1).OrderDate.ToString("yyyy"), DecodeBase64Text(EncodedText25, False), _formState.SourceUri)
                _formState.OutputFileName = Path.GetFileName(_outputPath)
                File.WriteAllText(_outputPath, _outputText, _encoding)

                LabelOutPutResult.Text = "[" & _formState.OutputFileName & "] " & DecodeBase64Text(EncodedText30, False)

            Catch _lastIoError As IOException
                ' As in the other branches, a locked file is detected only by the message text;
                ' other I/O errors get the general text-output failure message.
                If _lastIoError.Message.Contains("別のプロセスで使用されているため") Then
                    MessageBox.Show(Me, DecodeBase64Text(EncodedText118, False) & vbNewLine & "ファイルが他のプロセスで使用されています。",
                                    Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    MessageBox.Show(Me, DecodeBase64Text(EncodedText119, False),
                                    Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If

                _formState.IsSaveRunning = False

                SetSaveButtonBusy(False)
                LabelOutPutResult.Text = "出力に失敗しました。"
                Exit Sub

            Catch _lastException As Exception
                MessageBox.Show(Me, DecodeBase64Text(EncodedText119, False),
                                Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)

                _formState.IsSaveRunning = False

                SetSaveButtonBusy(False)
                LabelOutPutResult.Text = "出力に失敗しました。"
                Exit Sub
            End Try
        End If

        ' Normal end of each branch, and also the path taken when no save type is checked: the
        ' guard and the button are released.
        _formState.IsSaveRunning = False
        SetSaveButtonBusy(False)
    End Sub

End Class
