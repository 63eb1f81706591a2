Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Web.WebView2.WinForms

''' <summary>
''' The order history and sign-in, the output folder, staying on the shop's site, and a missing
''' browser runtime.
''' </summary>
Public Class BrowsingTests

    <Fact>
    Public Sub HistoryGo_LoadsTheOrderHistory()
        ' The sign-in page is loaded first, so the assertions below only pass if the button itself
        ' leads away from it to the order history.
        Ui.Run(Sub()
                   Dim w_Form As HistoryForm = Ui.OpenHistoryForm(Ui.NewSite())
                   w_Form.WebView.CoreWebView2.Navigate(New Uri(w_Form.WebView.Source, "/ap/signin").AbsoluteUri)
                   Ui.RaiseMouseClick(w_Form.ButtonHistoryGo)

                   ' CoreWebView2.Navigate sets Source through ShowPage before it returns, so the
                   ' path is checked straight after the click with no wait.
                   Assert.Equal("/gp/css/order-history", w_Form.WebView.Source.AbsolutePath)
                   Assert.Contains("2024年1月5日", Ui.PageText(w_Form))
                   ' ExecuteScriptAsync and EnsureCoreWebView2Async both yield to a later turn of
                   ' the message loop; pumping first lets any such pending work show its messages
                   ' before the check that none appeared.
                   Ui.Pump(300)
                   Assert.Empty(Ui.Messages)
               End Sub)
    End Sub

    <Fact>
    Public Sub HistoryGo_WhenSignedOutShowsTheSignInPageAndAsksToLogIn()
        Ui.Run(Sub()
                   ' The meta refresh makes CoreWebView2.Navigate load /ap/signin, resolved
                   ' against this page's URL, right after the page shows, as a signed-out visit
                   ' would be sent on.
                   Dim w_Form As HistoryForm = Ui.OpenHistoryForm(Ui.NewSite(
                       "<html><head><meta http-equiv=""refresh"" content=""0; url=/ap/signin""></head><body></body></html>"))
                   Ui.RaiseMouseClick(w_Form.ButtonHistoryGo)

                   Assert.Equal("/ap/signin", w_Form.WebView.Source.AbsolutePath)
                   ' Exactly this one message is expected, so a second prompt or an error from the
                   ' redirect also fails the test.
                   Assert.Equal({"ログインしてください。"}, Ui.Messages)
               End Sub)
    End Sub

    <Fact>
    Public Sub OutputFolder_DialogOpensOnTheCurrentFolderAndFillsThePathBox()
        Ui.Run(Sub()
                   Dim w_Form As HistoryForm = Ui.OpenHistoryForm(Ui.NewSite())
                   Dim w_Folder As String = Ui.NewFolder()
                   ' The trailing backslash is the form a path takes in the box, and the last
                   ' assertion checks it survives the dialog unchanged.
                   w_Form.TextBoxPath.Text = w_Folder & "\"
                   Dim w_DialogShown As Boolean = False
                   ' Every form shown passes through OnForm; any form other than the main one is
                   ' taken as the folder dialog and accepted at once, so it keeps the folder it
                   ' opened on.
                   Ui.OnForm = Sub(form)
                                   If form IsNot w_Form Then
                                       w_DialogShown = True
                                       CType(form.AcceptButton, Button).PerformClick()
                                   End If
                               End Sub
                   Ui.RaiseMouseClick(w_Form.ButtonPath)

                   Assert.True(w_DialogShown)
                   Assert.Equal(w_Folder & "\", w_Form.TextBoxPath.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub OpenFolder_WarnsOfABlankOrMissingFolderAndHandsOnAnExistingOne()
        Ui.Run(Sub()
                   Dim w_Form As HistoryForm = Ui.OpenHistoryForm(Ui.NewSite())
                   ' One blank path and one inside a fresh folder that is never created, so the
                   ' path does not exist.
                   For Each w_Path As String In {"", Path.Combine(Ui.NewFolder(), "missing")}
                       w_Form.TextBoxPath.Text = w_Path
                       Ui.RaiseMouseClick(w_Form.ButtonFolderOpen)
                   Next
                   ' One warning per click, in order.
                   Assert.Equal({"保存先に問題があります。", "保存先に問題があります。"}, Ui.Messages)

                   ' Cleared so the last assertion sees only what the click on an existing folder
                   ' produced.
                   Ui.Messages.Clear()
                   w_Form.TextBoxPath.Text = Ui.NewFolder() & "\"
                   Ui.RaiseMouseClick(w_Form.ButtonFolderOpen)
                   ' Only the warning must be absent; other messages from handing the folder on
                   ' are allowed.
                   Assert.DoesNotContain("保存先に問題があります。", Ui.Messages)
               End Sub)
    End Sub

    <Fact>
    Public Sub LinkToAnotherHost_IsCancelledAndTheAlertRunsInThePageShown()
        Ui.Run(Sub()
                   Dim w_Form As HistoryForm = Ui.OpenHistoryForm(Ui.NewSite())
                   Dim w_Source As Uri = w_Form.WebView.Source
                   ' When NavigationStarting is cancelled, Navigate raises NavigationCompleted and
                   ' returns without loading, so Source and the page text must stay those of the
                   ' page already shown.
                   Ui.ClickLink(w_Form, "他のサイト")
                   ' The alert shows on a later turn, so the test waits for it instead of
                   ' asserting at once.
                   Ui.WaitFor(Function() Ui.Messages.Count > 0)

                   ' Exactly one message, and it has text.
                   Assert.NotEmpty(Assert.Single(Ui.Messages))
                   Assert.Equal(w_Source, w_Form.WebView.Source)
                   Assert.Contains("2024年1月5日", Ui.PageText(w_Form))
                   ' After the cancelled navigation, the save button must still be enabled and
                   ' keep this caption.
                   Assert.True(w_Form.ButtonHistorySave.Enabled)
                   Assert.Equal("注文履歴保存", w_Form.ButtonHistorySave.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub LinkToANewWindow_IsHandledAndOpensNone()
        Ui.Run(Sub()
                   Dim w_Form As HistoryForm = Ui.OpenHistoryForm(Ui.NewSite())
                   Dim w_Source As Uri = w_Form.WebView.Source
                   Dim w_Handled As Boolean = False
                   ' Handlers run in the order they were added, and this one is added after the
                   ' form has loaded, so it reads Handled as any earlier handler left it.
                   AddHandler w_Form.WebView.CoreWebView2.NewWindowRequested, Sub(sender, e) w_Handled = e.Handled
                   ' This link has target="_blank", so FollowLink raises NewWindowRequested and
                   ' does not navigate.
                   Ui.ClickLink(w_Form, "ヘルプ")
                   Ui.Pump(300)

                   Assert.True(w_Handled)
                   Assert.Equal(w_Source, w_Form.WebView.Source)
                   ' Only the main form is open: the request opened no window.
                   Assert.Equal(1, Application.OpenForms.Count)
                   Assert.Empty(Ui.Messages)
               End Sub)
    End Sub

    <Fact>
    Public Sub MissingRuntime_ShowsTheNotInstalledDialogThenEnds()
        Ui.Run(Sub()
                   ' With the variable cleared, EnsureCoreWebView2Async raises
                   ' CoreWebView2InitializationCompleted with IsSuccess False and then throws
                   ' WebView2RuntimeNotFoundException.
                   Environment.SetEnvironmentVariable(WebView2.SiteSetting, Nothing)
                   Dim w_DialogShown As Boolean = False
                   Ui.OnForm = Sub(form)
                                   ' Only the not-installed dialog is closed here; any other form
                                   ' shown is left as it is.
                                   If TypeOf form Is NotInstalledForm Then
                                       w_DialogShown = True
                                       CType(form, NotInstalledForm).ButtonClose.PerformClick()
                                   End If
                               End Sub

                   ' Main is expected to return once the dialog is closed.
                   AppLauncher.StartupHost.Main()

                   Assert.True(w_DialogShown)

                   ' When Main has returned, no form at all may remain open.
                   Assert.Empty(Application.OpenForms.Cast(Of Form)())
               End Sub)
    End Sub

End Class
