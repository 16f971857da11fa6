''' <summary>
''' Checks how the print-range screen reacts when the closing-day and month boxes are left, when
''' line printing is switched, and when the name master's store mode changes. Each test runs its
''' body on the UI thread of the one program that App.Start shares with the CSV tests. Each test
''' puts back what it changes in a Finally block: closing day 0 with the start month and the old
''' dates, line printing on, and store mode 2 with stores 0 to 99999, which the CSV tests expect.
''' subStoreRange is the shared way back to that store state, and the CSV tests call it as well.
''' </summary>
Public Class RangeTests
    ''' <summary>Leaves the 締日 box (control 27) with strKei typed, as the range screen does.</summary>
    Private Sub sub締日(strKei As String)
        gFrmプリント範囲.txtレポートFrom.Text = strKei
        App.mfrmMain.gFrmプリント範囲_Lost(27)
    End Sub

    <Fact>
    Public Sub Closing_day_recomputes_the_date_boxes()
        App.Start()
        App.Run(Sub()
                    With gFrmプリント範囲
                        ' The date texts are kept so they can be written back last, after closing
                        ' day 0 has recomputed the boxes.
                        Dim strFrom As String = .txt日付From.Text, strTo As String = .txt日付To.Text
                        Try
                            .txt年月From.Text = "2026/12"
                            ' Closing day 20 hides the From date and makes the To date the 20th of
                            ' the month in the month box.
                            sub締日("20")
                            Assert.False(.txt日付From.Visible)
                            Assert.Equal("2026/12/20", .txt日付To.Text)
                            ' Leaving the month box recomputes for the new month.
                            .txt年月From.Text = "2026/02"
                            ' Control 3 is the month box; leaving it recomputes the dates the same
                            ' way control 27 does.
                            App.mfrmMain.gFrmプリント範囲_Lost(3)
                            Assert.Equal("2026/02/20", .txt日付To.Text)
                            ' 28 and above mean month end: the box shows 99 and the end is the last day.
                            sub締日("31")
                            Assert.Equal("99", .txtレポートFrom.Text)
                            ' February 2026 has 28 days, so month end falls on 2026/02/28.
                            Assert.Equal("2026/02/28", .txt日付To.Text)
                            ' Moving back (Shift+Tab) skips the recomputation.
                            .mblnChk_Cancel = True
                            sub締日("10")
                            Assert.Equal("2026/02/28", .txt日付To.Text)
                            ' The flag is used only once: the leave resets it, so the next leave
                            ' recomputes again.
                            Assert.False(.mblnChk_Cancel)
                            sub締日("0")
                            Assert.True(.txt日付From.Visible)
                            Assert.True(.txt日付To.Visible)
                        Finally
                            ' gintSTART_Date \ 100 drops the day, so 20261216 gives 202612, shown
                            ' as 2026/12.
                            .txt年月From.Text = Format(gintSTART_Date \ 100, "0000/00")
                            sub締日("0")
                            .txt日付From.Text = strFrom
                            .txt日付To.Text = strTo
                        End Try
                    End With
                End Sub)
    End Sub

    <Fact>
    Public Sub Line_printing_shows_the_line_name_group()
        App.Start()
        App.Run(Sub()
                    With gFrmプリント範囲
                        Try
                            .chk2_1.Checked = False
                            ' The line-name group is shown only while line printing is checked.
                            Assert.False(.gbox_rbn_3.Visible)
                            .chk2_1.Checked = True
                            Assert.True(.gbox_rbn_3.Visible)
                        Finally
                            .chk2_1.Checked = True
                        End Try
                    End With
                End Sub)
    End Sub

    <Fact>
    Public Sub Store_mode_of_the_name_master_sets_the_store_boxes()
        App.Start()
        App.Run(Sub()
                    With gFrmプリント範囲
                        Try
                            gintSyoiTenpo = 0
                            App.mfrmMain.gFrmプリント範囲_Disp_New_Go()
                            Assert.False(.txt店舗From.Enabled)
                            Assert.False(.cbo店舗From.Visible)
                            gintSyoiTenpo = 1
                            App.mfrmMain.gFrmプリント範囲_Disp_New_Go()
                            Assert.Equal("1", .txt店舗From.Text)
                            Assert.Equal("1", .txt店舗To.Text)
                            Assert.False(.txt店舗To.Enabled)
                            gintSyoiTenpo = 3
                            ' In mode 3 the From box is open, the To box is hidden and the combo
                            ' shows the own store 1.
                            App.mfrmMain.gFrmプリント範囲_Disp_New_Go()
                            Assert.True(.txt店舗From.Enabled)
                            Assert.False(.txt店舗To.Visible)
                            Assert.Equal("1 本店", .cbo店舗From.Text)
                        Finally
                            subStoreRange()
                        End Try
                    End With
                End Sub)
    End Sub

    ''' <summary>Puts the sample's store mode 2 (a range, all stores) back on the screen.</summary>
    Friend Shared Sub subStoreRange()
        With gFrmプリント範囲
            gintSyoiTenpo = 2
            App.mfrmMain.gFrmプリント範囲_Disp_New_Go()
            ' Mode 3 hid the To box and its labels, so they are shown again here for the range
            ' mode.
            .txt店舗To.Visible = True : .cbo店舗To.Visible = True
            .lbl店舗から.Visible = True : .lbl店舗NmTo.Visible = True
            .txt店舗From.Text = "0" : .txt店舗To.Text = "99999"
        End With
    End Sub
End Class
