' Event handlers and helpers for a form that hosts a WebView2 browser, keeps its navigation on one
' allowed host, and drives a save button and output-folder controls. Load creates the options and
' bridge objects, restores the window size from an ini file next to the executable and starts
' WebView2; closing writes the size back under the same ini keys. The navigation events switch the
' save button between a disabled "viewing" state and enabled, and record the page Uri that
' BuildPagePath later turns into a numbered file name. _formState is shared by the handlers: it
' holds the current Uri, the output name, a four-slot recent-line history and a re-entry flag for
' the history button. Base64 and AES helpers turn stored text constants back into readable
' strings.
Partial Public Class HistoryForm
    Inherits System.Windows.Forms.Form

    '========================================================================================================================
    ' フォームロード
    '========================================================================================================================
    Private Sub OnFormLoad(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Every exception in this handler is caught and ignored, so if one step throws, the steps
        ' after it (tab order, WebView2 settings) are not applied and no message is shown.
        Try

            '------------------------------------------------------------
            ' 変数の初期値設定
            '------------------------------------------------------------
            '設定ファイル情報
            _exportOptions = New ExportOptions
            'WebView連携
            _bridge = New HistoryStore(Me)
            '設定ファイル
            _exportOptions.IniFilePath = System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\" & Application.ProductName & ".ini"
            ' The ini file is named after the product and sits in the executable's folder, and the
            ' title adds the product version; both values come from the assembly information.
            Me.Text = Application.ProductName & " Ver" & Application.ProductVersion
            'アイコン設定
            Me.Icon = My.Resources.MagAmazonHistory

            '------------------------------------------------------------
            ' 見た目の設定
            '------------------------------------------------------------
            '保存先ボタン
            ButtonPath.Enabled = False
            ' The trailing backslash matters: later code calls GetDirectoryName on this text,
            ' which only returns the folder itself when the text ends in a separator.
            TextBoxPath.Text = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\"
            'フォームの前回サイズ設定
            LoadWindowSize()
            'webview2
            WebView.Size = New System.Drawing.Size(Me.Size.Width - 40, Me.Size.Height - WebViewHeightMargin)
            'WebView2初期化
            InitializeWebView()
            ' ButtonPath stays disabled while WebView2 is starting. InitializeWebView is not
            ' awaited, so it is enabled again before initialisation finishes.
            ButtonPath.Enabled = True

            'ラジオボタン
            RadioButtonSaveTypeHTML.Checked = True

            '------------------------------------------------------------
            ' 変数設定
            '------------------------------------------------------------
            _formState.RecentLines = New String(4) {}
            ' Slot 0 is left as Nothing; PushRecentLine only uses slots 1 to 4, so the
            ' five-element array holds four lines, with the newest in slot 1.
            _formState.RecentLines(1) = ""
            _formState.RecentLines(2) = ""
            _formState.RecentLines(3) = ""
            _formState.RecentLines(4) = ""
            _formState.IsRequired = False
            _formState.IsLocked = False

            '保存ボタン初期表示
            SetSaveButtonBusy(False)

            '------------------------------------------------------------
            ' タブ順 変更 
            '------------------------------------------------------------
            LabelOutPutResult.Text = ""

            ' Tab order starts at the history button and ends at the WebView, with the three
            ' format radio buttons ordered HTML, CSV, TEXT inside their group.
            ButtonHistoryGo.TabIndex = 0
            ButtonPath.TabIndex = 1
            TextBoxPath.TabIndex = 2
            ButtonFolderOpen.TabIndex = 3
            ButtonHistorySave.TabIndex = 4
            GroupBoxSaveType.TabIndex = 5
            RadioButtonSaveTypeHTML.TabIndex = 6
            RadioButtonSaveTypeCSV.TabIndex = 7
            RadioButtonSaveTypeTEXT.TabIndex = 8
            WebView.TabIndex = 9

            '------------------------------------------------------------
            ' WebView2設定
            '------------------------------------------------------------
            WebView.CoreWebView2.Settings.AreDefaultScriptDialogsEnabled = False
            ' With host objects disallowed, page scripts cannot reach any .NET object through
            ' WebView2's host-object bridge; default script dialogs and the status bar are also
            ' turned off.
            WebView.CoreWebView2.Settings.AreHostObjectsAllowed = False
            WebView.CoreWebView2.Settings.IsStatusBarEnabled = False
            ' With the built-in error page off, a failed navigation does not show the browser's
            ' own error page.
            WebView.CoreWebView2.Settings.IsBuiltInErrorPageEnabled = False

        Catch ex As Exception

        End Try
    End Sub

    '========================================================================================================================
    ' WebView2初期化
    '========================================================================================================================
    Async Sub StartInitializeWebView()
        ' 実行フォルダにWebView2Dataを入れる
        Dim webView2Environment =
            Await Microsoft.Web.WebView2.Core.CoreWebView2Environment.CreateAsync(Nothing,
                IO.Path.GetDirectoryName(Application.ExecutablePath) & "\WebView2Data", Nothing)
        ' WebView2の初期化を行う
        Await Me.WebView.EnsureCoreWebView2Async(webView2Environment)
    End Sub

    '========================================================================================================================
    ' WebView2で作成されたウィンドウを開かずにWebView2で開く
    '========================================================================================================================
    Private Sub OnNewWindowRequested(sender As Object, e As Microsoft.Web.WebView2.Core.CoreWebView2NewWindowRequestedEventArgs)
        ' Setting Handled to True stops WebView2 from opening a separate popup window, and Stop
        ' halts loading in any target window supplied with the request; nothing here navigates the
        ' existing view to the requested Uri.
        Try
            'WebView2で作成されたウィンドウを開かない
            e.Handled = True
            'Javascriptによって作成されたウィンドウは閉じる
            If e.NewWindow IsNot Nothing Then
                e.NewWindow.Stop()
            End If
        Catch ex As Exception

        End Try
    End Sub

    '========================================================================================================================
    ' リサイズ
    '========================================================================================================================
    Private Sub OnFormResize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Uses the same formula as form load: the view is 40 pixels narrower than the form and
        ' WebViewHeightMargin pixels shorter, so a 1024 by 768 form gives a view 984 wide and 768
        ' minus WebViewHeightMargin high.
        Try

            '------------------------------------------------------------
            ' 見た目の設定
            '------------------------------------------------------------
            'webview2
            WebView.Size = New System.Drawing.Size(Me.Size.Width - 40, Me.Size.Height - WebViewHeightMargin)

        Catch ex As Exception

        End Try
    End Sub

    '========================================================================================================================
    ' [注文履歴へ]
    'ログインしていない場合はログインを促す
    '========================================================================================================================
    Private Sub OnLoginPageCheck(sender As Object, e As MouseEventArgs) Handles ButtonHistoryGo.MouseClick
        ' The Finally clears IsOpeningHistory on every exit path, including when the guard skips
        ' the body, so the flag is True only while this handler is running.
        Try

            'ユーザーのインタラプトフラグがOFFならば
            If _formState.IsOpeningHistory = False Then
                ' Navigation is attempted only after the WebView2 core exists; CoreWebView2 is
                ' Nothing until initialisation has finished.
                If WebView IsNot Nothing And WebView.CoreWebView2 IsNot Nothing Then
                    ' ボタンの２度押し対応 （処理後設定）
                    _formState.IsOpeningHistory = True

                    'URLに飛ぶ （History）
                    WebView.CoreWebView2.Navigate(DecodeBase64Text(EncodedText02, False))

                    'ログインしていない場合
                    If (WebView.Source.ToString.IndexOf(DecodeBase64Text(EncodedText06, False)) >= 0) Then
                        ' Shown when the view's current Source contains the decoded marker text;
                        ' it only prompts the user and does not change the page.
                        MessageBox.Show(Me, "ログインしてください。", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                End If
            End If
        Catch ex As Exception

        Finally
            _formState.IsOpeningHistory = False
        End Try
    End Sub

    '========================================================================================================================
    ' [保存]
    '========================================================================================================================
    Private Async Sub OnHistorySaveClick(sender As Object, Optional e As MouseEventArgs = Nothing) Handles ButtonHistorySave.MouseClick
        ' Passes the same sender and arguments on to ButtonOUT_Click; e is optional so this can
        ' also be called from code without mouse arguments.
        ButtonOUT_Click(sender, e)
    End Sub

    '========================================================================================================================
    '　[保存先]
    '========================================================================================================================
    Private Sub OnBrowsePathClick(sender As Object, e As MouseEventArgs) Handles ButtonPath.MouseClick

        ' The starting folder is chosen in stages: the executable's folder first, then the folder
        ' part of TextBoxPath if it exists, then Documents if reading that path throws.
        Dim w_FolderBrowserDialog As New System.Windows.Forms.FolderBrowserDialog With {
            .Description = "出力先のフォルダーを選択してください。",
            .RootFolder = System.Environment.SpecialFolder.Desktop,
            .ShowNewFolderButton = True
            }
        'デフォルトのフォルダを設定
        w_FolderBrowserDialog.SelectedPath = System.IO.Path.GetDirectoryName(Application.ExecutablePath)
        Try
            'デフォルトのフォルダを設定
            If String.IsNullOrEmpty(TextBoxPath.Text) = False Then
                'フォルダが存在すればそれをデフォルト
                If IO.Directory.Exists(IO.Path.GetDirectoryName(TextBoxPath.Text)) = True Then
                    ' GetDirectoryName removes the last segment, so "C:\Out\" becomes "C:\Out";
                    ' without the stored trailing backslash, "C:\Out" would become its parent
                    ' "C:\".
                    w_FolderBrowserDialog.SelectedPath = IO.Path.GetDirectoryName(TextBoxPath.Text)
                End If
            End If
        Catch ex As Exception
            ' Reached when the text in TextBoxPath cannot be handled as a path by GetDirectoryName
            ' or Directory.Exists.
            w_FolderBrowserDialog.SelectedPath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\"
        End Try

        If w_FolderBrowserDialog.ShowDialog(Me) = DialogResult.OK Then
            ' The backslash is added so the box keeps the folder-with-trailing-separator form that
            ' the other path code here relies on.
            TextBoxPath.Text = w_FolderBrowserDialog.SelectedPath & "\"
        End If
        w_FolderBrowserDialog.Dispose()

    End Sub

    '========================================================================================================================
    ' [開く]
    '========================================================================================================================
    Private Sub OnOpenFolderClick(sender As Object, e As MouseEventArgs) Handles ButtonFolderOpen.MouseClick
        Try
            'ファイルパスがブランク、またはディレクトリの異常は除外
            If String.IsNullOrEmpty(TextBoxPath.Text) = True Or IO.Directory.Exists(TextBoxPath.Text) = False Then
                MessageBox.Show(Me, "保存先に問題があります。", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            ' Process.Start is given the folder path itself and relies on shell execution to open
            ' it; any failure goes to the Catch and shows an error box.
            Process.Start(TextBoxPath.Text)
        Catch ex As Exception
            MessageBox.Show(Me, "[開く]保存先を開けません。", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '========================================================================================================================
    '外部サイトへのアクセス規制
    '========================================================================================================================
    Private Sub OnNavigationStarting(sender As Object, e As Microsoft.Web.WebView2.Core.CoreWebView2NavigationStartingEventArgs) Handles WebView.NavigationStarting
        ' Each navigation first clears the last output result and name and disables the save
        ' button as "viewing"; OnNavigationCompleted enables it again.
        Try
            '遷移先のURLを記録
            _formState.SourceUri = New Uri(e.Uri)
            '出力結果をクリア
            LabelOutPutResult.Text = ""
            _formState.OutputFileName = ""
            'ページ表示中
            SetSaveButtonViewing(False)

            ' amazonでない場合
            Dim w_AllowedHost As String = DecodeBase64Text(AllowedHostFragment, False)
            Dim w_Host As String = _formState.SourceUri.Host
            If (String.Equals(w_Host, w_AllowedHost, StringComparison.OrdinalIgnoreCase) OrElse
                w_Host.EndsWith("." & w_AllowedHost, StringComparison.OrdinalIgnoreCase)) = False Then

                ' Runs script from a stored constant in the current page before the navigation is
                ' cancelled; the returned task is not awaited, so the handler does not wait for
                ' the script.
                WebView.CoreWebView2.ExecuteScriptAsync(DecodeBase64Text(BlockForeignHostScript, False))

                '遷移をキャンセルする
                e.Cancel = True
                ' 保存のファイル名は表示中のページのURLから作る
                _formState.SourceUri = WebView.Source
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' e.IsSuccess is not checked, so the save button is enabled whenever this event is raised,
    ''' failed loads included.
    ''' </summary>
    Private Sub OnNavigationCompleted(sender As Object, e As Microsoft.Web.WebView2.Core.CoreWebView2NavigationCompletedEventArgs) Handles WebView.NavigationCompleted
        'ページ表示完了
        SetSaveButtonViewing(True)
    End Sub

    '========================================================================================================================
    ' フォームクローズ（終了）
    '========================================================================================================================
    Private Sub OnFormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            'ウィンドウサイズ （最大化・最小化中は通常表示のサイズ）
            Dim w_Size As System.Drawing.Size = If(Me.WindowState = FormWindowState.Normal, Me.Size, Me.RestoreBounds.Size)
            ' Written under APP_SETTING with the same two keys that LoadWindowSize reads, as plain
            ' integer strings.
            _exportOptions.WriteValue("APP_SETTING", "WINDOW_SIZE_HEIGHT", w_Size.Height.ToString())
            _exportOptions.WriteValue("APP_SETTING", "WINDOW_SIZE_WIDTH", w_Size.Width.ToString())

        Catch ex As Exception

        End Try
    End Sub

    '========================================================================================================================
    '保存処理中の表示切替
    '========================================================================================================================
    Private Sub SetSaveButtonBusy(ByVal isBusy As Boolean)
        ' The busy and viewing states share the same enabled look and differ only in the disabled
        ' caption, so whichever of the two setters runs last decides how the button looks.
        If isBusy = False Then
            '[注文履歴保存]
            ButtonHistorySave.Enabled = True
            ButtonHistorySave.Text = "注文履歴保存"
            ButtonHistorySave.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control)
        Else
            '[注文履歴保存]
            ButtonHistorySave.Enabled = False
            ButtonHistorySave.Text = "処理中"
            ButtonHistorySave.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.ControlDark)
        End If
    End Sub

    '========================================================================================================================
    'ページ表示中の表示切替
    '========================================================================================================================
    Private Sub SetSaveButtonViewing(ByVal isCompleted As Boolean)
        ' Called with False when a navigation starts and True when it completes, so the save
        ' button stays disabled while a page is loading.
        If isCompleted = True Then
            '[注文履歴保存]
            ButtonHistorySave.Enabled = True
            ButtonHistorySave.Text = "注文履歴保存"
            ButtonHistorySave.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control)
        Else
            '[注文履歴保存]
            ButtonHistorySave.Enabled = False
            ButtonHistorySave.Text = "表示中"
            ButtonHistorySave.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.ControlDark)
        End If
    End Sub

    '========================================================================================================================
    '履歴追加
    '========================================================================================================================
    Private Sub PushRecentLine(ByVal line As String)
        '古い物を更に古くする
        _formState.RecentLines(4) = _formState.RecentLines(3)
        ' Shifting from the oldest slot downward copies each value before it is overwritten, and
        ' the old slot 4 is dropped; with slots 1 to 4 holding A, B, C, D, pushing E gives E, A,
        ' B, C.
        _formState.RecentLines(3) = _formState.RecentLines(2)
        _formState.RecentLines(2) = _formState.RecentLines(1)

        '最新を設定
        _formState.RecentLines(1) = line
    End Sub

    '========================================================================================================================
    'ファイルパス修正
    '========================================================================================================================
    Private Function EnsureTrailingSeparator(ByVal path As String) As String

        ' Empty text gives "\"; a Nothing path throws at EndsWith, which BuildPagePath's Catch
        ' turns into an empty result.
        If path.EndsWith("\") = True Then
            Return path
        Else
            Return path & "\"
        End If

    End Function

    '========================================================================================================================
    'ファイル名生成
    '========================================================================================================================
    Private Function BuildPagePath(ByVal filePath As String, ByVal namePart As String, ByVal extension As String, ByVal pageUri As Uri) As String

        Dim w_Path As String = ""
        Dim w_FileName As String = ""
        Dim w_PageNo As Integer = 0

        ' Any failure returns an empty string, for example when GetDirectoryName returns Nothing
        ' for a root such as "C:\" or when the startIndex value is not a number.
        Try

            'パス
            w_Path = EnsureTrailingSeparator(System.IO.Path.GetDirectoryName(filePath))
            'ファイル名
            If pageUri.Query.Contains("startIndex") = False Then
                'ページ指定なし
                w_PageNo = 1
            Else
                'ページ指定あり
                Dim w_Work As String() = Mid(pageUri.Query,
                                     pageUri.Query.IndexOf("startIndex") + Len("startIndex") + 2).Split("&"c)
                ' Mid is 1-based and IndexOf is 0-based, so adding the name length plus 2 skips
                ' "startIndex=": for "?startIndex=20&ref=x" this gives "20", 20 / 10 = 2 and page
                ' 3. The division yields a Double, and CInt rounds halves to even, so both 15 and
                ' 25 give 2 and page 3.
                w_PageNo = CInt(Integer.Parse(w_Work(0)) / 10)
                w_PageNo = w_PageNo + 1
            End If
            ' PadLeft gives "01" through "99", and pages of 100 or more keep all their digits; the
            ' name is a decoded prefix, namePart, an underscore and the page number.
            w_FileName = DecodeBase64Text(EncodedText29, False) & namePart & "_" & w_PageNo.ToString.PadLeft(2, "0"c)
            'パスファイル
            Return w_Path & w_FileName & extension

        Catch ex As Exception

            Return ""
        End Try

    End Function

    '========================================================================================================================
    '画像をBase64文字列で取得
    '========================================================================================================================
    Private Function DownloadImageAsBase64(ByVal imageUrl As String) As String
        ' Downloads to one fixed file name in the InternetCache folder, overwritten on every call
        ' and named .gif only when the URL ends in lowercase ".gif", otherwise .jpg; the whole
        ' file is then read into a buffer of its length and returned as Base64, and any error
        ' returns an empty string.
        Dim w_WebClient As New System.Net.WebClient

        Try
            'ファイルダウンロード
            Dim w_TempFile As String = ""
            If imageUrl.EndsWith(".gif") = True Then
                w_TempFile = Environment.GetFolderPath(Environment.SpecialFolder.InternetCache) &
                "\MagAmazonHistoryTemp.gif"
            Else
                w_TempFile = Environment.GetFolderPath(Environment.SpecialFolder.InternetCache) &
                "\MagAmazonHistoryTemp.jpg"
            End If
            w_WebClient.DownloadFile(imageUrl, w_TempFile)


            'ファイルオープン
            Dim w_Stream As New IO.FileStream(w_TempFile, IO.FileMode.Open, IO.FileAccess.Read)
            'データ取得
            Dim w_ReadBinary As Byte() = New Byte(CInt(w_Stream.Length) - 1) {}
            w_Stream.Read(w_ReadBinary, 0, CInt(w_Stream.Length))
            'ファイルクローズ
            w_Stream.Close()

            Return System.Convert.ToBase64String(w_ReadBinary)

        Catch ex As Exception
            Return ""
        Finally
            w_WebClient.Dispose()
        End Try
    End Function

    '========================================================================================================================
    'Base64デコード
    '========================================================================================================================
    Private Function DecodeBase64Text(ByVal base64Text As String,
                 Optional ByVal isUtf8 As Boolean = False) As String

        'Base64部分のデコード結果はbyte[]となる。
        Dim w_Base64Decode As System.Byte() = System.Convert.FromBase64String(base64Text)

        ' FromBase64String runs before the Try, so malformed Base64 throws to the caller, and only
        ' a text-decoding failure maps to "". False selects UTF-16 little-endian
        ' (Encoding.Unicode), which every call in this file uses.
        Try
            If isUtf8 = True Then
                Return System.Text.Encoding.UTF8.GetString(w_Base64Decode)
            Else
                Return System.Text.Encoding.Unicode.GetString(w_Base64Decode)
            End If

        Catch ex As Exception
            Return ""
        End Try
    End Function

    '========================================================================================================================
    '文字列の暗号化
    '========================================================================================================================
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)>
    Public Function EncryptAes(ByVal plainText As String, ByVal key As Byte(), ByVal iv As Byte()) As String
        ' Text is encoded as UTF-16 little-endian to match DecryptAes. With AesManaged's default
        ' CBC mode and PKCS7 padding, the output is rounded up to the next 16 bytes: "abc" is 6
        ' bytes, which gives 16 bytes and 24 Base64 characters. The key must be 16, 24 or 32 bytes
        ' and the IV 16 bytes, or CreateEncryptor throws.
        Dim plainBytes As Byte() = System.Text.Encoding.Unicode.GetBytes(plainText)

        Debug.WriteLine(String.Format("平文のバイト型配列の長さ={0}", plainBytes.Length))

        Using aes = New System.Security.Cryptography.AesManaged()
            Using encryptor = aes.CreateEncryptor(key, iv)
                Using memory = New IO.MemoryStream()
                    Using stream = New System.Security.Cryptography.CryptoStream(memory, encryptor,
                                                System.Security.Cryptography.CryptoStreamMode.Write)
                        stream.Write(plainBytes, 0, plainBytes.Length)
                    End Using

                    ' This must come after the inner Using ends, because disposing the
                    ' CryptoStream writes the final padded block; reading the memory stream
                    ' earlier would miss that block.
                    Dim encryptedData As Byte() = memory.ToArray()

                    Debug.WriteLine(String.Format("暗号のバイト型配列の長さ={0}", encryptedData.Length))

                    Return System.Convert.ToBase64String(encryptedData)
                End Using
            End Using
        End Using
    End Function

    '========================================================================================================================
    '暗号文の復号
    '========================================================================================================================
    Public Function DecryptAes(ByVal cipherText As String, ByVal key As Byte(), ByVal iv As Byte()) As String
        Dim cipherBytes As Byte() = System.Convert.FromBase64String(cipherText)

        Using aes = New System.Security.Cryptography.AesManaged()
            Using decryptor = aes.CreateDecryptor(key, iv)
                Using cipherStream As IO.MemoryStream = New IO.MemoryStream(cipherBytes, False)
                    Using original As IO.MemoryStream = New IO.MemoryStream
                        Using stream = New System.Security.Cryptography.CryptoStream(cipherStream, decryptor,
                                                System.Security.Cryptography.CryptoStreamMode.Read)
                            ' Reads through the CryptoStream in 4096-byte chunks until Read
                            ' returns 0; a wrong key, a wrong IV or damaged input usually raises a
                            ' CryptographicException during the padding check, which is not caught
                            ' here.
                            Dim buffer As Byte() = New Byte(4095) {}
                            Dim length As Integer = stream.Read(buffer, 0, buffer.Length)
                            While length > 0
                                original.Write(buffer, 0, length)
                                length = stream.Read(buffer, 0, buffer.Length)
                            End While
                        End Using

                        ' Decoded as UTF-16 little-endian to mirror EncryptAes.
                        Dim originalBytes As Byte() = original.ToArray()
                        Return System.Text.Encoding.Unicode.GetString(originalBytes)
                    End Using
                End Using
            End Using
        End Using
    End Function

    '========================================================================================================================
    'フォームの初期サイズを設定する
    '========================================================================================================================
    Public Sub LoadWindowSize()
        Try
            Dim w_size As String

            'ウィンドウ サイズ
            w_size = _exportOptions.ReadValue("APP_SETTING", "WINDOW_SIZE_HEIGHT", "1024")
            ' Passing the String as the ByRef Integer argument makes VB copy the parsed number
            ' back into w_size. For "900" the height is 900; for "abc" TryParse fails and writes
            ' 0, so w_size becomes "0" and the height falls back to 768. A missing key yields the
            ' default "1024".
            Me.Height = CInt(IIf(Integer.TryParse(w_size, w_size), CInt(w_size), 768))
            w_size = _exportOptions.ReadValue("APP_SETTING", "WINDOW_SIZE_WIDTH", "1024")
            ' Same pattern for width, except that an unparsable value falls back to 1024.
            Me.Width = CInt(IIf(Integer.TryParse(w_size, w_size), CInt(w_size), 1024))

        Catch ex As Exception
        End Try
    End Sub

    '========================================================================================================================
    '破棄
    '========================================================================================================================
    <DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' _components is released only on an explicit Dispose, and the base Dispose in Finally
            ' runs even if that release throws.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
