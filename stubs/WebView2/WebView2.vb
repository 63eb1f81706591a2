' A stand-in for the WebView2 browser control (package Microsoft.Web.WebView2) where its browser
' runtime can't run: the same type and members as the form and its designer code use. It shows the
' loaded page's text and links; CoreWebView2 beside it does the browsing.

Imports Microsoft.Web.WebView2.Core

Namespace Microsoft.Web.WebView2.WinForms

    ''' <summary>
    ''' The browser control. Its runtime counts as installed when the setting SiteSetting names an
    ''' existing folder: the stand-in site whose pages it loads.
    ''' </summary>
    Public Class WebView2
        Inherits Control
        Implements ComponentModel.ISupportInitialize

        ''' <summary>
        ''' The environment variable that names the folder of the stand-in site.
        ''' </summary>
        Public Const SiteSetting As String = "WEBVIEW2_STUB_SITE"

        Private ReadOnly _pageText As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical, .Dock = DockStyle.Fill}
        Private ReadOnly _pageLinks As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True}
        Private _source As Uri
        Private _coreWebView2 As CoreWebView2

        Public Event CoreWebView2InitializationCompleted As EventHandler(Of CoreWebView2InitializationCompletedEventArgs)
        Public Event NavigationStarting As EventHandler(Of CoreWebView2NavigationStartingEventArgs)
        Public Event NavigationCompleted As EventHandler(Of CoreWebView2NavigationCompletedEventArgs)

        Public Sub New()
            Controls.Add(_pageText)
            Controls.Add(_pageLinks)
        End Sub

        Public Property AllowExternalDrop As Boolean
        Public Property CreationProperties As Object
        Public Property DefaultBackgroundColor As Color
        Public Property ZoomFactor As Double = 1.0

        ''' <summary>
        ''' The browser core; Nothing until EnsureCoreWebView2Async has finished.
        ''' </summary>
        Public ReadOnly Property CoreWebView2 As CoreWebView2
            Get
                Return _coreWebView2
            End Get
        End Property

        ''' <summary>
        ''' The page shown. Set before the core exists, it is loaded once the core is ready.
        ''' </summary>
        Public Property Source As Uri
            Get
                Return _source
            End Get
            Set(value As Uri)
                If _coreWebView2 Is Nothing Then
                    _source = value
                Else
                    _coreWebView2.Navigate(value.AbsoluteUri)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Creates the core on a later turn of the message loop, then loads Source. Fails with
        ''' WebView2RuntimeNotFoundException when the site setting is missing or its folder isn't
        ''' there; CoreWebView2InitializationCompleted is raised either way, before the failure.
        ''' </summary>
        Public Async Function EnsureCoreWebView2Async(Optional environment As CoreWebView2Environment = Nothing) As Task
            Await Task.Yield()
            If _coreWebView2 IsNot Nothing Then Return

            Dim w_Site As String = System.Environment.GetEnvironmentVariable(SiteSetting)
            If String.IsNullOrEmpty(w_Site) OrElse Not IO.Directory.Exists(w_Site) Then
                RaiseEvent CoreWebView2InitializationCompleted(Me, New CoreWebView2InitializationCompletedEventArgs(False))
                Throw New WebView2RuntimeNotFoundException(New IO.FileNotFoundException("指定されたファイルが見つかりません。"))
            End If

            _coreWebView2 = New CoreWebView2(Me, w_Site)
            RaiseEvent CoreWebView2InitializationCompleted(Me, New CoreWebView2InitializationCompletedEventArgs(True))
            If _source IsNot Nothing Then _coreWebView2.Navigate(_source.AbsoluteUri)
        End Function

        Public Function ExecuteScriptAsync(ByVal script As String) As Task(Of String)
            Return _coreWebView2.ExecuteScriptAsync(script)
        End Function

        Friend Sub RaiseNavigationStarting(ByVal e As CoreWebView2NavigationStartingEventArgs)
            RaiseEvent NavigationStarting(Me, e)
        End Sub

        Friend Sub RaiseNavigationCompleted(ByVal e As CoreWebView2NavigationCompletedEventArgs)
            RaiseEvent NavigationCompleted(Me, e)
        End Sub

        ''' <summary>
        ''' Shows a loaded page: its text as a browser lays it out, and a link label for each of its
        ''' links.
        ''' </summary>
        Friend Sub ShowPage(ByVal source As Uri, ByVal text As String, ByVal links As IEnumerable(Of AngleSharp.Dom.IElement))
            _source = source
            _pageText.Text = text.Replace(vbLf, vbCrLf)
            _pageLinks.Controls.Clear()
            For Each w_Anchor As AngleSharp.Dom.IElement In links
                Dim w_Link As New LinkLabel With {.Text = w_Anchor.TextContent.Trim(), .Tag = w_Anchor, .AutoSize = True}
                AddHandler w_Link.LinkClicked, Sub(sender, e) _coreWebView2.FollowLink(CType(CType(sender, LinkLabel).Tag, AngleSharp.Dom.IElement))
                _pageLinks.Controls.Add(w_Link)
            Next
        End Sub

        Public Sub BeginInit() Implements ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ComponentModel.ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
