Imports Microsoft.Web.WebView2.WinForms

''' <summary>
''' The start, the window size, and the AES functions.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub Start_OpensTheMainWindowOnTheStartPage()
        Ui.Run(Sub()
                   ' Points the WebView2 control at a fresh copy of the sample site, so the window
                   ' started by Main below loads its start page from that folder.
                   Environment.SetEnvironmentVariable(WebView2.SiteSetting, Ui.NewSite())
                   Dim w_Title As String = Nothing
                   Dim w_Source As Uri = Nothing
                   Dim w_PageText As String = Nothing
                   Dim w_HasIcon As Boolean = False
                   ' Ui's timer calls this for each open form that is not a message box. It waits
                   ' until the browser core exists and the save button is enabled, which marks the
                   ' start page as loaded. It then records what the asserts need and closes the
                   ' window so that Main can return.
                   Ui.OnForm = Sub(form)
                                   Dim w_Main As HistoryForm = TryCast(form, HistoryForm)
                                   If w_Main IsNot Nothing AndAlso w_Main.WebView.CoreWebView2 IsNot Nothing AndAlso w_Main.ButtonHistorySave.Enabled Then
                                       w_Title = w_Main.Text
                                       w_Source = w_Main.WebView.Source
                                       w_PageText = Ui.PageText(w_Main)
                                       ' The icon is only counted when the HTML save type is also
                                       ' checked, so one flag covers both startup defaults.
                                       w_HasIcon = w_Main.Icon IsNot Nothing AndAlso w_Main.RadioButtonSaveTypeHTML.Checked
                                       w_Main.Close()
                                   End If
                               End Sub

                   AppLauncher.StartupHost.Main()

                   Assert.Equal("AppHistoryViewer Ver1.0.0", w_Title)
                   Assert.Equal("/gp/css/order-history", w_Source.AbsolutePath)
                   Assert.Contains("2024年1月5日", w_PageText)
                   Assert.True(w_HasIcon)
               End Sub)
    End Sub

    <Fact>
    Public Sub WindowSize_IsWrittenOnCloseAndReadOnTheNextStart()
        Ui.Run(Sub()
                   Dim w_Site As String = Ui.NewSite()
                   Dim w_Form As HistoryForm = Ui.OpenHistoryForm(w_Site)
                   ' The INI path is read from the open form, so the test writes to the same file
                   ' that the form uses.
                   Dim w_Ini As String = w_Form._exportOptions.IniFilePath
                   ' Replaces the whole file with an unrelated section just before Close writes
                   ' the size, to show that the write leaves other sections alone.
                   File.WriteAllLines(w_Ini, {"[OTHER]", "KEY=kept"})
                   w_Form.Size = New Drawing.Size(1100, 800)
                   w_Form.Close()

                   Assert.Equal("kept", w_Form._exportOptions.ReadValue("OTHER", "KEY", ""))
                   ' A second window on the same site reads the size saved by the first one, which
                   ' is 1100 by 800.
                   Assert.Equal(New Drawing.Size(1100, 800), Ui.OpenHistoryForm(w_Site).Size)
               End Sub)
    End Sub

    <Fact>
    Public Sub WindowSize_MissingOrNonNumericValuesKeepTheDefaults()
        Ui.Run(Sub()
                   Dim w_Site As String = Ui.NewSite()
                   ' A window is opened only to learn the INI path. All windows are then closed,
                   ' so none writes the file after it is deleted or rewritten.
                   Dim w_Ini As String = Ui.OpenHistoryForm(w_Site)._exportOptions.IniFilePath
                   Dim w_Designed As Drawing.Size = New HistoryForm().Size
                   For Each w_Form As Form In Application.OpenForms.Cast(Of Form)().ToList()
                       w_Form.Close()
                   Next

                   File.Delete(w_Ini)
                   ' With no INI file, the window opens at 1024 by 1024.
                   Assert.Equal(New Drawing.Size(1024, 1024), Ui.OpenHistoryForm(w_Site).Size)

                   ' Both size values are present but are not numbers, so the window keeps the
                   ' size from its designer.
                   File.WriteAllLines(w_Ini, {"[APP_SETTING]", "WINDOW_SIZE_HEIGHT=tall", "WINDOW_SIZE_WIDTH=wide"})
                   Assert.Equal(w_Designed, Ui.OpenHistoryForm(w_Site).Size)
               End Sub)
    End Sub

    <Fact>
    Public Sub Aes_TextRoundTripsAndAWrongKeyFails()
        Ui.Run(Sub()
                   Dim w_Form As New HistoryForm()
                   ' A 16-byte key (bytes 1 to 16) and a 16-byte IV (bytes 101 to 116) are used.
                   Dim w_Key As Byte() = Enumerable.Range(1, 16).Select(Function(i) CByte(i)).ToArray()
                   Dim w_Iv As Byte() = Enumerable.Range(101, 16).Select(Function(i) CByte(i)).ToArray()
                   ' Japanese text checks that characters outside ASCII survive the round trip.
                   Dim w_Cipher As String = w_Form.EncryptAes("注文履歴 2024", w_Key, w_Iv)

                   Assert.Equal("注文履歴 2024", w_Form.DecryptAes(w_Cipher, w_Key, w_Iv))
                   w_Key(0) = 99
                   ' Changing one key byte must make decryption throw. ThrowsAny also accepts a
                   ' subclass of CryptographicException.
                   Assert.ThrowsAny(Of Security.Cryptography.CryptographicException)(Function() w_Form.DecryptAes(w_Cipher, w_Key, w_Iv))
               End Sub)
    End Sub

End Class
