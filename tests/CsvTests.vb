''' <summary>
''' F8 ＣＳＶ on the sample data: the ledger file through the program's own code, then the rules it rests
''' on. Each test sets the print-range screen as a user would and puts every box back afterwards.
''' </summary>
Public Class CsvTests
    ''' <summary>
    ''' The ledger file is read back as Shift_JIS, and the Japanese names and messages in the
    ''' expected lines compare equal only when decoded with it.
    ''' </summary>
    Private Shared ReadOnly Shift_JIS As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' This is one fixed file in the temp folder. fncF8 deletes it before each F8, so a test never
    ''' reads a file left by an earlier one, and the cancel case can check that it stays absent.
    ''' </summary>
    Private Shared ReadOnly mstrPath As String = IO.Path.Combine(IO.Path.GetTempPath(), "H0806MTA_CsvTests.csv")

    <Fact>
    Public Sub F8_writes_each_groups_balance_slips_lines_and_the_store_totals()
        Dim strLines() As String = fncCSV(Sub() subPeriod("2026/12/01", "2026/12/16"))
        Assert.Equal("買掛元帳(H0806MTA)", strLines(0))
        Assert.Equal("店舗,店舗名称,仕入先,仕入先名称,,処理日付,伝票番号,区分,区分名,MEISAI,仕入金額,返品・値引,税金,その他,支払金額,買掛残,備考", strLines(2))
        Assert.Equal("1/100 1/200 2/100 2/300 /100 /200 /300", fncGroups(strLines))
        ' The balance on a 伝票計 line builds on the one before: the carried 22700 plus 15000 siire
        ' and 1500 tax gives 39200.
        Assert.Equal({"1,本店,100,山田食品,前残,,,,,,,,,,,22700,,",
                      "1,本店,100,山田食品,明細,,,,,サラダ油６００ｇ,15000,,,,,,,,",
                      "1,本店,100,山田食品,伝票計,20261203,1201,1,仕入,,15000,0,1500,0,0,39200,,"}, strLines.Skip(3).Take(3))
        ' SONOTA is written but stays out of the balance.
        Assert.Contains("2,駅前店,100,山田食品,伝票計,20261205,2201,1,仕入,,12000,0,1200,300,0,22000,送料,", strLines)
        ' Three heading lines plus 33 data lines for the seven groups.
        Assert.Equal(36, strLines.Length)
        ' The end message is read from the function-key control, since the save dialog is the only
        ' window allowed.
        Assert.Equal("ＣＳＶ書出しが終了しました。", fncMsg())
    End Sub

    <Fact>
    Public Sub Each_group_opens_with_its_carried_balance_or_0_and_adds_siire_tax_henpin_less_harai()
        ' November is the month before the first test's period: its last balance, 22700, is the 前残
        ' the December test expects.
        Dim strLines() As String = fncCSV(Sub() subPeriod("2026/11/01", "2026/11/30"))
        ' Traced: 25000 + 20000 + 2000 = 47000; the return slip adds -3000 and -300, giving 43700;
        ' the payment of 21000 takes it to 22700.
        Assert.Equal({"1,本店,100,山田食品,前残,,,,,,,,,,,25000,,",
                      "1,本店,100,山田食品,明細,,,,,国産小麦粉１ｋｇ,12000,,,,,,,,",
                      "1,本店,100,山田食品,明細,,,,,日用品,8000,,,,,,,,",
                      "1,本店,100,山田食品,伝票計,20261105,1101,1,仕入,,20000,0,2000,0,0,47000,,",
                      "1,本店,100,山田食品,明細,,,,,国産小麦粉１ｋｇ,,-3000,,,,,,,",
                      "1,本店,100,山田食品,伝票計,20261112,1102,2,返品,,0,-3000,-300,0,0,43700,破損,",
                      "1,本店,100,山田食品,伝票計,20261130,1103,31,振込支払,,0,0,0,0,21000,22700,11月分振込,",
                      "1,本店,200,東海物産,前残,,,,,,,,,,,32400,,"}, strLines.Skip(3).Take(8))
        ' Nothing carried from before November: the group still opens with 0, not with the last group's balance.
        Dim intI As Integer = Array.IndexOf(strLines, "2,駅前店,300,北辰商事,前残,,,,,,,,,,,0,,")
        ' 0 carried + 7000 siire + 700 tax = 7700 at slip 4101.
        Assert.StartsWith("2,駅前店,300,北辰商事,明細,,,,,食品,7000,", strLines(intI + 1))
        Assert.Equal("2,駅前店,300,北辰商事,伝票計,20261103,4101,1,仕入,,7000,0,700,0,0,7700,,", strLines(intI + 2))
    End Sub

    <Fact>
    Public Sub Store_totals_sum_the_stores_balances_and_merge_their_slips_and_one_chosen_store_filters_alone()
        Dim strLines() As String = fncCSV(Sub()
                                              subPeriod("2026/12/01", "2026/12/16")
                                              ' With chk1_1 off, the per-store groups are dropped
                                              ' and only the store totals, with an empty store
                                              ' column, remain.
                                              gFrmプリント範囲.chk1_1.Checked = False
                                          End Sub)
        Assert.Equal("/100 /200 /300", fncGroups(strLines))
        ' The totals' 前残 31500 is store 1's 22700 plus store 2's 8800; each slip then adds siire
        ' and tax (48000, then 61200), and SONOTA's 300 is left out.
        Assert.Equal({",店舗合計,100,山田食品,前残,,,,,,,,,,,31500,,",
                      ",店舗合計,100,山田食品,明細,,,,,サラダ油６００ｇ,15000,,,,,,,,",
                      ",店舗合計,100,山田食品,伝票計,20261203,1201,1,仕入,,15000,0,1500,0,0,48000,,",
                      ",店舗合計,100,山田食品,明細,,,,,サラダ油６００ｇ,12000,,,,,,,,",
                      ",店舗合計,100,山田食品,伝票計,20261205,2201,1,仕入,,12000,0,1200,300,0,61200,送料,"}, strLines.Skip(3).Take(5))

        strLines = fncCSV(Sub()
                              subPeriod("2026/12/01", "2026/12/16")
                              ' With the totals (chk1_2) and line printing (chk2_1) off, only the
                              ' store groups and their slip totals are written.
                              gFrmプリント範囲.chk1_2.Checked = False
                              gFrmプリント範囲.chk2_1.Checked = False
                          End Sub)
        Assert.Equal("1/100 1/200 2/100 2/300", fncGroups(strLines))
        Assert.DoesNotContain(strLines, Function(s) s.Contains(",明細,"))

        ' Slip 5101 of both stores, each at line 1, merges into one store-total slip.
        strLines = fncCSV(Sub() subPeriod("2027/01/01", "2027/01/31"))
        Assert.Contains(",店舗合計,100,山田食品,伝票計,20270112,5101,1,仕入,,10000,0,1000,0,0,71770,,", strLines)

        ' Store mode 3 (one store, the To box hidden with the own store 1 in it): store 2 alone.
        Try
            strLines = fncCSV(Sub()
                                  ' gintSyoiTenpo is set before Disp_New_Go rebuilds the store
                                  ' boxes, and the store is typed after the rebuild so it is not
                                  ' overwritten.
                                  gintSyoiTenpo = 3
                                  App.mfrmMain.gFrmプリント範囲_Disp_New_Go()
                                  gFrmプリント範囲.txt店舗From.Text = "2"
                                  subPeriod("2026/12/01", "2026/12/16")
                              End Sub)
            ' The totals then cover store 2 alone, so there is no /200 group, since store 2 has
            ' none with supplier 200.
            Assert.Equal("2/100 2/300 /100 /300", fncGroups(strLines))
        Finally
            ' This puts back store mode 2 and the range 0 to 99999 on the shared screen, which
            ' every other test expects.
            App.Run(AddressOf RangeTests.subStoreRange)
        End Try
    End Sub

    <Fact>
    Public Sub Only_with_dealings_drops_an_idle_supplier_at_0_and_name_order_sorts_by_name()
        ' Store 1 stands at 0 with supplier 300 and has no slips: 取引有のみ (the first test) leaves it out.
        Dim strLines() As String = fncCSV(Sub()
                                              subPeriod("2026/12/01", "2026/12/16")
                                              ' rbn2_2 writes every supplier in range, so 1/300
                                              ' appears with a 前残 of 0.
                                              gFrmプリント範囲.rbn2_2.Checked = True
                                          End Sub)
        Assert.Equal("1/100 1/200 1/300 2/100 2/300 /100 /200 /300", fncGroups(strLines))
        Assert.Contains("1,本店,300,北辰商事,前残,,,,,,,,,,,0,,", strLines)

        strLines = fncCSV(Sub()
                              subPeriod("2026/12/01", "2026/12/16")
                              gFrmプリント範囲.rbn1_2.Checked = True
                              ' rbn1_2 orders each store's groups by supplier name rather than
                              ' code (2/300 comes before 2/100), and rbn3_2 names 明細 lines by
                              ' their department.
                              gFrmプリント範囲.rbn3_2.Checked = True
                          End Sub)
        Assert.Equal("1/100 1/200 2/300 2/100 /300 /100 /200", fncGroups(strLines))
        ' 部門名称: product lines are named by their department.
        Assert.Contains("1,本店,200,東海物産,明細,,,,,日用品,10800,,,,,,,,", strLines)
    End Sub

    <Fact>
    Public Sub A_closing_day_takes_the_suppliers_closing_then_each_over_its_period()
        Dim strTo As String = ""
        ' 20: 2026/11/21-2026/12/20.
        Dim strLines() As String = fncCSV(Sub()
                                              ' subClosing sets month 2026/12 and leaves the
                                              ' closing-day box, which recomputes the date boxes;
                                              ' the To box is read before fncF8 restores them.
                                              subClosing("20")
                                              strTo = gFrmプリント範囲.txt日付To.Text
                                          End Sub)
        Assert.Equal("2026/12/20", strTo)
        ' Only suppliers with closing day 20 are written: supplier 200 of store 1 and its total.
        Assert.Equal("1/200 /200", fncGroups(strLines))
        ' 44172 + 5400 + 432 = 50004, where 432 is 8 % of 5400.
        Assert.Equal({"1,本店,200,東海物産,前残,,,,,,,,,,,44172,,",
                      "1,本店,200,東海物産,明細,,,,,煎茶ティーバッグ,5400,,,,,,,,",
                      "1,本店,200,東海物産,伝票計,20261125,3102,1,仕入,,5400,0,432,0,0,50004,,"}, strLines.Skip(3).Take(3))
        ' 10 of 10 and 25: 2026/11/26-2026/12/10; 25: 2026/12/11-2026/12/25.
        strLines = fncCSV(Sub() subClosing("10"))
        Assert.Equal("2/300 /300", fncGroups(strLines))
        ' 17600 + 4000 + 400 = 22000 at slip 4103; slip 4202, dated 2026/12/11, falls after the
        ' 10th and is left out.
        Assert.Equal("2,駅前店,300,北辰商事,前残,,,,,,,,,,,17600,,", strLines(3))
        Assert.Contains("2,駅前店,300,北辰商事,伝票計,20261128,4103,1,仕入,,4000,0,400,0,0,22000,,", strLines)
        Assert.DoesNotContain(strLines, Function(s) s.Contains(",4202,"))
        strLines = fncCSV(Sub() subClosing("25"))
        ' Slip 4202, of kind 21, adds 1000 with no tax: 28600 + 1000 = 29600.
        Assert.Equal({"2,駅前店,300,北辰商事,前残,,,,,,,,,,,28600,,",
                      "2,駅前店,300,北辰商事,伝票計,20261211,4202,21,仕入（買掛）,,1000,0,0,0,0,29600,,"}, strLines.Skip(3).Take(2))
        ' 28 and over is month end (99): 2026/12/01-2026/12/31.
        strLines = fncCSV(Sub()
                              subClosing("31")
                              strTo = gFrmプリント範囲.txtレポートFrom.Text & " " & gFrmプリント範囲.txt日付To.Text
                          End Sub)
        ' After the box is left it shows 99, and the period ends on December's last day.
        Assert.Equal("99 2026/12/31", strTo)
        Assert.Equal("1/100 2/100 /100", fncGroups(strLines))
        ' A 消費税 slip carries only tax: 38650 + 120 = 38770.
        Assert.Contains("1,本店,100,山田食品,伝票計,20261215,1203,20,消費税,,0,0,120,0,0,38770,,", strLines)
    End Sub

    <Fact>
    Public Sub Multiple_tax_mode_keeps_per_rate_amounts_and_marks_tax_number_2_lines()
        ' The first F8 fills gdtbTaxDataTable and gdtbMain, which are then read on the test
        ' thread.
        fncCSV(Sub() subPeriod("2026/12/01", "2026/12/16"))
        ' Slip 3201 of supplier 200 (tax kind 1) has lines at 8 % and 10 %.
        For Each intTenpo As Integer In {1, 99999}
            For Each intSiire As Integer In {200, 9999999}
                ' OUTDKEI is SIIRE plus its rate's tax: 10800 × 1.08 = 11664, and at 10 % it is
                ' 11880. The same pairs are found under store 99999 and supplier 9999999.
                Assert.Equal({10800D, 11664D}, fncTax(intTenpo, intSiire, 20261208, 3201, 8))
                Assert.Equal({10800D, 11880D}, fncTax(intTenpo, intSiire, 20261208, 3201, 10))
            Next
        Next
        ' A line without a rate takes tax number 1's rate on its date; OUTDKEI counts for tax kind 1 only.
        Assert.Equal({15000D, 0D}, fncTax(1, 100, 20261203, 1201, 10))
        ' The period yields 20 per-rate rows in all.
        Assert.Equal(20, gdtbTaxDataTable.Rows.Count)
        Assert.Equal("※", gdtbMain.Rows.Find({1, 200, 20261208, 3201, 1, 1, 1})("REC_MARK"))
        Assert.Equal("", gdtbMain.Rows.Find({1, 200, 20261208, 3201, 1, 1, 2})("REC_MARK"))

        ' Without a supplier of tax kind 1 there is no per-rate table and no mark.
        fncCSV(Sub()
                   subPeriod("2026/12/01", "2026/12/16")
                   ' A supplier To of 100 leaves supplier 100 alone, which is not of tax kind 1.
                   gFrmプリント範囲.txt仕入先To.Text = "100"
               End Sub)
        Assert.Equal(0, gdtbTaxDataTable.Rows.Count)
        Assert.DoesNotContain(gdtbMain.Rows.Cast(Of DataRow), Function(r) CStr(r("REC_MARK")) <> "")
    End Sub

    <Fact>
    Public Sub F8_stops_with_a_message_without_store_box_supplier_data_or_file()
        Dim strMsg As String = ""
        ' Mono's message box keeps its text in msgbox_text.
        Dim answer As Action(Of Form) = Sub(f)
                                            strMsg = CStr(f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
                                            App.Ok(f)
                                        End Sub
        ' No window opens: with neither stores nor totals chosen, F8 stops before the save dialog
        ' and shows its message on the function-key control.
        Assert.Empty(fncF8(Sub()
                               gFrmプリント範囲.chk1_1.Checked = False
                               gFrmプリント範囲.chk1_2.Checked = False
                           End Sub))
        Assert.Equal("プリント店舗を選択してください。", fncMsg())

        ' A supplier From of 400 leaves no supplier in range: one message box, answered with OK.
        Assert.Single(fncF8(Sub() gFrmプリント範囲.txt仕入先From.Text = "400", answer))
        Assert.Equal("対象仕入先はありませんでした。", strMsg)

        ' There are no slips or balances in January 2026, so one message box opens.
        Assert.Single(fncF8(Sub() subPeriod("2026/01/01", "2026/01/31"), answer))
        Assert.Equal("該当するデータがありません。", strMsg)

        ' Closing the save dialog without a path ends with a cancel message and writes no file.
        Assert.Equal({"買掛元帳ＣＳＶ書出し"}, fncF8(Sub() subPeriod("2026/12/01", "2026/12/16"), Sub(f) f.Close()))
        Assert.Equal("ファイルの指定を取り消しました。", fncMsg())
        Assert.False(IO.File.Exists(mstrPath))
    End Sub

    ''' <summary>Closing day 0 with the dates strFrom to strTo.</summary>
    Private Shared Sub subPeriod(strFrom As String, strTo As String)
        ' The closing day stays 0 because fncF8 puts it back after every run, so the dates typed
        ' here are the period.
        gFrmプリント範囲.txt日付From.Text = strFrom
        gFrmプリント範囲.txt日付To.Text = strTo
    End Sub

    ''' <summary>Month 2026/12 and closing day strDay, leaving the box as the user does.</summary>
    Private Shared Sub subClosing(strDay As String)
        gFrmプリント範囲.txt年月From.Text = "2026/12"
        gFrmプリント範囲.txtレポートFrom.Text = strDay
        ' Control 27 is the closing-day box; leaving it sets the date boxes from the month and the
        ' closing day.
        App.mfrmMain.gFrmプリント範囲_Lost(27)
    End Sub

    ''' <summary>F8 after setup, saved to mstrPath; the file's lines.</summary>
    Private Shared Function fncCSV(setup As Action) As String()
        ' The save dialog must be the only window; SaveAs answers it with mstrPath.
        Assert.Equal({"買掛元帳ＣＳＶ書出し"}, fncF8(setup, App.SaveAs(mstrPath)))
        Return IO.File.ReadAllLines(mstrPath, Shift_JIS)
    End Function

    ''' <summary>setup, F8, the windows answered; every box is put back after. The windows' titles.</summary>
    Private Shared Function fncF8(setup As Action, ParamArray answers() As Action(Of Form)) As List(Of String)
        ' Start runs the program only once; later calls return at once.
        App.Start()
        IO.File.Delete(mstrPath)
        Dim objSaved As New List(Of Object)
        ' Text boxes keep their Text and check and radio buttons their Checked, in fncBoxes order;
        ' late binding reads Checked on either kind.
        App.Run(Sub() objSaved.AddRange(fncBoxes.Select(Function(c) If(TypeOf c Is TextBox, c.Text, CObj(c).Checked))))
        Try
            Return App.Run(Sub()
                               setup()
                               ' 8 is the F8 key here, just as App ends the program with 1 for F1.
                               App.mfrmMain.gFrmプリント範囲_Out(8)
                           End Sub, answers)
        Finally
            App.Run(Sub()
                        Dim ctls() As Control = fncBoxes()
                        For intI As Integer = 0 To ctls.Length - 1
                            If TypeOf ctls(intI) Is TextBox Then
                                ctls(intI).Text = objSaved(intI)
                            ElseIf objSaved(intI) OrElse TypeOf ctls(intI) Is CheckBox Then
                                CObj(ctls(intI)).Checked = objSaved(intI)
                            End If
                            ' This runs right after the closing day is restored, so the saved
                            ' texts of the date boxes, written later in the loop, win over the
                            ' recomputation.
                            If intI = 0 Then App.mfrmMain.gFrmプリント範囲_Lost(27)
                        Next
                    End Sub)
        End Try
    End Function

    ''' <summary>The boxes the tests change; the closing day first, as the date boxes follow it.</summary>
    Private Shared Function fncBoxes() As Control()
        With gFrmプリント範囲
            Return {.txtレポートFrom, .txt年月From, .txt日付From, .txt日付To, .txt仕入先From, .txt仕入先To, .chk1_1, .chk1_2,
                    .chk2_1, .rbn1_1, .rbn1_2, .rbn2_1, .rbn2_2, .rbn3_1, .rbn3_2}
        End With
    End Function

    ''' <summary>The store/supplier groups in file order, "store/supplier" (store empty for the totals).</summary>
    Private Shared Function fncGroups(strLines() As String) As String
        ' Column 0 is the store and column 2 the supplier. Distinct keeps first appearances in
        ' file order, so "1,本店,100,…" gives 1/100 and ",店舗合計,100,…" gives /100.
        Return String.Join(" ", strLines.Skip(3).Select(Function(s) s.Split(","c)(0) & "/" & s.Split(","c)(2)).Distinct())
    End Function

    Private Shared Function fncTax(intTenpo As Integer, intSiire As Integer, intDate As Integer, intDenp As Integer, intRate As Integer) As Decimal()
        ' The key is store, supplier, date, slip, 1 and rate; a key missing from the table gives
        ' Nothing, and the test stops there.
        Dim row As DataRow = gdtbTaxDataTable.Rows.Find({intTenpo, intSiire, intDate, intDenp, 1, intRate})
        Return {CDec(row("SIIRE")), CDec(row("OUTDKEI"))}
    End Function

    Private Shared Function fncMsg() As String
        Dim strMsg As String = ""
        ' The message is read on the UI thread from the screen's function-key control, where the
        ' program leaves it.
        App.Run(Sub() strMsg = gFrmプリント範囲.CntFP.mcntFPstrMsg)
        Return strMsg
    End Function
End Class
