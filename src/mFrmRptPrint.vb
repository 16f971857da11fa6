''' <summary>
''' 買掛元帳の帳票。gdtbMain を頁に組み (sub頁_Set)、PrintDocument の PrintPage で一頁ずつ描く。
''' gintPrintType 1: プレビュー、2: gstrPrinterNm (空は既定) へ印刷、3: PDF を書き出す。
''' プレビューと PDF は同じ PrintPage で Bitmap に描いた頁を使う。
''' </summary>
Public Class mFrmRptPrint
    Inherits System.Windows.Forms.Form

    '頁 (1/100 inch、A4 横)、余白、行
    Private Const C_頁幅 As Integer = 1169
    ''' <summary>
    ''' 1169 × 827 hundredths of an inch is A4 landscape (11.69 × 8.27 in); the printer path, the
    ''' bitmaps and the PDF pages all take their size from these two.
    ''' </summary>
    Private Const C_頁高 As Integer = 827
    Private Const C_左 As Integer = 37
    Private Const C_明細Y As Integer = 152
    Private Const C_行高 As Integer = 17
    ''' <summary>
    ''' Detail rows start at y 152 and step 17, so a full page of 36 rows ends at 152 + 36 × 17 =
    ''' 764, leaving the closing rule at 766 inside the 827 height.
    ''' </summary>
    Private Const C_頁行数 As Integer = 36
    ''' <summary>
    ''' At 150 DPI a page bitmap is 1169 × 150 \ 100 = 1753 by 827 × 150 \ 100 = 1240 pixels.
    ''' </summary>
    Private Const C_DPI As Integer = 150         'プレビュー・PDF の画像の解像度

    '列: 処理日付 伝票番号 区分 区分名 明細 仕入金額 返品・値引 税金 その他 支払金額 買掛残 備考
    Private ReadOnly mintW() As Integer = {85, 70, 35, 95, 190, 85, 85, 85, 85, 85, 95, 100}
    ''' <summary>
    ''' mblnR marks right-aligned columns by the same index as mintW; the widths sum to 1095, so the
    ''' table spans x 37 to 1132.
    ''' </summary>
    Private ReadOnly mblnR() As Boolean = {False, True, True, False, False, True, True, True, True, True, True, False}

    ''' <summary>印字の一行: 店舗、仕入先と 12 列の文字</summary>
    Friend Structure 行Data
        Dim intTenpo As Integer
        Dim intSiire As Integer
        Dim strSiireNm As String
        Dim strCol() As String
    End Structure

    ''' <summary>頁ごとの行 (C_頁行数 まで)</summary>
    Friend mlst頁 As New List(Of List(Of 行Data))
    ''' <summary>
    ''' Shared by the print loop and fnc頁_Bitmap: PrintPage draws mlst頁(mintPage) and then
    ''' increments it, so every caller must set it first.
    ''' </summary>
    Private mintPage As Integer                 '次に描く頁 (0 から)
    Private WithEvents mdoc As New Printing.PrintDocument

    '文字の大きさも 1/100 inch (16pt, 8pt, 9pt)
    Private mfntTitle As New Font("IPAGothic", 22.2!, FontStyle.Bold, GraphicsUnit.World)
    Private mfnt As New Font("IPAGothic", 11.1!, FontStyle.Regular, GraphicsUnit.World)
    Private mfntHead As New Font("IPAGothic", 12.5!, FontStyle.Regular, GraphicsUnit.World)

    Private WithEvents picPage As New PictureBox
    Private WithEvents btn前頁 As New Button
    Private WithEvents btn次頁 As New Button
    Private WithEvents btn閉じる As New Button
    Private lblPage As New Label

    Public Sub New()
        MyBase.New()
        Me.Text = gHeaderTitle & " " & gstrPGMID
        Me.Font = New Font("IPAGothic", 11.0!, FontStyle.Regular, GraphicsUnit.Pixel)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ShowInTaskbar = False
        Me.ClientSize = New Size(1180, 880)
        Dim pnl As New Panel With {.Dock = DockStyle.Bottom, .Height = 44}
        btn前頁.SetBounds(10, 6, 100, 32) : btn前頁.Text = "前頁"
        btn次頁.SetBounds(116, 6, 100, 32) : btn次頁.Text = "次頁"
        btn閉じる.SetBounds(222, 6, 100, 32) : btn閉じる.Text = "閉じる"
        lblPage.SetBounds(340, 14, 200, 20)
        pnl.Controls.AddRange({btn前頁, btn次頁, btn閉じる, lblPage})
        picPage.Dock = DockStyle.Fill
        picPage.SizeMode = PictureBoxSizeMode.Zoom
        picPage.BackColor = Color.Gray
        Me.Controls.Add(picPage)
        Me.Controls.Add(pnl)
        Me.CancelButton = btn閉じる
        mdoc.DocumentName = gHeaderTitle & "_" & gstrPGMID
        ' Pages are built once here, so gdtbMain (and gdtbTaxDataTable for the rate rows) must be
        ' filled before the form is created.
        sub頁_Set()
    End Sub

    ''' <summary>
    ''' 印刷 (2) と PDF (3) は画面を出さずに済ませて閉じる。プレビュー (1) だけ画面を開く。どれも終われば破棄する。
    ''' </summary>
    Public Shadows Function ShowDialog() As DialogResult
        Dim res As DialogResult = DialogResult.OK
        Select Case gintPrintType
            Case 2
                ' A blank name leaves the PrintDocument on the system default printer.
                If Trim(gstrPrinterNm) <> "" Then mdoc.PrinterSettings.PrinterName = gstrPrinterNm
                '横置き A4 の大きさの用紙 (Mono は Landscape だと 2 頁目から切れる)
                mdoc.DefaultPageSettings.PaperSize = New Printing.PaperSize("A4", C_頁幅, C_頁高)
                ' StandardPrintController prints without the progress dialog that the default
                ' controller shows.
                mdoc.PrintController = New Printing.StandardPrintController
                ' PrintPage draws from mintPage, so the print run must start it at 0.
                mintPage = 0
                mdoc.Print()
            Case 3
                subPDF_Out()
            Case Else
                ' Only the preview mode (any value other than 2 or 3) returns the form's own
                ' result.
                res = MyBase.ShowDialog()
        End Select
        Me.Dispose()
        Return res
    End Function

    Private Sub mFrmRptPrint_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Shows the first page; with no pages sub表示 returns and the picture stays empty.
        sub表示(0)
    End Sub

    ''' <summary>
    ''' gdtbMain を行に直し頁に分ける。店舗・仕入先が変わると改頁。残高は CSV と同じく前残行で ZAN に戻し、
    ''' 伝票計ごとに + 仕入 + 税 + 返品 - 支払。複数税率の時は仕入先の終わりに税率別、店舗の終わりに店舗の税率別。
    ''' </summary>
    Friend Sub sub頁_Set()
        Dim dcmZan As Decimal
        ' -1 means no group yet, so the first row opens a page without adding tax-rate rows for a
        ' previous group.
        Dim intTenpo As Integer = -1
        Dim intSiire As Integer = -1
        Dim strSiireNm As String = ""
        Dim strCol() As String

        mlst頁.Clear()
        For Each objROW As DataRow In gdtbMain.Rows
            ' A change of store or supplier closes the previous group: its supplier's rate rows,
            ' plus the store-wide rows (supplier 9999999) only when the store changes; each group
            ' then starts on a new page.
            If CInt(objROW("TENPO")) <> intTenpo OrElse CInt(objROW("SIIRECD")) <> intSiire Then
                If intTenpo >= 0 Then
                    sub税率別_Add(intTenpo, intSiire, strSiireNm)
                    If CInt(objROW("TENPO")) <> intTenpo Then sub税率別_Add(intTenpo, 9999999, "")
                End If
                intTenpo = CInt(objROW("TENPO"))
                intSiire = CInt(objROW("SIIRECD"))
                strSiireNm = objROW("SIIRENM").ToString
                mlst頁.Add(New List(Of 行Data))
            End If

            ' ReDim leaves all 12 columns Nothing; PrintPage skips those, since Nothing compares
            ' equal to "" in VB.
            ReDim strCol(11)
            Select Case CInt(objROW("TYPE"))
                Case 0
                    ' An opening-balance row resets the running balance, so each group's balance
                    ' starts from its own ZAN.
                    dcmZan = CDec(objROW("ZAN"))
                    strCol(4) = "前残"
                    strCol(10) = fnc金額(dcmZan)
                Case 1
                    strCol(4) = Trim(objROW("JANNM").ToString & " " & objROW("REC_MARK").ToString)
                    ' Item rows leave zero amounts blank.
                    If CDec(objROW("SIIRE")) <> 0 Then strCol(5) = fnc金額(objROW("SIIRE"))
                    If CDec(objROW("HENPIN")) <> 0 Then strCol(6) = fnc金額(objROW("HENPIN"))
                Case 2
                    ' Slip-total rows advance the balance, with HENPIN added as stored: ZAN 10000,
                    ' SIIRE 5000, TAX 500, HENPIN -300, HARAI 2000 gives 13200. SONOTA is shown
                    ' but not added.
                    dcmZan = dcmZan + CDec(objROW("SIIRE")) + CDec(objROW("TAX")) + CDec(objROW("HENPIN")) - CDec(objROW("HARAI"))
                    ' SDATE is an eight-digit number; the format puts slashes after the fourth and
                    ' sixth digits.
                    strCol(0) = Format(CInt(objROW("SDATE")), "0000/00/00")
                    strCol(1) = objROW("DENP").ToString
                    strCol(2) = objROW("KUBN").ToString
                    strCol(3) = objROW("KUBNNM").ToString
                    strCol(5) = fnc金額(objROW("SIIRE"))
                    strCol(6) = fnc金額(objROW("HENPIN"))
                    strCol(7) = fnc金額(objROW("TAX"))
                    strCol(8) = fnc金額(objROW("SONOTA"))
                    strCol(9) = fnc金額(objROW("HARAI"))
                    strCol(10) = fnc金額(dcmZan)
                    strCol(11) = objROW("MEMO").ToString
            End Select
            ' Any other TYPE still adds a row, with every column empty.
            sub行_Add(intTenpo, intSiire, strSiireNm, strCol)
        Next
        ' The last group has no following change, so its supplier and store rate rows are added
        ' here.
        If intTenpo >= 0 Then
            sub税率別_Add(intTenpo, intSiire, strSiireNm)
            sub税率別_Add(intTenpo, 9999999, "")
        End If
    End Sub

    ''' <summary>一行を今の頁に足す。頁が一杯なら次の頁へ。</summary>
    Private Sub sub行_Add(intTenpo As Integer, intSiire As Integer, strSiireNm As String, strCol() As String)
        ' A full page continues on a new one; since each row carries its store and supplier, the
        ' continuation page gets the same header.
        If mlst頁(mlst頁.Count - 1).Count >= C_頁行数 Then mlst頁.Add(New List(Of 行Data))
        mlst頁(mlst頁.Count - 1).Add(New 行Data With {.intTenpo = intTenpo, .intSiire = intSiire, .strSiireNm = strSiireNm, .strCol = strCol})
    End Sub

    ''' <summary>
    ''' gdtbTaxDataTable の店舗・仕入先 (9999999 は店舗の全仕入先) を税率ごとに合計した行:
    ''' 仕入金額、返品・値引、備考に税込計 (OUTDKEI)。
    ''' </summary>
    Private Sub sub税率別_Add(intTenpo As Integer, intSiire As Integer, strSiireNm As String)
        Dim dic As New SortedDictionary(Of Integer, Decimal())
        Dim strCol() As String

        ' Without a tax table no rate rows are added.
        If gdtbTaxDataTable Is Nothing Then Exit Sub
        ' Supplier 9999999 selects the store's all-supplier totals; rows with the same rate are
        ' summed.
        For Each objROW As DataRow In gdtbTaxDataTable.Select("TENPO = " & intTenpo & " AND SIIRECD = " & intSiire)
            Dim intRate As Integer = CInt(objROW("TAXRATE"))
            ' New Decimal(2) {} has three slots: purchase, return, tax-included total.
            If Not dic.ContainsKey(intRate) Then dic(intRate) = New Decimal(2) {}
            dic(intRate)(0) += CDec(objROW("SIIRE"))
            dic(intRate)(1) += CDec(objROW("HENPIN"))
            dic(intRate)(2) += CDec(objROW("OUTDKEI"))
        Next
        Dim lstRate As New List(Of Integer)(dic.Keys)
        ' SortedDictionary keys ascend, so reversing lists the highest rate first; rows are added
        ' for every rate found, even a single one.
        lstRate.Reverse()
        For Each intRate As Integer In lstRate
            ReDim strCol(11)
            ' Only the first (highest) rate row carries the group label.
            If intRate = lstRate(0) Then strCol(3) = If(intSiire = 9999999, "店舗税率別", "税率別")
            strCol(4) = "税率 " & intRate & "%"
            strCol(5) = fnc金額(dic(intRate)(0))
            strCol(6) = fnc金額(dic(intRate)(1))
            ' The tax-included note appears only when that total is non-zero.
            If dic(intRate)(2) <> 0 Then strCol(11) = "税込 " & fnc金額(dic(intRate)(2))
            sub行_Add(intTenpo, intSiire, strSiireNm, strCol)
        Next
    End Sub

    Private Function fnc金額(objData As Object) As String
        ' Rounds to whole units with thousands separators: 1234567 gives 1,234,567.
        Return Format(CDec(objData), "#,##0")
    End Function

    ''' <summary>
    ''' 一頁を描く (印刷・プレビュー・PDF 共通)。mintPage の頁を描いて次へ進む。単位は 1/100 inch:
    ''' プリンターは頁ごとに Point に 0.72 を掛けて (Mono の Display 単位では文字の位置がずれる)、画像は呼び手が合わせる。
    ''' </summary>
    Private Sub mdoc_PrintPage(sender As Object, e As Printing.PrintPageEventArgs) Handles mdoc.PrintPage
        Dim g As Graphics = e.Graphics
        ' Only the real PrintDocument passes mdoc as sender; fnc頁_Bitmap passes Me and sets its
        ' own transform, which this block would otherwise replace.
        If sender Is mdoc Then
            g.ResetTransform()
            g.PageUnit = GraphicsUnit.Point
            ' One hundredth of an inch is 0.72 point, so after this scale the layout's x 1169
            ' lands at 841.68 pt, the A4 landscape width.
            g.ScaleTransform(0.72!, 0.72!)
        End If
        Dim lst As List(Of 行Data) = mlst頁(mintPage)
        Dim fmtL As New StringFormat(StringFormatFlags.NoWrap) With {.Trimming = StringTrimming.Character, .LineAlignment = StringAlignment.Center}
        ' The copy constructor clones fmtL's flags, trimming and vertical centring, so only the
        ' horizontal alignment differs.
        Dim fmtR As New StringFormat(fmtL) With {.Alignment = StringAlignment.Far}
        Dim fmtC As New StringFormat(fmtL) With {.Alignment = StringAlignment.Center}
        Dim intRight As Integer = C_左
        Dim intX As Integer
        Dim intY As Integer
        Dim strTenpo As String
        Dim strSiire As String

        ' intRight = 37 + 1095 = 1132, the right edge of the table used by the page number and the
        ' rules.
        For Each intW As Integer In mintW
            intRight += intW
        Next
        g.DrawString(gHeaderTitle, mfntTitle, Brushes.Black, New RectangleF(0, 30, C_頁幅, 40), fmtC)
        g.DrawString(gstrPGMID, mfnt, Brushes.Black, New RectangleF(C_左, 40, 300, 20), fmtL)
        g.DrawString((mintPage + 1) & " 頁", mfnt, Brushes.Black, New RectangleF(intRight - 300, 40, 300, 20), fmtR)

        With lst(0)
            ' The header comes from the page's first row; store 99999 and supplier 9999999 are
            ' shown as totals instead of a code and name.
            strTenpo = If(.intTenpo = 99999, "店舗合計", Format(.intTenpo, "00000") & " " & gFnc店舗名称取得(.intTenpo))
            strSiire = If(.intSiire = 9999999, "全仕入先", Format(.intSiire, "000000") & " " & .strSiireNm)
        End With
        g.DrawString("店舗: " & strTenpo, mfntHead, Brushes.Black, New RectangleF(C_左, 80, 400, 20), fmtL)
        g.DrawString("仕入先: " & strSiire, mfntHead, Brushes.Black, New RectangleF(C_左 + 420, 80, 500, 20), fmtL)

        '列見出し (帳票ヘッダー 1 と 2)
        Dim strHead1() As String = fnc見出し(gudt帳票ヘッダー項目Data(1))
        Dim strHead2() As String = fnc見出し(gudt帳票ヘッダー項目Data(2))
        intX = C_左
        For intCnt As Integer = 0 To 11
            g.DrawString(Trim(strHead1(intCnt)), mfnt, Brushes.Black, New RectangleF(intX, 112, mintW(intCnt), C_行高), fmtC)
            g.DrawString(Trim(strHead2(intCnt)), mfnt, Brushes.Black, New RectangleF(intX, 128, mintW(intCnt), C_行高), fmtC)
            intX += mintW(intCnt)
        Next
        g.DrawLine(Pens.Black, C_左, 110, intRight, 110)
        g.DrawLine(Pens.Black, C_左, C_明細Y - 4, intRight, C_明細Y - 4)

        intY = C_明細Y
        For Each udt As 行Data In lst
            intX = C_左
            For intCnt As Integer = 0 To 11
                If udt.strCol(intCnt) <> "" Then
                    ' Each cell is inset 3 units on both sides; NoWrap with character trimming
                    ' cuts text that overflows its column instead of wrapping it.
                    g.DrawString(udt.strCol(intCnt), mfnt, Brushes.Black, New RectangleF(intX + 3, intY, mintW(intCnt) - 6, C_行高), If(mblnR(intCnt), fmtR, fmtL))
                End If
                intX += mintW(intCnt)
            Next
            intY += C_行高
        Next
        ' The closing rule sits just under the last row drawn, so a short page ends higher.
        g.DrawLine(Pens.Black, C_左, intY + 2, intRight, intY + 2)

        mintPage += 1
        ' PrintDocument keeps raising PrintPage while this is True; the bitmap path ignores it.
        e.HasMorePages = mintPage < mlst頁.Count
    End Sub

    Private Function fnc見出し(udt As 帳票ヘッダー項目) As String()
        With udt
            Return {.mstrHeaderNm1, .mstrHeaderNm2, .mstrHeaderNm3, .mstrHeaderNm4, .mstrHeaderNm5, .mstrHeaderNm6,
                    .mstrHeaderNm7, .mstrHeaderNm8, .mstrHeaderNm9, .mstrHeaderNm10, .mstrHeaderNm11, .mstrHeaderNm12}
        End With
    End Function

    ''' <summary>頁 intPage を PrintPage で画像に描く (C_DPI、白地)</summary>
    Friend Function fnc頁_Bitmap(intPage As Integer) As Bitmap
        Dim bmp As New Bitmap(C_頁幅 * C_DPI \ 100, C_頁高 * C_DPI \ 100)
        bmp.SetResolution(C_DPI, C_DPI)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            g.PageUnit = GraphicsUnit.Pixel
            ' Scaling by 1.5 maps the 1/100-inch layout onto 150-DPI pixels, so x 1169 lands at
            ' pixel 1753.
            g.ScaleTransform(C_DPI / 100.0!, C_DPI / 100.0!)
            ' PrintPage draws this page and advances mintPage, so callers track the shown page
            ' elsewhere (picPage.Tag).
            mintPage = intPage
            Dim rct As New Rectangle(0, 0, C_頁幅, C_頁高)
            ' The same rectangle serves as margin and page bounds, and no page settings are
            ' passed; PrintPage uses neither.
            mdoc_PrintPage(Me, New Printing.PrintPageEventArgs(g, rct, rct, Nothing))
        End Using
        Return bmp
    End Function

    Private Sub sub表示(intPage As Integer)
        ' Out-of-range requests are ignored, so 前頁 on the first page and 次頁 on the last do
        ' nothing.
        If intPage < 0 OrElse intPage >= mlst頁.Count Then Exit Sub
        Dim imgOld As Image = picPage.Image
        picPage.Image = fnc頁_Bitmap(intPage)
        picPage.Tag = intPage
        ' The old bitmap is disposed only after the new one is in place, so the PictureBox never
        ' holds a disposed image.
        If imgOld IsNot Nothing Then imgOld.Dispose()
        lblPage.Text = (intPage + 1) & " / " & mlst頁.Count & " 頁"
    End Sub

    Private Sub btn前頁_Click(sender As Object, e As EventArgs) Handles btn前頁.Click
        ' Tag holds the shown page; with no pages it is Nothing, CInt gives 0, and both buttons
        ' fall outside the range.
        sub表示(CInt(picPage.Tag) - 1)
    End Sub

    Private Sub btn次頁_Click(sender As Object, e As EventArgs) Handles btn次頁.Click
        sub表示(CInt(picPage.Tag) + 1)
    End Sub

    Private Sub btn閉じる_Click(sender As Object, e As EventArgs) Handles btn閉じる.Click
        Me.Close()
    End Sub

    Private Sub mFrmRptPrint_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Detaches and disposes the last page bitmap when the form closes.
        Dim imgOld As Image = picPage.Image
        picPage.Image = Nothing
        If imgOld IsNot Nothing Then imgOld.Dispose()
    End Sub

    ''' <summary>各頁を PNG にして PDFsharp の頁 (A4 横) に貼り、mstrCSV_Write_File_Name へ保存する。</summary>
    Private Sub subPDF_Out()
        Using doc As New PdfSharp.Pdf.PdfDocument
            For intCnt As Integer = 0 To mlst頁.Count - 1
                Using bmp As Bitmap = fnc頁_Bitmap(intCnt), ms As New IO.MemoryStream
                    ' The PNG is written to memory and rewound so XImage.FromStream reads it from
                    ' the start.
                    bmp.Save(ms, Imaging.ImageFormat.Png)
                    ms.Position = 0
                    Dim page As PdfSharp.Pdf.PdfPage = doc.AddPage()
                    ' 1169 × 0.72 = 841.68 pt by 827 × 0.72 = 595.44 pt, the same A4 landscape
                    ' size as the layout.
                    page.Width = PdfSharp.Drawing.XUnit.FromPoint(C_頁幅 * 0.72)
                    page.Height = PdfSharp.Drawing.XUnit.FromPoint(C_頁高 * 0.72)
                    Using gfx As PdfSharp.Drawing.XGraphics = PdfSharp.Drawing.XGraphics.FromPdfPage(page), img As PdfSharp.Drawing.XImage = PdfSharp.Drawing.XImage.FromStream(ms)
                        ' The 1753 × 1240 pixel image is stretched to fill the whole page.
                        gfx.DrawImage(img, 0, 0, page.Width.Point, page.Height.Point)
                    End Using
                End Using
            Next
            ' The PDF goes to the path the common object holds for CSV output.
            doc.Save(gobjCommDB.mstrCSV_Write_File_Name)
        End Using
    End Sub

End Class
