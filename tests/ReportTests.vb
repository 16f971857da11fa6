''' <summary>
''' The ledger report: F5 preview, F6 printer, F7 PDF through the keys, and the layout rules the pages
''' rest on (running balance, page breaks, per-rate lines).
''' </summary>
Public Class ReportTests

    ''' <summary>December 2026 by date range, every store, supplier and total, with lines.</summary>
    Private Sub sub範囲()
        ' Each output test calls this before pressing its key, so F5, F6 and F7 all print the same
        ' December range and can all expect the same seven pages.
        App.Start()
        App.Run(Sub()
                    With gFrmプリント範囲
                        .txt店舗From.Text = "0" : .txt店舗To.Text = "99999"
                        .txtレポートFrom.Text = "0"
                        .txt日付From.Text = "2026/12/01" : .txt日付To.Text = "2026/12/31"
                        .txt仕入先From.Text = "0" : .txt仕入先To.Text = "999999"
                        .chk1_1.Checked = True : .chk1_2.Checked = True : .chk2_1.Checked = True
                        .rbn1_1.Checked = True : .rbn2_1.Checked = True
                    End With
                End Sub)
    End Sub

    Private Function fncExec(strCmd As String, strArgs As String) As String
        ' Only standard output is redirected, so whatever the tool writes to standard error is not
        ' captured or returned.
        Dim psi As New Diagnostics.ProcessStartInfo(strCmd, strArgs) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Diagnostics.Process = Diagnostics.Process.Start(psi)
            ' The output is read to the end before WaitForExit; waiting first could block if the
            ' tool fills the pipe buffer and stalls.
            Dim strOut As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return strOut
        End Using
    End Function

    <Fact>
    Public Sub F5_shows_the_pages_and_pages_through_them()
        sub範囲()
        Dim intPages As Integer
        Dim strLabel As String = ""
        ' The second delegate receives the form that F5 opens: it counts the pages, pages forward
        ' once, reads the page label and closes the form through its CancelButton.
        App.Run(Sub() App.mfrmMain.gFrmプリント範囲_Out(5),
                Sub(f)
                    Dim frm As mFrmRptPrint = DirectCast(f, mFrmRptPrint)
                    intPages = frm.mlst頁.Count
                    Dim pnl As Control = f.Controls.OfType(Of Panel).First
                    ' One press from the first page should move the label to page 2 of 7.
                    pnl.Controls.OfType(Of Button).First(Function(b) b.Text = "次頁").PerformClick()
                    Assert.NotNull(f.Controls.OfType(Of PictureBox).First.Image)
                    strLabel = pnl.Controls.OfType(Of Label).First.Text
                    f.CancelButton.PerformClick()
                End Sub)
        ' 2 stores with 2 suppliers each in December, and the store total with 3
        Assert.Equal(7, intPages)
        Assert.Equal("2 / 7 頁", strLabel)
    End Sub

    <Fact>
    Public Sub F6_sends_the_pages_to_the_printer()
        sub範囲()
        gstrPrinterNm = ""
        ' The start time is set one second back so that a PDF written in the same second as the
        ' key press still passes the later >= check.
        Dim dtmStart As Date = Now.AddSeconds(-1)
        App.Run(Sub() App.mfrmMain.gFrmプリント範囲_Out(6))
        ' cups-pdf writes to ~/PDF (or the anonymous folder)
        Dim strDirs() As String = {IO.Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF"), "/var/spool/cups-pdf/ANONYMOUS"}
        Dim strFile As String = Nothing
        Dim dtmLimit As Date = Now.AddSeconds(60)
        ' Polls every 500 ms for up to 60 seconds; folders that do not exist are skipped, and a
        ' zero-length file is not yet counted.
        Do While strFile Is Nothing AndAlso Now < dtmLimit
            Threading.Thread.Sleep(500)
            strFile = strDirs.Where(Function(d) IO.Directory.Exists(d)).SelectMany(Function(d) IO.Directory.GetFiles(d, "*.pdf")).
                FirstOrDefault(Function(s) IO.File.GetLastWriteTime(s) >= dtmStart AndAlso New IO.FileInfo(s).Length > 0)
        Loop
        Assert.NotNull(strFile)
        ' A file that is already non-empty may still be growing, so the test waits one more second
        ' before reading it.
        Threading.Thread.Sleep(1000)
        ' The path is quoted in case it holds spaces, and an output name of "-" sends the text to
        ' standard output, which fncExec returns.
        Dim strText As String = fncExec("pdftotext", """" & strFile & """ -")
        Assert.Contains("買掛元帳", strText)
        Assert.Contains("H0806MTA", strText)
        ' pdftotext ends each page with a form feed, so seven pages split into eight pieces.
        Assert.Equal(7, strText.Split(ChrW(12)).Length - 1)
    End Sub

    <Fact>
    Public Sub F7_writes_the_pages_as_images_into_the_chosen_pdf()
        sub範囲()
        Dim strPath As String = IO.Path.Combine(IO.Path.GetTempPath(), "rep_f7_test.pdf")
        Dim strDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "rep_f7_img")
        ' File.Delete does not fail on a missing file, and removing any earlier copy makes sure
        ' pdfinfo reads the file this run writes.
        IO.File.Delete(strPath)
        App.Run(Sub() App.mfrmMain.gFrmプリント範囲_Out(7), App.SaveAs(strPath))
        Assert.Contains("Pages:           7", fncExec("pdfinfo", strPath))
        ' The first page's image, as stored, against the same page drawn by the report again
        IO.Directory.CreateDirectory(strDir)
        ' Extracts only page 1's images, as PNG files named from the prefix "p", so the first one
        ' is p-000.png.
        fncExec("pdfimages", "-png -f 1 -l 1 " & strPath & " " & strDir & "/p")
        Dim bmpPdf As New Drawing.Bitmap(IO.Path.Combine(strDir, "p-000.png"))
        Dim bmpOwn As Drawing.Bitmap = Nothing
        ' A new form renders page 0 again from the current data, which gives a reference to
        ' compare with the stored image.
        App.Run(Sub() bmpOwn = New mFrmRptPrint().fnc頁_Bitmap(0))
        Assert.Equal(bmpOwn.Size, bmpPdf.Size)
        ' Sizes match at this point, so GetPixel stays in range; every 7th row and 3rd column is
        ' sampled, and only the green channel is compared.
        For intY As Integer = 0 To bmpOwn.Height - 1 Step 7
            For intX As Integer = 0 To bmpOwn.Width - 1 Step 3
                Assert.Equal(bmpOwn.GetPixel(intX, intY).G, bmpPdf.GetPixel(intX, intY).G)
            Next
        Next
    End Sub

    ''' <summary>Builds the pages of rows (TENPO, SIIRECD, TYPE, SIIRE, TAX, HENPIN, HARAI, ZAN) with tax rows.</summary>
    Private Function fnc頁(rows()() As Integer, Optional dtbTax As DataTable = Nothing) As List(Of List(Of mFrmRptPrint.行Data))
        App.Start()
        Dim dtbSave As DataTable = gdtbMain, dtbTaxSave As DataTable = gdtbTaxDataTable
        Dim lst As List(Of List(Of mFrmRptPrint.行Data)) = Nothing
        Try
            ' Clone copies the columns but no rows, so the report sees only the test rows; Finally
            ' puts both tables back even when building the pages fails.
            gdtbMain = gdtbMain.Clone()
            gdtbTaxDataTable = dtbTax
            For intCnt As Integer = 0 To rows.Length - 1
                Dim r() As Integer = rows(intCnt)
                ' Values follow gdtbMain's column order, with HENPIN r(5) placed before TAX r(4);
                ' intCnt fills two columns, so each row gets a distinct value in both.
                gdtbMain.Rows.Add(New Object() {r(0), r(1), 20261201, intCnt, r(2), 0, intCnt, 1, "", 0, "商品", 0, r(3), r(5), r(4), 0, r(6), r(7), "", "仕入先" & r(1), ""})
            Next
            ' The pages are built from the swapped tables while the form is being constructed,
            ' which is why the swap surrounds this call.
            App.Run(Sub() lst = New mFrmRptPrint().mlst頁)
        Finally
            gdtbMain = dtbSave
            gdtbTaxDataTable = dtbTaxSave
        End Try
        Return lst
    End Function

    <Fact>
    Public Sub Balance_restarts_at_the_opening_row_and_moves_with_each_slip_total()
        Dim lst = fnc頁({New Integer() {1, 100, 0, 0, 0, 0, 0, 10000},
                         New Integer() {1, 100, 1, 5000, 0, 0, 0, 0},
                         New Integer() {1, 100, 2, 5000, 500, -1000, 3000, 0},
                         New Integer() {1, 100, 2, 0, 0, 0, 2000, 0},
                         New Integer() {1, 200, 0, 0, 0, 0, 0, 70},
                         New Integer() {1, 200, 2, 100, 10, 0, 0, 0}})
        ' 10,000 + 5,000 + 500 − 1,000 − 3,000 = 11,500, then 11,500 − 2,000 = 9,500; the type-1
        ' row shows its 5,000 in column 5 but leaves the balance blank and unchanged.
        Assert.Equal({"10,000", Nothing, "11,500", "9,500"}, lst(0).Select(Function(r) r.strCol(10)))
        Assert.Equal("5,000", lst(0)(1).strCol(5))
        ' Supplier 200 starts again from its own opening balance: 70 + 100 + 10 = 180.
        Assert.Equal({"70", "180"}, lst(1).Select(Function(r) r.strCol(10)))
    End Sub

    <Fact>
    Public Sub A_page_holds_36_rows_and_each_store_and_supplier_starts_a_page()
        Dim rows As New List(Of Integer())
        rows.Add({1, 100, 0, 0, 0, 0, 0, 0})
        For intCnt As Integer = 1 To 40
            rows.Add({1, 100, 2, 1, 0, 0, 0, 0})
        Next
        rows.Add({1, 200, 0, 0, 0, 0, 0, 5})
        rows.Add({2, 200, 0, 0, 0, 0, 0, 5})
        Dim lst = fnc頁(rows.ToArray)
        ' Supplier 100 has 41 rows (opening plus 40), which splits 36 + 5; the other two groups
        ' get one page each.
        Assert.Equal({36, 5, 1, 1}, lst.Select(Function(p) p.Count))
        ' 0 + 40 × 1 = 40 on the last row.
        Assert.Equal("40", lst(1).Last.strCol(10))
        Assert.Equal({100, 100, 200, 200}, lst.Select(Function(p) p(0).intSiire))
        Assert.Equal({1, 1, 1, 2}, lst.Select(Function(p) p(0).intTenpo))
    End Sub

    <Fact>
    Public Sub Per_rate_lines_close_each_supplier_and_each_store()
        Dim dtbTax As New DataTable
        For Each strCol As String In {"TENPO", "SIIRECD", "TAXRATE", "SIIRE", "HENPIN", "OUTDKEI"}
            dtbTax.Columns.Add(strCol, GetType(Decimal))
        Next
        dtbTax.Rows.Add(1, 100, 8, 1000, 0, 1080)
        dtbTax.Rows.Add(1, 100, 10, 2000, -100, 0)
        dtbTax.Rows.Add(1, 100, 10, 3000, 0, 0)
        dtbTax.Rows.Add(1, 9999999, 10, 7000, 0, 0)
        dtbTax.Rows.Add(2, 100, 10, 9, 0, 0)
        Dim lst = fnc頁({New Integer() {1, 100, 0, 0, 0, 0, 0, 0},
                         New Integer() {1, 200, 0, 0, 0, 0, 0, 0},
                         New Integer() {2, 100, 0, 0, 0, 0, 0, 0}}, dtbTax)
        Assert.Equal({"前残", "税率 10%", "税率 8%"}, lst(0).Select(Function(r) r.strCol(4)))
        ' Both 10% rows are summed: 2,000 + 3,000 = 5,000 bought, −100 + 0 = −100 returned.
        Assert.Equal({"5,000", "-100", Nothing}, lst(0)(1).strCol.Skip(5).Take(3))
        Assert.Equal("税込 1,080", lst(0)(2).strCol(11))
        Assert.Equal({"前残", "税率 10%"}, lst(1).Select(Function(r) r.strCol(4)))
        ' The row with SIIRECD 9999999 becomes a store-level rate line placed after store 1's last
        ' supplier, and it keeps that code in intSiire.
        Assert.Equal({"店舗税率別", "7,000"}, {lst(1)(1).strCol(3), lst(1)(1).strCol(5)})
        Assert.Equal(9999999, lst(1)(1).intSiire)
        ' Store 2 has no 9999999 row, so its page holds only the supplier's own 10% line.
        Assert.Equal({"前残", "税率 10%"}, lst(2).Select(Function(r) r.strCol(4)))
    End Sub

End Class
