''' <summary>
''' Starts the program and checks what startup loads: the company, store and option values, the
''' definition file on disk, the range screen's header names and first header item, and that its
''' store table holds two rows with the store field enabled.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub Start_reads_settings_and_options_and_opens_the_range_screen()
        App.Start()
        Assert.Equal(1, gintIni会社)
        Assert.Equal(99999, gintIni処理店舗)
        Assert.Equal(2, gintSyoiTenpo)
        Assert.Equal(1, gintMultipleTax)
        Assert.Equal(99, gint締日)
        Assert.True(IO.File.Exists(IO.Path.Combine(gstrAPL_PATH, "INI", "H0806MTA_買掛元帳.xml")))
        Assert.Equal("買掛元帳", gFrmプリント範囲.CntHP.mcntHP_NAME(0))
        Assert.Equal("00001", gFrmプリント範囲.CntHP.mcntHP_NAME(8))
        Assert.Equal("処理日付", gudt帳票ヘッダー項目Data(1).mstrHeaderNm1)
        Assert.True(gFrmプリント範囲.txt店舗From.Enabled)
        Assert.Equal("2", gFrmプリント範囲.gdtbTenpo.Rows.Count.ToString)
    End Sub
End Class
