Imports Microsoft.Web.WebView2.Core

Partial Public Class HistoryForm
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.ButtonPath = New System.Windows.Forms.Button()
        Me.WebView = New Microsoft.Web.WebView2.WinForms.WebView2()
        Me.ButtonHistoryGo = New System.Windows.Forms.Button()
        Me.TextBoxPath = New System.Windows.Forms.TextBox()
        Me.ButtonHistorySave = New System.Windows.Forms.Button()
        Me.GroupBoxSaveType = New System.Windows.Forms.GroupBox()
        Me.RadioButtonSaveTypeCSV = New System.Windows.Forms.RadioButton()
        Me.RadioButtonSaveTypeHTML = New System.Windows.Forms.RadioButton()
        Me.RadioButtonSaveTypeTEXT = New System.Windows.Forms.RadioButton()
        Me.ButtonFolderOpen = New System.Windows.Forms.Button()
        Me.LabelOutPutResult = New System.Windows.Forms.Label()
        CType(Me.WebView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxSaveType.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonPath
        '
        Me.ButtonPath.Location = New System.Drawing.Point(12, 64)
        Me.ButtonPath.Name = "ButtonPath"
        Me.ButtonPath.Size = New System.Drawing.Size(130, 30)
        Me.ButtonPath.TabIndex = 1
        Me.ButtonPath.Text = "保存先設定"
        Me.ButtonPath.UseVisualStyleBackColor = True
        '
        'WebView
        '
        Me.WebView.AllowExternalDrop = True
        Me.WebView.BackColor = System.Drawing.SystemColors.Control
        Me.WebView.CreationProperties = Nothing
        Me.WebView.DefaultBackgroundColor = System.Drawing.Color.White
        Me.WebView.Location = New System.Drawing.Point(16, 182)
        Me.WebView.Name = "WebView"
        Me.WebView.Size = New System.Drawing.Size(323, 260)
        Me.WebView.Source = New System.Uri("https://www.amazon.co.jp/gp/css/order-history?ref_=nav_orders_first", System.UriKind.Absolute)
        Me.WebView.TabIndex = 4
        Me.WebView.ZoomFactor = 1R
        '
        'ButtonHistoryGo
        '
        Me.ButtonHistoryGo.Location = New System.Drawing.Point(13, 12)
        Me.ButtonHistoryGo.Name = "ButtonHistoryGo"
        Me.ButtonHistoryGo.Size = New System.Drawing.Size(130, 30)
        Me.ButtonHistoryGo.TabIndex = 0
        Me.ButtonHistoryGo.Text = "注文履歴へ"
        Me.ButtonHistoryGo.UseVisualStyleBackColor = True
        '
        'TextBoxPath
        '
        Me.TextBoxPath.Location = New System.Drawing.Point(153, 68)
        Me.TextBoxPath.MaxLength = 256
        Me.TextBoxPath.Name = "TextBoxPath"
        Me.TextBoxPath.ReadOnly = True
        Me.TextBoxPath.Size = New System.Drawing.Size(279, 23)
        Me.TextBoxPath.TabIndex = 2
        '
        'ButtonHistorySave
        '
        Me.ButtonHistorySave.Location = New System.Drawing.Point(12, 118)
        Me.ButtonHistorySave.Name = "ButtonHistorySave"
        Me.ButtonHistorySave.Size = New System.Drawing.Size(130, 30)
        Me.ButtonHistorySave.TabIndex = 6
        Me.ButtonHistorySave.Text = "注文履歴保存"
        Me.ButtonHistorySave.UseVisualStyleBackColor = True
        '
        'GroupBoxSaveType
        '
        Me.GroupBoxSaveType.Controls.Add(Me.RadioButtonSaveTypeCSV)
        Me.GroupBoxSaveType.Controls.Add(Me.RadioButtonSaveTypeHTML)
        Me.GroupBoxSaveType.Controls.Add(Me.RadioButtonSaveTypeTEXT)
        Me.GroupBoxSaveType.Location = New System.Drawing.Point(153, 100)
        Me.GroupBoxSaveType.Name = "GroupBoxSaveType"
        Me.GroupBoxSaveType.Size = New System.Drawing.Size(279, 58)
        Me.GroupBoxSaveType.TabIndex = 6
        Me.GroupBoxSaveType.TabStop = False
        Me.GroupBoxSaveType.Text = "保存形式"
        '
        'RadioButtonSaveTypeCSV
        '
        Me.RadioButtonSaveTypeCSV.AutoSize = True
        Me.RadioButtonSaveTypeCSV.Location = New System.Drawing.Point(88, 23)
        Me.RadioButtonSaveTypeCSV.Name = "RadioButtonSaveTypeCSV"
        Me.RadioButtonSaveTypeCSV.Size = New System.Drawing.Size(56, 20)
        Me.RadioButtonSaveTypeCSV.TabIndex = 4
        Me.RadioButtonSaveTypeCSV.TabStop = True
        Me.RadioButtonSaveTypeCSV.Text = "CSV"
        Me.RadioButtonSaveTypeCSV.UseVisualStyleBackColor = True
        '
        'RadioButtonSaveTypeHTML
        '
        Me.RadioButtonSaveTypeHTML.AutoSize = True
        Me.RadioButtonSaveTypeHTML.Location = New System.Drawing.Point(16, 23)
        Me.RadioButtonSaveTypeHTML.Name = "RadioButtonSaveTypeHTML"
        Me.RadioButtonSaveTypeHTML.Size = New System.Drawing.Size(65, 20)
        Me.RadioButtonSaveTypeHTML.TabIndex = 3
        Me.RadioButtonSaveTypeHTML.TabStop = True
        Me.RadioButtonSaveTypeHTML.Text = "HTML"
        Me.RadioButtonSaveTypeHTML.UseVisualStyleBackColor = True
        '
        'RadioButtonSaveTypeTEXT
        '
        Me.RadioButtonSaveTypeTEXT.AutoSize = True
        Me.RadioButtonSaveTypeTEXT.Location = New System.Drawing.Point(151, 23)
        Me.RadioButtonSaveTypeTEXT.Name = "RadioButtonSaveTypeTEXT"
        Me.RadioButtonSaveTypeTEXT.Size = New System.Drawing.Size(122, 20)
        Me.RadioButtonSaveTypeTEXT.TabIndex = 5
        Me.RadioButtonSaveTypeTEXT.TabStop = True
        Me.RadioButtonSaveTypeTEXT.Text = "プレーンテキスト"
        Me.RadioButtonSaveTypeTEXT.UseVisualStyleBackColor = True
        '
        'ButtonFolderOpen
        '
        Me.ButtonFolderOpen.Location = New System.Drawing.Point(443, 64)
        Me.ButtonFolderOpen.Name = "ButtonFolderOpen"
        Me.ButtonFolderOpen.Size = New System.Drawing.Size(53, 30)
        Me.ButtonFolderOpen.TabIndex = 2
        Me.ButtonFolderOpen.Text = "開く"
        Me.ButtonFolderOpen.UseVisualStyleBackColor = True
        '
        'LabelOutPutResult
        '
        Me.LabelOutPutResult.AutoSize = True
        Me.LabelOutPutResult.Location = New System.Drawing.Point(443, 123)
        Me.LabelOutPutResult.Name = "LabelOutPutResult"
        Me.LabelOutPutResult.Size = New System.Drawing.Size(71, 16)
        Me.LabelOutPutResult.TabIndex = 7
        Me.LabelOutPutResult.Text = "出力結果"
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1008, 729)
        Me.Controls.Add(Me.LabelOutPutResult)
        Me.Controls.Add(Me.ButtonFolderOpen)
        Me.Controls.Add(Me.GroupBoxSaveType)
        Me.Controls.Add(Me.ButtonHistorySave)
        Me.Controls.Add(Me.TextBoxPath)
        Me.Controls.Add(Me.ButtonHistoryGo)
        Me.Controls.Add(Me.WebView)
        Me.Controls.Add(Me.ButtonPath)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimumSize = New System.Drawing.Size(1024, 768)
        Me.Name = "FrmMain"
        Me.Text = "EvteZo"
        CType(Me.WebView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxSaveType.ResumeLayout(False)
        Me.GroupBoxSaveType.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    'WebView2 の初期化
    Private Async Sub InitializeWebView()
        Try
            ' Nothing selects the default runtime environment and user-data folder.
            Await WebView.EnsureCoreWebView2Async(Nothing)
        Catch ex As Exception
            'ランタイムが見つからない場合はダイアログを表示して終了
            If ex.InnerException IsNot Nothing AndAlso ex.InnerException.ToString().IndexOf("指定されたファイルが見つかりません。") >= 0 Then
                ' This check relies on the localized runtime error text. Any other failure shows an
                ' error message and leaves the form open.
                AppLauncher.StartupHost.WebViewRuntimeDialog.ShowDialog()
                Me.Close()
                Me.Dispose()
            Else
                MessageBox.Show(Me, "[初期化]Webコントロールに問題が発生しました。", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Try
    End Sub

    'WebView2 の初期化完了後の処理
    Private Async Sub OnWebViewInitialized(sender As Object, e As CoreWebView2InitializationCompletedEventArgs) Handles WebView.CoreWebView2InitializationCompleted
        ' 初期化に失敗した場合は CoreWebView2 がないため何もしない (InitializeWebView 側で処理)
        If e.IsSuccess = False Then Exit Sub
        '新しいウィンドウを開かせない
        AddHandler WebView.CoreWebView2.NewWindowRequested, AddressOf OnNewWindowRequested
        ' Runs before any page script in each new document, so script calls to window.open get
        ' null, while links that ask for a new window go to the NewWindowRequested handler.
        Await WebView.CoreWebView2.AddScriptToExecuteOnDocumentCreatedAsync("window.open = function(){ return null; };")
    End Sub
End Class
