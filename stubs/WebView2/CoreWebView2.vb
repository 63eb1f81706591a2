' A stand-in for the browser core of WebView2 (package Microsoft.Web.WebView2) where its browser
' runtime can't run: it browses a folder of static pages, parsed by AngleSharp, and runs scripts
' in Jint. Only the members that the form uses are here.

Imports AngleSharp
Imports AngleSharp.Dom

Namespace Microsoft.Web.WebView2.Core

    ''' <summary>
    ''' The browser core. The page for a URL is the file at the URL's path under the site folder,
    ''' with .html added; host and query are ignored.
    ''' </summary>
    Public Class CoreWebView2

        Private ReadOnly _view As WinForms.WebView2
        Private ReadOnly _siteFolder As String
        Private ReadOnly _documentScripts As New List(Of String)
        Private _source As Uri
        Private _engine As Jint.Engine

        Public Event NewWindowRequested As EventHandler(Of CoreWebView2NewWindowRequestedEventArgs)

        Friend Sub New(ByVal view As WinForms.WebView2, ByVal siteFolder As String)
            _view = view
            _siteFolder = siteFolder
            LoadDocument("")
        End Sub

        Public ReadOnly Property Settings As New CoreWebView2Settings

        ''' <summary>
        ''' Loads the page for uri, unless a NavigationStarting handler cancels; NavigationCompleted
        ''' follows either way. A meta refresh on the page sends the browser on to its URL.
        ''' </summary>
        Public Sub Navigate(ByVal uri As String)
            Dim w_Starting As New CoreWebView2NavigationStartingEventArgs(uri)
            _view.RaiseNavigationStarting(w_Starting)
            If w_Starting.Cancel Then
                _view.RaiseNavigationCompleted(New CoreWebView2NavigationCompletedEventArgs())
                Return
            End If

            _source = New Uri(uri)
            Dim w_File As String = System.IO.Path.Combine(_siteFolder, System.Uri.UnescapeDataString(_source.AbsolutePath).TrimStart("/"c) & ".html")
            Dim w_Document As IDocument = LoadDocument(If(System.IO.File.Exists(w_File), System.IO.File.ReadAllText(w_File), ""))
            _view.ShowPage(_source, w_Document.Body.GetInnerText(), w_Document.QuerySelectorAll("a[href]"))
            _view.RaiseNavigationCompleted(New CoreWebView2NavigationCompletedEventArgs())

            Dim w_Refresh As IElement = w_Document.QuerySelector("meta[http-equiv=refresh]")
            If w_Refresh IsNot Nothing Then
                Dim w_Content As String = w_Refresh.GetAttribute("content")
                Dim w_At As Integer = w_Content.IndexOf("url=", StringComparison.OrdinalIgnoreCase)
                If w_At >= 0 Then Navigate(New Uri(_source, w_Content.Substring(w_At + 4).Trim()).AbsoluteUri)
            End If
        End Sub

        ''' <summary>
        ''' Runs javaScript in the page on a later turn of the message loop; the result comes back
        ''' JSON-encoded, "null" when it is undefined or the script throws.
        ''' </summary>
        Public Async Function ExecuteScriptAsync(ByVal javaScript As String) As Task(Of String)
            Await Task.Yield()
            Dim w_Result As Jint.Native.JsValue
            Try
                w_Result = _engine.Evaluate(javaScript)
            Catch ex As Jint.Runtime.JavaScriptException
                w_Result = Jint.Native.JsValue.Undefined
            End Try
            Dim w_Json As Jint.Native.JsValue = New Jint.Native.Json.JsonSerializer(_engine).Serialize(w_Result)
            If w_Json.Type = Jint.Runtime.Types.Undefined Then Return "null"
            Return w_Json.ToString().Replace("<", "\u003C")
        End Function

        ''' <summary>
        ''' Runs script in every page loaded from now on, before anything else.
        ''' </summary>
        Public Function AddScriptToExecuteOnDocumentCreatedAsync(ByVal javaScript As String) As Task(Of String)
            _documentScripts.Add(javaScript)
            Return Task.FromResult(_documentScripts.Count.ToString())
        End Function

        ''' <summary>
        ''' Pages load at once here, so there is nothing to stop.
        ''' </summary>
        Public Sub [Stop]()
        End Sub

        ''' <summary>
        ''' A clicked link: one with target="_blank" raises NewWindowRequested and no window opens;
        ''' any other navigates.
        ''' </summary>
        Friend Sub FollowLink(ByVal anchor As IElement)
            Dim w_Target As New Uri(_source, anchor.GetAttribute("href"))
            If String.Equals(anchor.GetAttribute("target"), "_blank", StringComparison.OrdinalIgnoreCase) Then
                RaiseEvent NewWindowRequested(Me, New CoreWebView2NewWindowRequestedEventArgs(w_Target.AbsoluteUri))
            Else
                Navigate(w_Target.AbsoluteUri)
            End If
        End Sub

        ''' <summary>
        ''' Parses html and gives it a new script engine, with document, window and alert, after
        ''' the scripts to run on each new document.
        ''' </summary>
        Private Function LoadDocument(ByVal html As String) As IDocument
            Dim w_Context As IBrowsingContext = BrowsingContext.[New](Configuration.Default.WithCss())
            Dim w_Parser As New AngleSharp.Html.Parser.HtmlParser(New AngleSharp.Html.Parser.HtmlParserOptions(), w_Context)
            Dim w_Document As IDocument = w_Parser.ParseDocument(html)
            _engine = New Jint.Engine()
            _engine.SetValue("document", New ScriptDocument(w_Document))
            _engine.SetValue("alert", New Action(Of Object)(AddressOf Alert))
            _engine.Execute("var window = this;")
            For Each w_Script As String In _documentScripts
                _engine.Execute(w_Script)
            Next
            Return w_Document
        End Function

        Private Sub Alert(ByVal message As Object)
            If Settings.AreDefaultScriptDialogsEnabled Then
                MessageBox.Show(_view.FindForm(), Convert.ToString(message), If(_source Is Nothing, "", _source.Host))
            End If
        End Sub

    End Class

    ''' <summary>
    ''' The document as the page's scripts see it.
    ''' </summary>
    Friend Class ScriptDocument
        Private ReadOnly _document As IDocument

        Public Sub New(ByVal document As IDocument)
            _document = document
        End Sub

        Public Function getElementsByClassName(ByVal classNames As String) As ScriptElement()
            Return _document.GetElementsByClassName(classNames).Select(Function(element) New ScriptElement(element)).ToArray()
        End Function
    End Class

    ''' <summary>
    ''' An element as the page's scripts see it.
    ''' </summary>
    Friend Class ScriptElement
        Private ReadOnly _element As IElement

        Public Sub New(ByVal element As IElement)
            _element = element
        End Sub

        Public ReadOnly Property outerText As String
            Get
                Return _element.GetInnerText()
            End Get
        End Property

        Public ReadOnly Property outerHTML As String
            Get
                Return _element.OuterHtml
            End Get
        End Property
    End Class

    Public Class CoreWebView2Settings
        Public Property AreDefaultScriptDialogsEnabled As Boolean = True
        Public Property AreHostObjectsAllowed As Boolean = True
        Public Property IsStatusBarEnabled As Boolean = True
        Public Property IsBuiltInErrorPageEnabled As Boolean = True
    End Class

    Public Class CoreWebView2Environment
        Public Shared Function CreateAsync(Optional browserExecutableFolder As String = Nothing, Optional userDataFolder As String = Nothing, Optional options As Object = Nothing) As Task(Of CoreWebView2Environment)
            Return Task.FromResult(New CoreWebView2Environment())
        End Function
    End Class

    Public Class CoreWebView2InitializationCompletedEventArgs
        Inherits EventArgs

        Friend Sub New(ByVal isSuccess As Boolean)
            Me.IsSuccess = isSuccess
        End Sub

        Public ReadOnly Property IsSuccess As Boolean
    End Class

    Public Class CoreWebView2NavigationCompletedEventArgs
        Inherits EventArgs
    End Class

    Public Class CoreWebView2NavigationStartingEventArgs
        Inherits EventArgs

        Friend Sub New(ByVal uri As String)
            Me.Uri = uri
        End Sub

        Public ReadOnly Property Uri As String
        Public Property Cancel As Boolean
    End Class

    Public Class CoreWebView2NewWindowRequestedEventArgs
        Inherits EventArgs

        Friend Sub New(ByVal uri As String)
            Me.Uri = uri
        End Sub

        Public ReadOnly Property Uri As String
        Public Property Handled As Boolean
        Public Property NewWindow As CoreWebView2
    End Class

    ''' <summary>
    ''' Thrown when the browser runtime is not installed.
    ''' </summary>
    Public Class WebView2RuntimeNotFoundException
        Inherits Exception

        Public Sub New(ByVal inner As Exception)
            MyBase.New("Couldn't find a compatible Webview2 Runtime installation to host WebViews.", inner)
        End Sub
    End Class

End Namespace
