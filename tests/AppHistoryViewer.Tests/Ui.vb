Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs each test's body on one STA thread that owns every form, pumping its messages while the
''' body waits. A timer closes each message box that opens and keeps its text, and hands every other
''' open form to the test's OnForm.
''' </summary>
Friend Module Ui

    Private ReadOnly _work As New System.Collections.Concurrent.BlockingCollection(Of Action)
    Private _thread As Thread

    ''' <summary>
    ''' The texts of the message boxes closed while the current body ran.
    ''' </summary>
    Friend ReadOnly Messages As New List(Of String)

    ''' <summary>
    ''' The exceptions that went unhandled on the UI thread while the current body ran.
    ''' </summary>
    Private ReadOnly _unhandled As New List(Of Exception)

    ''' <summary>
    ''' Called on each timer tick for each open form that is not a message box.
    ''' </summary>
    Friend OnForm As Action(Of Form)

    Private Function StartThread() As Thread
        Dim w_Thread As New Thread(Sub()
                                       AddHandler Application.ThreadException, Sub(sender, e) _unhandled.Add(e.Exception)
                                       WindowsFormsSynchronizationContext.AutoInstall = False
                                       SynchronizationContext.SetSynchronizationContext(New RecordingContext())
                                       For Each w_Action As Action In _work.GetConsumingEnumerable()
                                           w_Action()
                                       Next
                                   End Sub) With {.IsBackground = True}
        w_Thread.SetApartmentState(ApartmentState.STA)
        w_Thread.Start()
        Return w_Thread
    End Function

    ''' <summary>
    ''' Windows Forms' context, but what a posted callback throws (such as an Async Sub's failure) is
    ''' kept as unhandled, as .NET Framework raises it through Application.ThreadException where Mono
    ''' drops it.
    ''' </summary>
    Private Class RecordingContext
        Inherits SynchronizationContext

        Private ReadOnly _forms As New WindowsFormsSynchronizationContext()

        Public Overrides Sub Post(d As SendOrPostCallback, state As Object)
            _forms.Post(Sub(value)
                            Try
                                d(value)
                            Catch ex As Exception
                                _unhandled.Add(ex)
                            End Try
                        End Sub, state)
        End Sub

        Public Overrides Sub Send(d As SendOrPostCallback, state As Object)
            _forms.Send(d, state)
        End Sub

        Public Overrides Function CreateCopy() As SynchronizationContext
            Return Me
        End Function
    End Class

    ''' <summary>
    ''' Runs body on the UI thread and rethrows what it throws. Every form still open afterwards is
    ''' closed.
    ''' </summary>
    Friend Sub Run(ByVal body As Action)
        ' Started here, not by the module's initializer: a thread that touches the module while
        ' that initializer still runs can wait for it forever under Mono.
        If _thread Is Nothing Then _thread = StartThread()
        Dim w_Error As Exception = Nothing
        Dim w_Done As New ManualResetEventSlim()

        _work.Add(Sub()
                      Messages.Clear()
                      _unhandled.Clear()
                      OnForm = Nothing
                      Dim w_Timer As New System.Windows.Forms.Timer With {.Interval = 100}
                      AddHandler w_Timer.Tick, AddressOf OnTick
                      w_Timer.Start()
                      Try
                          body()
                          If _unhandled.Count > 0 Then Throw New AggregateException("unhandled on the UI thread", _unhandled)
                      Catch ex As Exception
                          w_Error = ex
                      Finally
                          w_Timer.Dispose()
                          For Each w_Form As Form In Application.OpenForms.Cast(Of Form)().ToList()
                              w_Form.Close()
                          Next
                          w_Done.Set()
                      End Try
                  End Sub)
        If Not w_Done.Wait(TimeSpan.FromSeconds(120)) Then Throw New TimeoutException("the test's body did not finish")
        If w_Error IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(w_Error).Throw()
    End Sub

    ''' <summary>
    ''' The message boxes whose text is kept already; one that opened too late for the first
    ''' Close is closed again on the next tick.
    ''' </summary>
    Private ReadOnly _messageBoxes As New HashSet(Of Form)

    Private Sub OnTick(sender As Object, e As EventArgs)
        For Each w_Form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            Dim w_Text As FieldInfo = w_Form.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If w_Text IsNot Nothing Then
                If _messageBoxes.Add(w_Form) Then Messages.Add(CStr(w_Text.GetValue(w_Form)))
                w_Form.Close()

            ElseIf OnForm IsNot Nothing Then
                OnForm(w_Form)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Pumps messages until condition holds; fails after the given seconds.
    ''' </summary>
    Friend Sub WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 20)
        Dim w_Until As Date = Date.Now.AddSeconds(seconds)
        While Not condition()
            If Date.Now > w_Until Then Throw New TimeoutException("the awaited condition never held")
            Application.DoEvents()
            Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>
    ''' Pumps messages for the given milliseconds.
    ''' </summary>
    Friend Sub Pump(ByVal milliseconds As Integer)
        Dim w_Until As Date = Date.Now.AddMilliseconds(milliseconds)
        WaitFor(Function() Date.Now > w_Until)
    End Sub

    ''' <summary>
    ''' Opens the main window on the stand-in site folder site and waits until its start page has
    ''' loaded.
    ''' </summary>
    Friend Function OpenHistoryForm(ByVal site As String) As HistoryForm
        Environment.SetEnvironmentVariable(Microsoft.Web.WebView2.WinForms.WebView2.SiteSetting, site)
        Dim w_Form As New HistoryForm()
        w_Form.Show()
        WaitFor(Function() w_Form.WebView.CoreWebView2 IsNot Nothing AndAlso w_Form.ButtonHistorySave.Enabled)
        Return w_Form
    End Function

    ''' <summary>
    ''' Raises control's MouseClick, as a click with the left button does.
    ''' </summary>
    Friend Sub RaiseMouseClick(ByVal control As Control)
        GetType(Control).GetMethod("OnMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).
            Invoke(control, {New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)})
    End Sub

    ''' <summary>
    ''' Clicks the link that the browser stand-in shows with the given text.
    ''' </summary>
    Friend Sub ClickLink(ByVal form As HistoryForm, ByVal text As String)
        Dim w_Link As LinkLabel = AllControls(form.WebView).OfType(Of LinkLabel)().First(Function(link) link.Text = text)
        GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).
            Invoke(w_Link, {New LinkLabelLinkClickedEventArgs(w_Link.Links(0))})
    End Sub

    ''' <summary>
    ''' The text that the browser stand-in shows for the loaded page.
    ''' </summary>
    Friend Function PageText(ByVal form As HistoryForm) As String
        Return AllControls(form.WebView).OfType(Of TextBox)().First().Text
    End Function

    Friend Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(child) {child}.Concat(AllControls(child)))
    End Function

    ''' <summary>
    ''' A new temporary folder.
    ''' </summary>
    Friend Function NewFolder() As String
        Dim w_Path As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(w_Path)
        Return w_Path
    End Function

    ''' <summary>
    ''' A copy of the stand-in site in a new folder. Its order-history page is orderHistoryHtml when
    ''' given; the sample's image references point at image files written beside it.
    ''' </summary>
    Friend Function NewSite(Optional ByVal orderHistoryHtml As String = Nothing) As String
        Dim w_Site As String = NewFolder()
        Dim w_Sample As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "site")
        For Each w_File As String In Directory.GetFiles(w_Sample, "*", SearchOption.AllDirectories)
            Dim w_Copy As String = Path.Combine(w_Site, w_File.Substring(w_Sample.Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(w_Copy))
            File.Copy(w_File, w_Copy)
        Next
        Dim w_Page As String = Path.Combine(w_Site, "gp", "css", "order-history.html")
        Directory.CreateDirectory(Path.Combine(w_Site, "images"))
        For Each w_Name As String In {"glass-mug", "wooden-coasters", "tea-spoons"}
            File.WriteAllBytes(Path.Combine(w_Site, "images", w_Name & ".jpg"), Text.Encoding.ASCII.GetBytes("image of " & w_Name))
        Next
        File.WriteAllText(w_Page, If(orderHistoryHtml, File.ReadAllText(w_Page)).Replace("""images/", """" & New Uri(w_Site).AbsoluteUri & "/images/"))
        Return w_Site
    End Function

End Module
