''' <summary>
''' Saving the orders shown as HTML, CSV or text, its error paths, and the parsing rules that
''' the save rests on.
''' </summary>
Public Class SaveTests

    ''' <summary>
    ''' Chooses the format, raises the save button's MouseClick with outputFolder in the path box,
    ''' waits for the save to end, and gives the files in outputFolder.
    ''' </summary>
    Private Shared Function Save(ByVal form As HistoryForm, ByVal format As RadioButton, ByVal outputFolder As String) As String()
        ' The trailing backslash matches a path as the folder dialog fills it in.
        form.TextBoxPath.Text = outputFolder & "\"
        format.Checked = True
        Ui.RaiseMouseClick(form.ButtonHistorySave)
        ' Enabled is the signal that the save has ended, so the file list below is read only after
        ' that.
        Ui.WaitFor(Function() form.ButtonHistorySave.Enabled)
        ' A folder that was never created gives an empty list, where Directory.GetFiles would
        ' throw.
        Return If(Directory.Exists(outputFolder), Directory.GetFiles(outputFolder), {})
    End Function

    ''' <summary>
    ''' An order-history page whose orders' text is lines, a block element a line.
    ''' </summary>
    Private Shared Function OrderPage(ParamArray lines As String()) As String
        ' Each line is its own div so that the container's text comes out one line per entry;
        ' HtmlEncode keeps characters such as & and < as text rather than markup.
        Return "<html><body><div class=""your-orders-content-container__content"">" &
            String.Concat(lines.Select(Function(line) "<div>" & Net.WebUtility.HtmlEncode(line) & "</div>")) &
            "</div></body></html>"
    End Function

    <Fact>
    Public Sub Html_WritesTheOrdersWithTheirImagesEmbedded()
        Ui.Run(Sub()
                   Dim w_Form As HistoryForm = Ui.OpenHistoryForm(Ui.NewSite())
                   Dim w_Files As String() = Save(w_Form, w_Form.RadioButtonSaveTypeHTML, Ui.NewFolder())

                   ' Exactly one file is written, and the result label names it.
                   Assert.EndsWith("2024_01.html", Assert.Single(w_Files))
                   Assert.Contains(Path.GetFileName(w_Files(0)), w_Form.LabelOutPutResult.Text)
                   ' Decoded first, so the checks match the text whether the file writes these
                   ' characters literally or as entities.
                   Dim w_Html As String = Net.WebUtility.HtmlDecode(File.ReadAllText(w_Files(0)))

                   ' The date is written with a zero-padded month and day, and the total keeps its
                   ' thousands separator in this format.
                   Assert.Contains("2024年01月05日", w_Html)
                   Assert.Contains("3,280", w_Html)
                   Assert.Contains("<div class=""product-name"">木製のコースター 4枚組</div>", w_Html)
                   For Each w_Image As String In {"glass-mug", "wooden-coasters", "tea-spoons"}
                       ' Each expected image's bytes are the ASCII text "image of " plus its name,
                       ' so finding their base64 shows the image data itself was written into the
                       ' file.
                       Assert.Contains(Convert.ToBase64String(Text.Encoding.ASCII.GetBytes("image of " & w_Image)), w_Html)
                   Next
                   Assert.Empty(Ui.Messages)
               End Sub)
    End Sub

    <Fact>
    Public Sub Csv_WritesARowPerItemWithTheTotalOnTheOrdersFirstRow()
        Ui.Run(Sub()
                   Dim w_Form As HistoryForm = Ui.OpenHistoryForm(Ui.NewSite())
                   Dim w_Files As String() = Save(w_Form, w_Form.RadioButtonSaveTypeCSV, Ui.NewFolder())

                   Assert.EndsWith("2024_01.csv", Assert.Single(w_Files))
                   ' One quoted row per item: date, total, name, then the following line; the
                   ' total is written only on an order's first row, blank on the rest, and has no
                   ' comma.
                   Assert.Equal({"""2024年01月05日"",""3280"",""ガラスのマグカップ"",""販売: サンプル商店""",
                                 """2024年01月05日"","""",""木製のコースター 4枚組"",""販売: サンプル商店""",
                                 """2024年02月10日"",""1500"",""ステンレスのティースプーン 5本組"",""販売: サンプル商店"""},
                                File.ReadAllLines(w_Files(0)))
               End Sub)
    End Sub

    <Fact>
    Public Sub Text_WritesDateTotalAndEachItemsNameAndValue()
        Ui.Run(Sub()
                   Dim w_Form As HistoryForm = Ui.OpenHistoryForm(Ui.NewSite())
                   Dim w_Files As String() = Save(w_Form, w_Form.RadioButtonSaveTypeTEXT, Ui.NewFolder())

                   Assert.EndsWith("2024_01.txt", Assert.Single(w_Files))
                   ' Each order gives its date line, its total line with the yen suffix, then each
                   ' item's name and the line after it.
                   Assert.Equal({"注文日： 2024年01月05日", "合計：3280円", "ガラスのマグカップ", "販売: サンプル商店", "木製のコースター 4枚組", "販売: サンプル商店",
                                 "注文日： 2024年02月10日", "合計：1500円", "ステンレスのティースプーン 5本組", "販売: サンプル商店"},
                                File.ReadAllLines(w_Files(0)))
               End Sub)
    End Sub

    <Fact>
    Public Sub SecondPage_IsNamedFromItsStartIndexEvenAfterALinkToAnotherHostIsBlocked()
        Ui.Run(Sub()
                   Dim w_Form As HistoryForm = Ui.OpenHistoryForm(Ui.NewSite())
                   ' The second page is opened before the blocked link, so the name must come from
                   ' that page even after a cancelled navigation.
                   Ui.ClickLink(w_Form, "次へ")
                   Ui.ClickLink(w_Form, "他のサイト")
                   Ui.WaitFor(Function() Ui.Messages.Count > 0)

                   ' The second page is named 2024_02 where the first is 2024_01.
                   Assert.EndsWith("2024_02.csv", Assert.Single(Save(w_Form, w_Form.RadioButtonSaveTypeCSV, Ui.NewFolder())))
               End Sub)
    End Sub

    <Fact>
    Public Sub MissingOutputFolder_WarnsAndWritesNothing()
        Ui.Run(Sub()
                   Dim w_Form As HistoryForm = Ui.OpenHistoryForm(Ui.NewSite())
                   Dim w_Missing As String = Path.Combine(Ui.NewFolder(), "missing")

                   ' Nothing is written and the folder is not created.
                   Assert.Empty(Save(w_Form, w_Form.RadioButtonSaveTypeCSV, w_Missing))
                   Assert.Equal({"保存先に問題があります。"}, Ui.Messages)
               End Sub)
    End Sub

    <Fact>
    Public Sub PageThatIsNotTheOrderHistory_AsksToOpenItAndWritesNothing()
        Ui.Run(Sub()
                   Dim w_Form As HistoryForm = Ui.OpenHistoryForm(Ui.NewSite())
                   ' The sign-in page lacks the orders container, so the save must refuse it.
                   w_Form.WebView.CoreWebView2.Navigate(New Uri(w_Form.WebView.Source, "/ap/signin").AbsoluteUri)
                   Dim w_Output As String = Ui.NewFolder()

                   Assert.Empty(Save(w_Form, w_Form.RadioButtonSaveTypeCSV, w_Output))
                   ' The one message is not the folder warning, since the folder here exists.
                   Assert.NotEqual("保存先に問題があります。", Assert.Single(Ui.Messages))
                   ' The result label stays empty instead of reporting a failure.
                   Assert.Equal("", w_Form.LabelOutPutResult.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub PageWithNoOrders_SaysThereIsNoData()
        Ui.Run(Sub()
                   ' The orders container is there but holds no order, so the save runs and finds
                   ' nothing to write.
                   Dim w_Form As HistoryForm = Ui.OpenHistoryForm(Ui.NewSite(OrderPage("注文履歴", "0件の注文")))

                   Assert.Empty(Save(w_Form, w_Form.RadioButtonSaveTypeCSV, Ui.NewFolder()))
                   Assert.Equal("出力データがありません。", w_Form.LabelOutPutResult.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub PageNameThatCannotBeBuilt_ReportsTheWriteErrorAndWritesNothing()
        Ui.Run(Sub()
                   Dim w_Form As HistoryForm = Ui.OpenHistoryForm(Ui.NewSite())
                   ' Only the query changes; CoreWebView2 ignores it and loads the same page, but
                   ' startIndex is now not a number.
                   w_Form.WebView.CoreWebView2.Navigate(New Uri(w_Form.WebView.Source, "?startIndex=next").AbsoluteUri)

                   Assert.Empty(Save(w_Form, w_Form.RadioButtonSaveTypeCSV, Ui.NewFolder()))
                   ' Exactly one message reports the failure, and no file is left behind.
                   Assert.Single(Ui.Messages)
               End Sub)
    End Sub

    <Fact>
    Public Sub ParsingRules_TextBeforeTheFirstOrderTotalsAndQuantityLines()
        Ui.Run(Sub()
                   ' The line before the first order looks like a date and must be skipped; a total
                   ' loses its yen sign and commas, or is 0 when not a number; a line that is only a
                   ' number (a quantity) is neither a name nor a value.
                   Dim w_Form As HistoryForm = Ui.OpenHistoryForm(Ui.NewSite(OrderPage(
                       "2024年3月1日に更新",
                       "注文日", "2024年3月1日", "合計", "￥12,800", "ノートパソコン スタンド", "2", "販売: サンプル商店",
                       "注文日", "2024年4月2日", "合計", "無料", "ギフトカード", "販売: サンプル商店")))

                   Assert.Equal({"""2024年03月01日"",""12800"",""ノートパソコン スタンド"",""販売: サンプル商店""",
                                 """2024年04月02日"",""0"",""ギフトカード"",""販売: サンプル商店"""},
                                File.ReadAllLines(Assert.Single(Save(w_Form, w_Form.RadioButtonSaveTypeCSV, Ui.NewFolder()))))
               End Sub)
    End Sub

    <Fact>
    Public Sub ParsingRules_ADateThatCannotBeReadFailsTheSave()
        Ui.Run(Sub()
                   ' Month 13 and day 40 give no valid date.
                   Dim w_Form As HistoryForm = Ui.OpenHistoryForm(Ui.NewSite(OrderPage("注文日", "2024年13月40日", "合計", "￥100", "鉛筆", "販売: サンプル商店")))

                   ' The text format fails as a whole: no file, even a partial one.
                   Assert.Empty(Save(w_Form, w_Form.RadioButtonSaveTypeTEXT, Ui.NewFolder()))
                   Assert.Single(Ui.Messages)
                   ' One message, and the result label shows the failure text, not the no-data
                   ' one.
                   Assert.Equal("出力に失敗しました。", w_Form.LabelOutPutResult.Text)
               End Sub)
    End Sub


End Class
