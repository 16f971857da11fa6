''' <summary>Shift+F5: the report's printer, kept in the screen-definition file.</summary>
Public Class SettingsTests

    ''' <summary>Chooses strPrinter in the settings form and presses OK (or Cancel).</summary>
    Private Function fnc選択(strPrinter As String, Optional blnOK As Boolean = True) As Action(Of Form)
        Return Sub(f)
                   ' Selects the item in the form's ListBox, then confirms or cancels through the
                   ' form's own Accept or Cancel button.
                   f.Controls.OfType(Of ListBox).First.SelectedItem = strPrinter
                   If blnOK Then f.AcceptButton.PerformClick() Else f.CancelButton.PerformClick()
               End Sub
    End Function

    ''' <summary>The definition file as the program reads it at its start.</summary>
    Private Function fnc定義() As mFrmH0806MTA.XmlData
        Dim strFile As String = IO.Path.Combine(gstrAPL_PATH, "INI", "H0806MTA_買掛元帳.xml")
        ' Reads the file from disk on every call, so the asserts see what was written to it, not
        ' what is held in memory.
        Using rdr As New IO.StreamReader(strFile, System.Text.Encoding.GetEncoding("Shift_JIS"))
            Return DirectCast(New System.Xml.Serialization.XmlSerializer(GetType(mFrmH0806MTA.XmlData)).Deserialize(rdr), mFrmH0806MTA.XmlData)
        End Using
    End Function

    <Fact>
    Public Sub The_printer_chosen_with_OK_survives_a_restart_and_Cancel_changes_nothing()
        App.Start()
        Try
            App.Run(Sub() App.mfrmMain.gFrmプリント範囲_Out(17), fnc選択("PDF"))
            Assert.Equal("PDF", gstrPrinterNm)
            ' OK updates the global, entry 11 of the header names and the file all at once.
            Assert.Equal("PDF", gFrmプリント範囲.CntHP.mcntHP_NAME(11))
            Assert.Equal("PDF", fnc定義().Xmlプリンター)
            ' The title list is comma-separated; entry 17 is trimmed because it may carry trailing
            ' spaces.
            Assert.Equal("買掛元帳", RTrim(Split(fnc定義().Xmlタイトル, ",")(17)))

            ' Cancel with a different selection leaves "PDF" in both memory and the file.
            App.Run(Sub() App.mfrmMain.gFrmプリント範囲_Out(17), fnc選択("", False))
            Assert.Equal("PDF", gstrPrinterNm)
            Assert.Equal("PDF", fnc定義().Xmlプリンター)
        Finally
            App.Run(Sub() App.mfrmMain.gFrmプリント範囲_Out(17), fnc選択(""))
        End Try
        Assert.Equal("", fnc定義().Xmlプリンター)
    End Sub

End Class
