''' <summary>
''' Runs a payables-ledger report. The form stays hidden behind the modal range dialog gFrmプリント範囲,
''' whose events call back into the public handlers here. On load it opens or reuses the shared
''' connection, copies settings into globals, and turns a Shift_JIS XML screen definition into
''' global item, check, radio and header tables. An output key first resolves the chosen suppliers
''' and their closing-date ranges and fills a work table inside one transaction. It then merges
''' several gFrm買掛売掛明細 queries into gdtbMain, keyed by store, supplier, date, slip, row type,
''' sequence and line, and sends the sorted table to the print form, a PDF or a CSV file.
''' </summary>
Public Class mFrmH0806MTA

    ''' <summary>
    ''' Holds the screen definition as read by XmlSerializer, one comma-separated string per
    ''' element. Xml名称 is only a heading line that names the fields and is never split. The item
    ''' entries need at least 19 fields, and the check, radio and report-header entries need at
    ''' least 31, because the converters below read those indexes directly. Xmlプリンター is used as it
    ''' stands for the header panel and gstrPrinterNm.
    ''' </summary>
    Public Structure XmlData
        Public Xml名称 As String
        Public Xmlタイトル As String
        Public Xml店舗 As String
        Public Xml年月 As String
        Public Xml日付 As String
        Public Xml大分類 As String
        Public Xml分類 As String
        Public Xml部門 As String
        Public Xml仕入先 As String
        Public Xmlメーカー As String
        Public Xml商品 As String
        Public Xml得意先 As String
        Public Xml担当者 As String
        Public Xmlクラス As String
        Public Xml委託 As String
        Public Xmlレポート As String
        Public Xmlレジ As String

        Public Xmlチェック1 As String
        Public Xmlチェック2 As String

        Public Xmlラジオ1 As String
        Public Xmlラジオ2 As String
        Public Xmlラジオ3 As String

        Public Xml帳票ヘッダーA As String
        Public Xml帳票ヘッダーB As String
        Public Xml帳票ヘッダーC As String
        Public Xml帳票ヘッダーD As String

        Public Xmlプリンター As String
    End Structure

    ' ''
    '' 画面呼出の項目を記入
    '' 【定数】
    Private Const C_F終了 As Integer = 1
    ''' <summary>
    ''' Function-key numbers are compared with the e value that gFrmプリント範囲_Out receives, and they
    ''' are also passed to CntFP.cntsubFP_Disp to choose what the panel redraws. C_F印刷 is key 5,
    ''' which the function panel labels 表示.
    ''' </summary>
    Private Const C_F中止 As Integer = 3
    Private Const C_F印刷 As Integer = 5
    Private Const C_F即印刷 As Integer = 6
    Private Const C_FＰＤＦ As Integer = 7
    Private Const C_FＣＳＶ As Integer = 8
    Private Const C_F実行 As Integer = 12
    Private Const C_F担当 As Integer = 13
    Private Const C_F設定 As Integer = 17
    ''' <summary>
    ''' These are not radio buttons here. The query setup code uses them as indexes into
    ''' gFrm買掛売掛明細's gPara取得 and gPara明細 arrays, so gPara明細(C_RBN2_1), for example, is element 41.
    ''' </summary>
    Private Const C_RBN1_1 As Integer = 31
    Private Const C_RBN1_2 As Integer = 32
    Private Const C_RBN1_3 As Integer = 33
    Private Const C_RBN1_4 As Integer = 34
    Private Const C_RBN1_5 As Integer = 35
    Private Const C_RBN1_6 As Integer = 36
    Private Const C_RBN2_1 As Integer = 41
    Private Const C_RBN2_2 As Integer = 42
    Private Const C_RBN2_3 As Integer = 43
    Private Const C_RBN2_4 As Integer = 44
    Private Const C_RBN2_5 As Integer = 45
    Private Const C_RBN2_6 As Integer = 46

    Private Const C_RBN3_1 As Integer = 51
    Private Const C_RBN3_2 As Integer = 52
    Private Const C_RBN3_3 As Integer = 53
    Private Const C_RBN3_4 As Integer = 54
    Private Const C_RBN3_5 As Integer = 55
    Private Const C_RBN3_6 As Integer = 56

    ''' <summary>
    ''' Item numbers index gudt項目Data and gudtCommandData. subXml_to_項目Data stores each XML item
    ''' entry at one of these indexes, and index 0 holds the title entry.
    ''' </summary>
    Private Const C_店舗 As Integer = 1
    Private Const C_年月 As Integer = 2
    Private Const C_日付 As Integer = 3
    Private Const C_大分 As Integer = 4
    Private Const C_分類 As Integer = 5
    Private Const C_部門 As Integer = 6
    Private Const C_仕入先 As Integer = 7
    Private Const C_メーカー As Integer = 8
    Private Const C_商品 As Integer = 9
    Private Const C_得意先 As Integer = 10
    Private Const C_担当者 As Integer = 11
    Private Const C_担当者変更 As Integer = 91
    Private Const C_クラス As Integer = 12
    Private Const C_委託 As Integer = 13
    Private Const C_レポート As Integer = 14
    Private Const C_レジ As Integer = 15
    Private Const C_締日 As Integer = 16

    ''' <summary>
    ''' From and To control numbers are 2n minus 1 and 2n for item n, and Lost receives these in e.
    ''' </summary>
    Private Const C_店舗F As Integer = 1
    Private Const C_年月F As Integer = 3
    Private Const C_日付F As Integer = 5
    Private Const C_大分F As Integer = 7
    Private Const C_分類F As Integer = 9
    Private Const C_部門F As Integer = 11
    Private Const C_仕入先F As Integer = 13
    Private Const C_メーカーF As Integer = 15
    Private Const C_商品F As Integer = 17
    Private Const C_得意先F As Integer = 19
    Private Const C_担当者F As Integer = 21
    Private Const C_クラスF As Integer = 23
    Private Const C_委託F As Integer = 25
    Private Const C_レポートF As Integer = 27
    Private Const C_レジF As Integer = 29
    Private Const C_店舗T As Integer = 2
    Private Const C_年月T As Integer = 4
    Private Const C_日付T As Integer = 6
    Private Const C_大分T As Integer = 8
    Private Const C_分類T As Integer = 10
    Private Const C_部門T As Integer = 12
    Private Const C_仕入先T As Integer = 14
    Private Const C_メーカーT As Integer = 16
    Private Const C_商品T As Integer = 18
    Private Const C_得意先T As Integer = 20
    Private Const C_担当者T As Integer = 22
    Private Const C_クラスT As Integer = 24
    Private Const C_委託T As Integer = 26
    Private Const C_レポートT As Integer = 28
    Private Const C_レジT As Integer = 30

    ''' <summary>
    ''' Slot numbers in gudtチェックボックス項目Data, gudtラジオボックス項目Data and gudt帳票ヘッダー項目Data. They are filled
    ''' from Xmlチェック1-2, Xmlラジオ1-3 and Xml帳票ヘッダーA-D in that order.
    ''' </summary>
    Private Const C_チェック1 = 1
    Private Const C_チェック2 = 2
    Private Const C_ラジオ1 = 1
    Private Const C_ラジオ2 = 2
    Private Const C_ラジオ3 = 3

    Private Const C_ヘッダー1 = 1
    Private Const C_ヘッダー2 = 2
    Private Const C_ヘッダー3 = 3
    Private Const C_ヘッダー4 = 4

    ''' <summary>
    ''' C_基本 is the value given to gFrm買掛売掛明細.gintBaraType before each query step.
    ''' </summary>
    Private Const C_基本 = 0
    Private Const C_バラ = 1
    Private Const C_P部門売上 = 1
    Private Const C_P商品売上 = 1
    Private Const C_Pメーカー売上 = 1

#Region "メンバー変数定義"
    ''' <summary>
    ''' True only when Load opened the connection itself. FormClosed closes mcnnMate only in that
    ''' case, so a connection that was already open stays open for its owner.
    ''' </summary>
    Private mblnDBOpen As Boolean

    ''' <summary>
    ''' Relative path of the definition file. subXml_画面定義_Read prefixes it with the system directory
    ''' or the application path, and Shown passes the same relative path to the range dialog.
    ''' </summary>
    Private mstr画面定義_File As String = "\INI\H0806MTA_買掛元帳.xml"
    Friend mstrXml画面定義_File As String
    ''' <summary>
    ''' The definition file is read in this encoding and, when it is missing, written in it too, so
    ''' both directions use the same code page.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    Public mXml画面定義 As XmlData = Nothing
    Private serializer As New System.Xml.Serialization.XmlSerializer(GetType(XmlData))

    ''' <summary>
    ''' Each successful query step sets this to 1, subErr_Syori sets it to 0, and Sub問合せ実行処理 finally
    ''' sets it to gdtbMain's row count. The output keys open the print form or write files only
    ''' when it is above zero.
    ''' </summary>
    Private mdecRec_Cnt As Decimal = Nothing
    Private mdecRec_Cnt_M As Decimal = Nothing
    Private mdecRec_Cnt_T As Decimal = Nothing

    Private mTxtBox As NnsTextBox.NnsTextBox

    Private mintTag As Integer
    Private mstrCommand As String
    Private mintStepCo As Integer

    Private mintZan_S As Integer
    Private mintSiire As Integer
    Private mintHenpin As Integer
    Private mintTax As Integer
    Private mintSonota As Integer
    Private mintHarai As Integer
    Private mintZan_E As Integer
    ''' <summary>
    ''' Last control number seen by gFrmプリント範囲_Got, so a repeated notification for the same control
    ''' is ignored.
    ''' </summary>
    Private mintBakGot_e As Integer

#End Region

    ''' <summary>
    ''' 初期処理
    ''' </summary>
    ''' <remarks></remarks>
    <STAThread()>
    Public Shared Sub Main()
        ' Runs the message loop on this form. The real work starts in Shown, which shows the range
        ' dialog modally and closes this form when the dialog returns.
        Application.Run(New mFrmH0806MTA)
    End Sub
#Region " メイン処理 "
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mFrmH0806MTA_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Copies the operator, operator level and last CSV folder back into the shared settings
        ' before psb共通終了. Its own comment says it writes the initial parameters, so these
        ' assignments must come before that call.
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")        '担当者
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")      '担当者レベル
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast  'ＣＳＶ書込みパス
        '初期設定ファイルﾞ書込()
        gobjCommDB.psb共通終了()       '終了処理(初期パラメータのWRITEを含む)
        ' Closes the connection only when this form opened it (mblnDBOpen). The shared helper
        ' objects and dialogs are then released.
        If mblnDBOpen = True Then gobjCommDB.mcnnMate.Close()
        gobjCommDB = Nothing
        gobjTenpo = Nothing
        gobjBumon = Nothing
        gobjSiire = Nothing
        gobjSystm = Nothing
        gobjSname = Nothing
        gFrmMs_Get = Nothing
        gFrm買掛売掛明細 = Nothing
        gFrmプリント範囲 = Nothing

    End Sub

    Private Sub mFrmH0806MTA_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        gstrVER = "Ver " & Me.ProductVersion
        ''アプリケーションパス取得
        gstrAPL_PATH = Application.StartupPath()
        ' The application path must be in gobjCommDB before pfc共通開始 runs. If startup or the
        ' database open fails, End stops the program at once, so FormClosed and its settings
        ' write-back do not run.
        gobjCommDB.mstrPATH = gstrAPL_PATH
        '初期処理
        If gobjCommDB.pfc共通開始(Nothing) = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。", MsgBoxStyle.OkOnly)
            End       '終了
        End If
        'データベースのオープン
        If mcnnMate.State = ConnectionState.Closed Then
            ' With no open connection, gobjCommDB opens one and this form keeps it in mcnnMate.
            ' Otherwise the existing mcnnMate is handed to gobjCommDB. Either way both refer to
            ' the same connection, and mblnDBOpen records which side owns it.
            If gobjCommDB.pfcDBOpen() = False Then
                '例：　データベースに接続できませんでした。-debug.iniを確認してください。
                MsgBox("データベースに接続できませんでした。強制終了いたします。", MsgBoxStyle.OkOnly)
                End     '終了
            End If
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True
        Else
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If
        ' Every helper object and dialog gets the same connection, and where it has the field, the
        ' same gobjCommDB. Their queries therefore run on the connection this form manages,
        ' including the transaction that FncKAURKAN_Set opens.
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjSiire.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjSname.mcnnMate = gobjCommDB.mcnnMate
        gobjTaxMF.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
        gFrm買掛売掛明細.gcnnMate = gobjCommDB.mcnnMate
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate

        gobjTenpo.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjSiire.mobjcommDB = gobjCommDB
        gobjSystm.mobjcommDB = gobjCommDB
        gobjSyohn.mobjcommDB = gobjCommDB
        gobjSname.mobjcommDB = gobjCommDB
        gobjTaxMF.mobjcommDB = gobjCommDB
        gFrmプリント範囲.gobjCommDB = gobjCommDB

        ' pfcGetSysdate fills mintSYSDATE and mintSYSDATE_Time, which are kept here as the start
        ' date and time.
        gobjCommDB.pfcGetSysdate()
        gintSTART_Date = gobjCommDB.mintSYSDATE          '起動日付
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time     '起動時間
        ''初期設定
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社                   '会社ｺｰﾄﾞ
        ' Settings that pfc共通開始 loaded are copied into globals, which the rest of the program
        ' reads. Only the operator, operator level and last CSV folder are written back, in
        ' FormClosed.
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗                   '店舗ｺｰﾄﾞ
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称                   '店舗名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末                   '端末番号
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称           '店舗名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者               '担当者
        gintIni複数起動 = gobjCommDB.Xml初期設定.Xml複数起動           '複数起動許可
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル           'オラクル接続

        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH          'ＣＳＶ読込みパス
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast  'ＣＳＶ読込みパスLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last          'ＣＳＶ読込みパス有無
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH        'ＣＳＶ書込みパス
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast 'ＣＳＶ書込みパスLast
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last        'ＣＳＶ書込みパス有無
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH                'EXCEL格納パス
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH                    'PDF格納パス
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH                    'LOG格納パス
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG                              'LOG出力

        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level         '端末レベル
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level         '担当者レベル
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode      'メンテナンス
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック        '実行 , Waiting Keyboard check for F12
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord  'SuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo            'PrintNo
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索                   '検索区分
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗          '処理店舗
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター     'プリンタ
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日      '週開始曜日
        gintIniTotalPage = gobjCommDB.Xml初期設定.XmlTotalPage       'Totalページ数
        '商品店舗ロック
        gintSyohnTenpoLock = 0
        ' Each of the four blocks below first sets a global to 0. It then looks up one entry of
        ' the other-names master under company gintIni会社 and main code 999, and a successful
        ' lookup replaces the 0 with mdecVALUE1. The results give the product-store lock, the
        ' name-or-kana choice for supplier names, the store-box mode in gFrmプリント範囲_Disp_New_Go and
        ' the sort choice in Sub問合せ実行処理.
        With gobjSname                                                   '商品店舗ロック()
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 40
            If .fncその他名_get = True Then gintSyohnTenpoLock = .mudtSNAME(0).mdecVALUE1
        End With
        ' The lock value is also handed to gobjSyohn, which keeps its own copy.
        gobjSyohn.mintSyohnTenpoLock = gintSyohnTenpoLock
        '仕入先名取得設定の取得
        gintNameGet = 0
        With gobjSname
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 193
            If .fncその他名_get = True Then gintNameGet = .mudtSNAME(0).mdecVALUE1
        End With

        '売場在庫管理
        gintSyoiTenpo = 0
        With gobjSname
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 248
            If .fncその他名_get = True Then gintSyoiTenpo = .mudtSNAME(0).mdecVALUE1
        End With
        'MM-TKT-0052(プリント範囲学習)↓
        'プリント範囲並び順項目
        gintDispSort = 0
        With gobjSname
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 280
            If .fncその他名_get = True Then gintDispSort = .mudtSNAME(0).mdecVALUE1
        End With
        'MM-TKT-0052(プリント範囲学習)↑
        'EXE起動時のパラメータの値を取得する
        mstrCommand = Command()
        ' mstrCommand must be set before this call. The definition read ends in subXml_to_項目Data,
        ' which splits the command line into gudtCommandData.
        Call subXml_画面定義_Read()


        ' The system master supplies the fiscal start and the company closing day. Sub締日処理 and
        ' subDate_get pass these to gobj日付管理.
        With gobjSystm
            .subシステム_Clear_All()
            .mudtSYSTM(0).mintKAISYA = gintIni会社
            .fncシステム_get()
            gint期首 = .mudtSYSTM(0).mintHAJIME
            gint締日 = .mudtSYSTM(0).mintSIME
        End With
        ' A value of 1 turns on the multiple-tax steps: the per-rate query in fnc買掛税率別取得 and the
        ' REC_MARK lookup for line rows. Both steps also need at least one chosen supplier with
        ' tax division 1.
        gintMultipleTax = gobjCommDB.MultipleTax

        ' gdtbMain gets its columns and key only here. Later queries just Clear it, and the sort
        ' step swaps in a clone with the same schema.
        Call subMainDataTable_Set()
    End Sub

    Private Sub FrmH0806MTA_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim intCnt As Integer

        ' The handlers are attached before the dialog is shown. While ShowDialog blocks below, the
        ' dialog's Shown, Lost, change and output events run this form's public methods.
        With gFrmプリント範囲
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            AddHandler .Frmプリント範囲_Disp_New_Go, AddressOf gFrmプリント範囲_Disp_New_Go
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
            AddHandler .Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg
            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg
            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg
            AddHandler .Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
            '
            '   プリント範囲内での機能設定を行う
            '

            .PblnRbn2_Date_Syori = False

            .mstr画面定義_File = mstr画面定義_File

            ' Hands the definition tables built by subXml_to_項目Data to the dialog. Handlers such
            ' as gFrmプリント範囲_Disp_New_Go and SubRBox_CBox_Set read the dialog's own fields
            ' (.gudt項目Data, .gudtラジオボックス項目Data).
            ReDim .gudtCommandData(UBound(gudtCommandData) + 1)
            .gudtCommandData = gudtCommandData

            ReDim .gudtチェックボックス項目Data(UBound(gudtチェックボックス項目Data) + 1)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data

            ReDim .gudtラジオボックス項目Data(UBound(gudtラジオボックス項目Data) + 1)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data

            ReDim .gudt項目Data(UBound(gudt項目Data) + 1)
            .gudt項目Data = gudt項目Data

            ' The title is field 17 (Memo1) of the Xmlタイトル entry, so the built-in definition gives
            ' 買掛元帳. The CSV and PDF titles and file names are also built from gHeaderTitle.
            gHeaderTitle = RTrim(gudt項目Data(0).mstrMemo1)
            .Text = " "

            'ヘッダーパネルタイトル設定
            With .CntHP
                ' Header slots 0 to 8 hold the title, program id, version, and the store, terminal
                ' and operator labels and values. Slot 11 shows the printer only when the
                ' definition names one with visible characters.
                .mcntHP_Init()
                .mcntHP_NAME(0) = gHeaderTitle
                .mcntHP_NAME(1) = gstrPGMID
                .mcntHP_NAME(2) = gstrVER

                .mcntHP_NAME(3) = "店舗番号:"
                .mcntHP_NAME(4) = Format(gintIni店舗, "####0")
                .mcntHP_NAME(5) = "端末番号:"
                .mcntHP_NAME(6) = Format(gintIni端末, "####0")
                .mcntHP_NAME(7) = "担当者:"
                .mcntHP_NAME(8) = Format(glngIni担当者, "####0")
                If Len(Trim(mXml画面定義.Xmlプリンター)) > 0 Then
                    .mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
                End If

                .mcntHP_Disp()
            End With

            'ファンクションパネル設定
            With .CntFP
                ' Panel slots match the key constants: 1 end, 3 cancel, 5 display, 6 immediate
                ' print, 7 PDF, 8 CSV, 12 run, 13 operator, 17 settings. Slots 13 and 17 show F1
                ' and F5 with a trailing space. Slots 3, 8, 12, 13 and 17 start disabled. The loop
                ' copies these states to Fkey, and the block further down enables 3, 8, 13 and 17
                ' again, while 12 stays off.
                .mcntFP_Init()
                .mcntFPintF_FUNC(0) = True
                .mcntFPintF_FUNC(1) = True
                .mcntFPstrL_NAME(1) = "F1"
                .mcntFPstrB_NAME(1) = "終了"
                .mcntFPcolBColor(1) = Color.LightCoral  'Color.LightCoral
                .mcntFPcolFColor(1) = Color.Black
                .mcntFPintF_FUNC(3) = False
                .mcntFPstrL_NAME(3) = "F3"
                .mcntFPstrB_NAME(3) = "中止"
                .mcntFPcolBColor(3) = Color.LightPink
                .mcntFPcolFColor(3) = Color.Red
                .mcntFPintF_FUNC(5) = True
                .mcntFPstrL_NAME(5) = "F5"
                .mcntFPstrB_NAME(5) = "表示"
                .mcntFPcolBColor(5) = gcolB表示
                .mcntFPcolFColor(5) = gcolF表示
                .mcntFPintF_FUNC(6) = True
                .mcntFPstrL_NAME(6) = "F6"
                .mcntFPstrB_NAME(6) = "即印字"
                .mcntFPcolBColor(6) = gcolB即印字
                .mcntFPcolFColor(6) = gcolF即印字
                .mcntFPintF_FUNC(7) = True
                .mcntFPstrL_NAME(7) = "F7"
                .mcntFPstrB_NAME(7) = "ＰＤＦ"
                .mcntFPcolBColor(7) = gcolBＰＤＦ
                .mcntFPcolFColor(7) = gcolFＰＤＦ
                .mcntFPintF_FUNC(8) = False
                .mcntFPstrL_NAME(8) = "F8"
                .mcntFPstrB_NAME(8) = "ＣＳＶ"
                .mcntFPcolBColor(8) = gcolBＣＳＶ
                .mcntFPcolFColor(8) = gcolFＣＳＶ

                .mcntFPintF_FUNC(12) = False
                .mcntFPstrL_NAME(12) = "F12"
                .mcntFPstrB_NAME(12) = "実行"
                .mcntFPcolBColor(12) = Color.White
                .mcntFPcolFColor(12) = Color.Black

                .mcntFPintF_FUNC(13) = False
                .mcntFPstrL_NAME(13) = "F1 "
                .mcntFPstrB_NAME(13) = "担当者"
                .mcntFPcolBColor(13) = Color.LightGray
                .mcntFPcolFColor(13) = Color.Black

                .mcntFPintF_FUNC(17) = False
                .mcntFPstrL_NAME(17) = "F5 "
                .mcntFPstrB_NAME(17) = "設定"
                .mcntFPcolBColor(17) = Color.LightGray
                .mcntFPcolFColor(17) = Color.Black

                ' Copies the enabled state of keys 1 to 24.
                For intCnt = 1 To 24
                    .Fkey(intCnt) = .mcntFPintF_FUNC(intCnt)
                Next

                .cntsubFP_Disp(C_F終了)

            End With

            ' While mblnChk_Cancel is False, leaving a control runs the checks in gFrmプリント範囲_Lost.
            ' It is cleared again after each Lost and after each output key.
            .mblnChk_Cancel = False


            '初期値の設定
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            ' The operator slot is rewritten zero-padded to five digits, replacing the ####0 form
            ' set above, so operator 42 shows as 00042.
            .CntHP.mcntHP_Disp()

            ' The enabled keys are set once more just before subFkey_Function applies them to the
            ' dialog.
            .Fkey(1) = True
            .Fkey(3) = True
            .Fkey(5) = True
            .Fkey(6) = True
            .Fkey(7) = True
            .Fkey(8) = True
            .Fkey(13) = True
            .Fkey(17) = True
            .subFkey_Function()


            ' Blocks until the dialog closes. All report work happens inside its callbacks, so
            ' when this returns only closing is left.
            .ShowDialog()


            ' Mono ignores Close on a disabled form.
            Me.Enabled = True
            Me.Close()

        End With

    End Sub

    '
    ' サブルーチン始まり
    '

    ''
    '' 処理選択  共通呼出先でメニュー機能分岐処理をセットする
    ''
    ''-- 共通処理サブルーチン --''
    Private Sub subCommand_処理()
    End Sub


#End Region

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''
    '' 項目定義設定データ読込
    ''
    Private Sub subXml_画面定義_Read()
        Dim objStreamReader As System.IO.StreamReader   'StreamReader
        Dim objXmlData As XmlData = Nothing            'デシリアライズするXmlDataクラス

        ' When gintSYS_TYPE equals INT_PARA_1, the system directory is tried first and the
        ' application path is the fallback. Any other type uses the application path only. If no
        ' file exists, mstrXml画面定義_File keeps the last candidate, and that is where subXML_NoFile
        ' writes the defaults.
        With gobjCommDB
            If .gintSYS_TYPE = INT_PARA_1 Then
                mstrXml画面定義_File = .mstrSYSTEM_DIR & mstr画面定義_File
                If System.IO.File.Exists(mstrXml画面定義_File) = False Then
                    mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File

                End If
            Else
                mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
            End If
        End With

        ' An existing file is deserialized into mXml画面定義 and converted. Any error in either step
        ' shows message 90 when it can be fetched and closes the form. A missing file gets the
        ' built-in definition written first, then the same conversion.
        If System.IO.File.Exists(mstrXml画面定義_File) = True Then

            'StreamReaderオブジェクトの作成
            objStreamReader = New System.IO.StreamReader(mstrXml画面定義_File, Shift_JIS)
            Try

                mXml画面定義 = DirectCast(serializer.Deserialize(objStreamReader), XmlData)

                'ファイルを閉じる
                objStreamReader.Close()

                '項目定義データテーブル設定
                subXml_to_項目Data()

            Catch ex As Exception
                If gobjCommDB.FncGET_MSG(90, 90) = True Then
                    MsgBox(gobjCommDB.mstrMsg_1, MsgBoxStyle.OkOnly)
                End If
                objStreamReader.Close()
                Me.Close()

            End Try
        Else
            Call subXML_NoFile()

            ''項目定義データテーブル設定
            Call subXml_to_項目Data()


        End If
    End Sub
    ''
    '' 項目定義設定データファイルが無い場合
    ''
    Private Sub subXML_NoFile()

        ' Each entry is one comma-separated line whose fields follow the names in Xml名称: usage
        ' word, label, Flag, Key, PosX, PosY, Index, TabStop, Home, Order, note flag and text,
        ' ToTxtFlag, initial From and To, max bytes, copy flag and two memos. sub各項目定義変換処理 skips
        ' the usage word. Flag (field 2) is what the code compares with INT_PARA_1, for example
        ' for the store item.
        mXml画面定義.Xml名称 = "Dummy,Name              ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
        mXml画面定義.Xmlタイトル = "Use   ,             ,0001,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,買掛元帳                                ,                  ,"
        mXml画面定義.Xml店舗 = "Use   　　,店舗コード*: ,0001,001,0220,0124,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xml年月 = "Use       ,基準年月*:   ,0001,002,0220,0176,0002,0001,0900,00000,0002,年月                  ,000000000,0000000000000,0000000999999,0000000007,00000000,年月を設定してください。                                   ,                  ,"
        mXml画面定義.Xml日付 = "Use       ,基準日付*:   ,0001,003,0220,0201,0003,0001,0900,00000,0002,日付                  ,000000001,0000000000000,0000099999999,0000000010,00000000,日付を設定してください。                                   ,                  ,"
        mXml画面定義.Xml大分類 = "Notuse  ,大分類*:     ,0000,004,0220,0232,0000,0001,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = "Notuse    ,分類*:       ,0000,005,0220,0232,0000,0001,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml部門 = "Notuse    ,部門*:       ,0000,006,0220,0282,0000,0001,0005,00001,0000,部門                  ,000000000,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml仕入先 = "Use     ,仕入先*:     ,0001,007,0220,0293,0005,0001,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        mXml画面定義.Xmlメーカー = "Notuse,メーカー*:   ,0000,008,0220,0382,0000,0001,0009,00001,0000,メーカー              ,000000000,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xml商品 = "Notuse    ,商品*:       ,0000,009,0220,0332,0000,0001,0101,00001,0000,商品　　              ,000000000,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = "Notuse  ,得意先*:     ,0000,010,0220,0554,0000,0001,0022,00001,0000,得意先　              ,000000001,0000000000000,9999999999999,0000000013,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml担当者 = "Notuse  ,担当者*:   　,0000,011,0220,0234,0000,0001,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス = "Notuse  ,クラス*:   　,0000,012,0220,0432,0000,0001,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml委託 = "Notuse    ,委託   :     ,0000,013,0220,0554,0000,0001,0999,00001,0000,委託　　　            ,000000001,0000000000000,0000000000009,0000000001,00000001,委託を設定してください。　０－９  　　               　　　,                  ,"
        ' The report entry is the closing-day box that Sub締日処理 reads. Its note lists 00 for the
        ' base-date range, ?? for a closing day and 99 for month end.
        mXml画面定義.Xmlレポート = "Use　 ,締日 :    　 ,0001,015,0220,0236,0004,0001,0999,00001,0001,00-基準日付 ??-締日基準 ,000000000,0000000000000,0000000009999,0000000002,00000001,締日を設定してください。０＝基準日付範囲　？？＝締日　９９＝月末,                  ,"
        mXml画面定義.Xmlレジ = "NotUse    ,レジ番号 :   ,0000,015,0220,0480,0000,0001,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"

        ' Check and radio entries: field 1 is the group flag, and fields 2 to 6 hold the caption,
        ' position and size. From field 7 on come four fields per item (flag, X, Y, caption) for
        ' six items. An item flag of 2 means initially checked, so Xmlチェック1 starts with both 個別店舗
        ' and 店舗合計 ticked and Xmlラジオ1 selects 仕入先ｺｰﾄﾞ.
        mXml画面定義.Xmlチェック1 = "Use     ,1,プリント店舗  ,220,430,590,062,2,152,024,個別店舗  ,2,388,024,店舗合計  ,0,588,024,NotUse    ,0,788,024,NotUse    ,0,588,024,NotUse    ,0,588,024,box6    ,,,"
        mXml画面定義.Xmlチェック2 = "Use     ,1,明細プリント  ,220,500,590,062,2,152,024,明細行プリントする,0,388,024,店舗合計  ,0,588,024,NotUse    ,0,788,024,NotUse    ,0,588,024,NotUse    ,0,588,024,box6    ,,,"
        mXml画面定義.Xmlラジオ1 = "　Use     ,1,出力順    　  ,820,110,180,150,2,030,040,仕入先ｺｰﾄﾞ,1,030,080,仕入先名  ,0,040,120,メーカー別,0,040,150,クラス別  ,0,588,024,NotUse    ,0,588,024,NotUse  ,,,"
        mXml画面定義.Xmlラジオ2 = "　Use     ,1,プリント条件  ,820,280,180,150,2,030,040,取引有のみ,1,030,080,全  て    ,0,040,120,メーカー  ,0,040,160,４半期    ,0,040,200,年　次    ,1,040,240,期間指定,,,"
        mXml画面定義.Xmlラジオ3 = "　Use     ,1,明細名称      ,820,440,180,150,2,030,040,商品名称　,1,030,080,部門名称   ,0,040,120,メーカー  ,0,040,160,４半期    ,0,040,200,年　次    ,1,040,240,期間指定,,,"

        ' Field 0 of each header entry is a placeholder, and fields 1 to 30 become header names 1
        ' to 30 in gudt帳票ヘッダー項目Data.
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,処理日付,伝票番号,区分,区分名,明細,仕入金額,返品・値引,税金,その他,支払金額,買掛残,備考,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,    ,        ,         ,        ,        ,      ,      ,        ,        ,      ,      ,        ,        ,      ,      ,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,商品,商品名称,売上数量,売上金額,構成比,前年比,売上数量,売上金額,構成比,前年比,売上数量,売上金額,構成比,前年比,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        mXml画面定義.Xmlプリンター = ""

        'XMLファイルに保存する
        'シリアライズするオブジェクトを作成する

        Dim objStreamWriter As New System.IO.StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        'シリアル化し、XMLファイルに保存する
        serializer.Serialize(objStreamWriter, mXml画面定義)
        '閉じる
        objStreamWriter.Close()

    End Sub

    ''
    '' 項目定義設定データテーブル設定
    ''
    Private Sub subXml_to_項目Data()
        Dim strData() As String

        gudt項目Data(0).mintHome = 14

        'タイトル項目定義変換処理()
        strData = Split(mXml画面定義.Xmlタイトル, ",")
        ' Each entry is split on commas and stored at its own index, so the calls do not depend on
        ' one another's order. An entry with too few fields raises an index error, which
        ' subXml_画面定義_Read catches only when the definition came from a file.
        Call sub各項目定義変換処理(strData, 0)

        '店舗項目定義変換処理()
        strData = Split(mXml画面定義.Xml店舗, ",")
        Call sub各項目定義変換処理(strData, C_店舗)

        '
        strData = Split(mXml画面定義.Xml年月, ",")
        Call sub各項目定義変換処理(strData, C_年月)

        '
        strData = Split(mXml画面定義.Xml日付, ",")
        Call sub各項目定義変換処理(strData, C_日付)

        '
        strData = Split(mXml画面定義.Xml大分類, ",")
        Call sub各項目定義変換処理(strData, C_大分)

        '
        strData = Split(mXml画面定義.Xml分類, ",")
        Call sub各項目定義変換処理(strData, C_分類)

        '
        strData = Split(mXml画面定義.Xml部門, ",")
        Call sub各項目定義変換処理(strData, C_部門)

        '
        strData = Split(mXml画面定義.Xml仕入先, ",")
        Call sub各項目定義変換処理(strData, C_仕入先)

        '
        strData = Split(mXml画面定義.Xmlメーカー, ",")
        Call sub各項目定義変換処理(strData, C_メーカー)

        '
        strData = Split(mXml画面定義.Xml商品, ",")
        Call sub各項目定義変換処理(strData, C_商品)

        '
        strData = Split(mXml画面定義.Xml得意先, ",")
        Call sub各項目定義変換処理(strData, C_得意先)

        '
        strData = Split(mXml画面定義.Xml担当者, ",")
        Call sub各項目定義変換処理(strData, C_担当者)

        '
        strData = Split(mXml画面定義.Xmlクラス, ",")
        Call sub各項目定義変換処理(strData, C_クラス)

        '
        strData = Split(mXml画面定義.Xml委託, ",")
        Call sub各項目定義変換処理(strData, C_委託)

        '
        strData = Split(mXml画面定義.Xmlレポート, ",")
        Call sub各項目定義変換処理(strData, C_レポート)

        '
        strData = Split(mXml画面定義.Xmlレジ, ",")
        Call sub各項目定義変換処理(strData, C_レジ)

        'チェック項目定義変換処理()
        strData = Split(mXml画面定義.Xmlチェック1, ",")
        Call subチェックボックス定義変換処理(strData, C_チェック1)

        '
        strData = Split(mXml画面定義.Xmlチェック2, ",")
        Call subチェックボックス定義変換処理(strData, C_チェック2)

        'ラジオ項目定義変換処理()

        strData = Split(mXml画面定義.Xmlラジオ1, ",")
        Call subラジオボックス定義変換処理(strData, C_ラジオ1)

        strData = Split(mXml画面定義.Xmlラジオ2, ",")
        Call subラジオボックス定義変換処理(strData, C_ラジオ2)

        strData = Split(mXml画面定義.Xmlラジオ3, ",")
        Call subラジオボックス定義変換処理(strData, C_ラジオ3)

        '帳票ヘッダー項目定義変換処理()
        strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー1)

        '
        strData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー2)

        '
        strData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー3)

        '
        strData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー4)

        ' The printer name goes to gstrPrinterNm as it stands, alongside the header-panel use in
        ' Shown.
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        ' The command line is split on commas. Its values become the dialog's initial command data
        ' for the first items.
        strData = Split(mstrCommand, ",")
        Call subＣｏｍｍａｎｄ項目定義変換処理(strData)


    End Sub

    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        Dim intCnt As Integer

        '
        For intCnt = 0 To UBound(strData)
            ' Values are taken by position: store, year-month, date, major class, class. Values
            ' after the fifth are ignored, and a shorter command line leaves the remaining entries
            ' unchanged.
            Select Case intCnt
                Case 0
                    gudtCommandData(C_店舗).mstrConnand = strData(0)

                Case 1
                    gudtCommandData(C_年月).mstrConnand = strData(1)

                Case 2
                    gudtCommandData(C_日付).mstrConnand = strData(2)

                Case 3
                    gudtCommandData(C_大分).mstrConnand = strData(3)

                Case 4
                    gudtCommandData(C_分類).mstrConnand = strData(4)

            End Select
        Next
    End Sub

    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' Header names 1 to 30 come from fields 1 to 30. Field 0 is skipped, and an entry with
        ' fewer than 31 fields raises an index error.
        With gudt帳票ヘッダー項目Data(intI)
            .mstrHeaderNm1 = strData(1)
            .mstrHeaderNm2 = strData(2)
            .mstrHeaderNm3 = strData(3)
            .mstrHeaderNm4 = strData(4)
            .mstrHeaderNm5 = strData(5)
            .mstrHeaderNm6 = strData(6)
            .mstrHeaderNm7 = strData(7)
            .mstrHeaderNm8 = strData(8)
            .mstrHeaderNm9 = strData(9)
            .mstrHeaderNm10 = strData(10)
            .mstrHeaderNm11 = strData(11)
            .mstrHeaderNm12 = strData(12)
            .mstrHeaderNm13 = strData(13)
            .mstrHeaderNm14 = strData(14)
            .mstrHeaderNm15 = strData(15)
            .mstrHeaderNm16 = strData(16)
            .mstrHeaderNm17 = strData(17)

            .mstrHeaderNm18 = strData(18)
            .mstrHeaderNm19 = strData(19)
            .mstrHeaderNm20 = strData(20)
            .mstrHeaderNm21 = strData(21)
            .mstrHeaderNm22 = strData(22)
            .mstrHeaderNm23 = strData(23)
            .mstrHeaderNm24 = strData(24)
            .mstrHeaderNm25 = strData(25)
            .mstrHeaderNm26 = strData(26)
            .mstrHeaderNm27 = strData(27)
            .mstrHeaderNm28 = strData(28)
            .mstrHeaderNm29 = strData(29)
            .mstrHeaderNm30 = strData(30)
        End With
    End Sub

    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        With gudtチェックボックス項目Data(intI)
            ' With implicit conversion, numeric text such as 220 becomes an Integer. An item flag
            ' such as 2, 1 or 0 becomes a Boolean, where any nonzero number is True. Non-numeric
            ' text in a numeric field throws.
            .mintFlag = strData(1)
            .mstrGbxNm = strData(2)
            .mintLocationX = strData(3)
            .mintLocationY = strData(4)
            .mintSizeWidth = strData(5)
            .mintSizeHeight = strData(6)
            .mblnchkNm1Flag = strData(7)
            .mintchkNm1_X = strData(8)
            .mintchkNm1_Y = strData(9)
            .mstrchkNm1 = strData(10)
            .mblnchkNm2Flag = strData(11)
            .mintchkNm2_X = strData(12)
            .mintchkNm2_Y = strData(13)
            .mstrchkNm2 = strData(14)
            .mblnchkNm3Flag = strData(15)
            .mintchkNm3_X = strData(16)
            .mintchkNm3_Y = strData(17)
            .mstrchkNm3 = strData(18)
            .mblnchkNm4Flag = strData(19)
            .mintchkNm4_X = strData(20)
            .mintchkNm4_Y = strData(21)
            .mstrchkNm4 = strData(22)
            .mblnchkNm5Flag = strData(23)
            .mintchkNm5_X = strData(24)
            .mintchkNm5_Y = strData(25)
            .mstrchkNm5 = strData(26)
            .mblnchkNm6Flag = strData(27)
            .mintchkNm6_X = strData(28)
            .mintchkNm6_Y = strData(29)
            .mstrchkNm6 = strData(30)

            ' The separate _Chk flags give the initial tick state. Each item whose flag is exactly
            ' 2 starts ticked on its own, so several boxes in one group may start ticked.
            If CInt(strData(7)) = 2 Then .mblnchkNm1_Chk = True
            If CInt(strData(11)) = 2 Then .mblnchkNm2_Chk = True
            If CInt(strData(15)) = 2 Then .mblnchkNm3_Chk = True
            If CInt(strData(19)) = 2 Then .mblnchkNm4_Chk = True
            If CInt(strData(23)) = 2 Then .mblnchkNm5_Chk = True
            If CInt(strData(27)) = 2 Then .mblnchkNm6_Chk = True

        End With
    End Sub

    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        With gudtラジオボックス項目Data(intI)
            .mintFlag = strData(1)
            .mstrGbxNm = strData(2)
            .mintLocationX = strData(3)
            .mintLocationY = strData(4)
            .mintSizeWidth = strData(5)
            .mintSizeHeight = strData(6)
            .mblnchkNm1Flag = strData(7)
            .mintchkNm1_X = strData(8)
            .mintchkNm1_Y = strData(9)
            .mstrchkNm1 = strData(10)
            .mblnchkNm2Flag = strData(11)
            .mintchkNm2_X = strData(12)
            .mintchkNm2_Y = strData(13)
            .mstrchkNm2 = strData(14)
            .mblnchkNm3Flag = strData(15)
            .mintchkNm3_X = strData(16)
            .mintchkNm3_Y = strData(17)
            .mstrchkNm3 = strData(18)
            .mblnchkNm4Flag = strData(19)
            .mintchkNm4_X = strData(20)
            .mintchkNm4_Y = strData(21)
            .mstrchkNm4 = strData(22)
            .mblnchkNm5Flag = strData(23)
            .mintchkNm5_X = strData(24)
            .mintchkNm5_Y = strData(25)
            .mstrchkNm5 = strData(26)
            .mblnchkNm6Flag = strData(27)
            .mintchkNm6_X = strData(28)
            .mintchkNm6_Y = strData(29)
            .mstrchkNm6 = strData(30)

            ' A radio group has one choice, so the first item in order whose flag is 2 wins and
            ' later 2s are ignored. If no flag is 2, no _Chk flag is set here.
            If CInt(strData(7)) = 2 Then
                .mblnchkNm1_Chk = True
            ElseIf CInt(strData(11)) = 2 Then
                .mblnchkNm2_Chk = True
            ElseIf CInt(strData(15)) = 2 Then
                .mblnchkNm3_Chk = True
            ElseIf CInt(strData(19)) = 2 Then
                .mblnchkNm4_Chk = True
            ElseIf CInt(strData(23)) = 2 Then
                .mblnchkNm5_Chk = True
            ElseIf CInt(strData(27)) = 2 Then
                .mblnchkNm6_Chk = True
            End If

        End With
    End Sub
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ''
        With gudt項目Data(intI)
            ' Fields 1 to 18 map in order, and field 0 (the usage word) is skipped. Numeric fields
            ' convert implicitly, so 0220 becomes 220 and 0001 becomes 1.
            .mstrName = strData(1)
            .mintFlag = strData(2)
            .mintKey = strData(3)
            .mintPosX = strData(4)
            .mintPosY = strData(5)
            .mintIndex = strData(6)
            .mintTabStop = strData(7)
            .mintHome = strData(8)
            .mintOrder = strData(9)
            .mintNoteFlag = strData(10)
            .mstrNoteContents = strData(11)
            .mintToTxtFlag = strData(12)
            .mlngInitFrom = strData(13)
            .mlngInitTo = strData(14)
            .mintNnsMaxByte = strData(15)
            .mintCopyFlag = strData(16)
            .mstrMemo1 = strData(17)
            .mstrMemo2 = strData(18)
        End With



    End Sub

    ''
    '' プリント・明細内容対応
    ''
    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)
        Dim intTag As Integer

        ' The control number is taken but nothing is done with it, so text entry needs no handling
        ' on this report.
        intTag = e
        Exit Sub

    End Sub


    Public Sub gFrmプリント範囲_ShownGo()

        ' Refreshes the header title each time the dialog is shown and puts the cursor in the
        ' store From box.
        With gFrmプリント範囲
            '
            '   プリント範囲内での項目設定
            '
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_Disp()

            .txt店舗From.Focus()

        End With

    End Sub

    Public Sub gFrmプリント範囲_Disp_New_Go()

        With gFrmプリント範囲

            ' Store boxes are set up only on a terminal that handles all stores (gintIni処理店舗 =
            ' 99999). gintSyoiTenpo picks the mode. 0 disables both boxes and hides their lists. 1
            ' fixes both to this store and disables them. 2 allows a full From-To range. 3 fixes
            ' From to this store but keeps it editable and hides the To side. Other values leave
            ' the boxes as they are. On a single-store terminal only the date box gets focus.
            If gintIni処理店舗 = 99999 Then
                Select Case gintSyoiTenpo
                    Case 0
                        .txt店舗From.Enabled = False
                        .txt店舗To.Enabled = False

                        .cbo店舗From.Visible = False
                        .cbo店舗To.Visible = False
                    Case 1
                        .txt店舗From.Text = Format(gintIni店舗, "0")
                        .txt店舗To.Text = Format(gintIni店舗, "0")
                        .txt店舗From.Enabled = False
                        .txt店舗To.Enabled = False

                        .cbo店舗From.Visible = False
                        .cbo店舗To.Visible = False
                    Case 2
                        .txt店舗From.Enabled = True
                        .txt店舗To.Enabled = True

                        .cbo店舗From.Visible = True
                        .cbo店舗To.Visible = True

                        .txt店舗From.SelectAll()
                    Case 3
                        .txt店舗From.Text = Format(gintIni店舗, "0")
                        .txt店舗To.Text = Format(gintIni店舗, "0")
                        .txt店舗From.Enabled = True

                        .cbo店舗From.Visible = True

                        .lbl店舗から.Visible = False
                        .lbl店舗NmTo.Visible = False

                        .txt店舗To.Visible = False
                        .cbo店舗To.Visible = False

                        .txt店舗From.SelectAll()

                End Select

                ' Runs the closing-day logic once, so the date boxes match the initial closing-day
                ' value. Focus then goes to store From when the store item is enabled, and to the
                ' year-month box otherwise.
                Call Sub締日処理()

                If .gudt項目Data(C_店舗).mintFlag = INT_PARA_1 Then
                    .txt店舗From.Focus()
                Else
                    .txt年月日From.Focus()
                End If
            Else
                .txt日付From.Focus()
            End If

        End With


    End Sub

    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)
        Dim intTag As Integer

        With gFrmプリント範囲
            ' Only records the control number. No text change needs handling on this report.
            intTag = e

        End With

    End Sub

    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)

        ' Returns at once when the dialog reference has been set to Nothing, as FormClosed does.
        If gFrmプリント範囲 Is Nothing Then
            Exit Sub

        End If

        With gFrmプリント範囲
            '前のコントロールへ戻る場合は、チェックしない

            If .mblnChk_Cancel = True Then

            Else
                ' Leaving the year-month From box or the closing-day From box recalculates the
                ' date boxes, because both feed Sub締日処理. The cancel flag is cleared afterwards
                ' whether or not the check ran.
                Select Case e
                    Case C_年月F, C_レポートF
                        Call Sub締日処理()

                End Select


            End If

            .mblnChk_Cancel = False

        End With

    End Sub

    ''' <summary>
    ''' Turns the closing-day box into a date range. A value of 0 uses the date boxes as typed and
    ''' shows both From and To. Values 1 to 27 set To to that day of the chosen month. Anything
    ''' above 27 becomes 99, and To comes from gobj日付管理. In both non-zero cases the From box is
    ''' hidden.
    ''' </summary>
    Private Sub Sub締日処理()
        Dim intNen As Integer
        Dim intKEI As Integer
        Dim intDate As Integer


        ' The year-month text yyyy/mm is read as the number yyyymm by dropping the slash. Val
        ' turns a blank or non-numeric closing-day box into 0, which selects the typed-range mode.
        With gFrmプリント範囲
            '=== 20170412 ===
            intNen = CInt(Val(Replace(.txt年月From.Text, "/", "")))
            '=== 20170412 ===

            intKEI = Val(.txtレポートFrom.Text)
            intDate = 0
            If intKEI = 0 Then
                .txt日付From.Visible = True
                .cbo日付From.Visible = True
                .txt日付To.Visible = True
            Else
                .txt日付From.Visible = False
                .cbo日付From.Visible = False
                .txt日付To.Visible = True

                ' Closing days 1 to 27 are used as given. A month value yyyymm
                ' with day 20 gives yyyymm20, shown as yyyy/mm/20.
                If intKEI <= 27 Then
                    intDate = (intNen * 100 + intKEI)
                    .txt日付To.Text = Format(intDate, "0000/00/00")
                Else
                    ' A day above 27 is written back as 99. gobj日付管理 gets the fiscal start,
                    ' closing day 99, the week start and start and end dates both set to the first
                    ' of the month (yyyymm01). Its mintEnd月日付 result becomes the To date.
                    .txtレポートFrom.Text = "99"
                    intKEI = 99
                    '=== 20170421 ===
                    intDate = intNen * 100 + 1
                    '=== 20170421 ===

                    With gobj日付管理
                        .mint期首 = gint期首
                        .mint締日 = intKEI
                        .mint週開始 = gintIni週開始曜日

                        .mintStartDate = intDate
                        .mintEndDate = intDate

                        .Fnc日付範囲取得()
                        .Fnc年月範囲取得()

                        gFrmプリント範囲.txt日付To.Text = Format(.mintEnd月日付, "0000/00/00")
                    End With

                End If
            End If

        End With

    End Sub

    ''
    '' プリント・明細内容対応
    ''
    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)

        ' No choice in radio group 1 changes the dialog. The selection is read later by
        ' SubRBox_CBox_Set and by Sub問合せ実行処理 for the output order.
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select

    End Sub

    ''
    '' プリント・明細内容対応
    ''
    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)

        ' No choice in radio group 2 changes the dialog. Sub問合せ実行処理 reads rbn2_1 later to decide
        ' whether idle suppliers are dropped.
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select

    End Sub

    ''
    '' プリント・明細内容対応
    ''
    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)

        ' No choice in radio group 3 changes the dialog. Its selection reaches gintRbn3_type
        ' through SubRBox_CBox_Set and decides the name shown on line rows.
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select

    End Sub

    ''
    '' プリント・明細内容対応
    ''
    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)

        ' No box in check group 1 changes the dialog. Fnc実行条件チェック reads chk1_1 and chk1_2 later as
        ' the per-store and all-store output switches.
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select

    End Sub

    ''
    '' プリント・明細内容対応
    ''
    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)

        With gFrmプリント範囲
            Select Case e

                Case 1
                    ' Ticking the first box of check group 2 shows radio group 3, and unticking it
                    ' hides the group, but only when radio group 3 is enabled in the definition.
                    ' gblnItem is copied from the same box and decides whether line rows are
                    ' queried, and those rows are where radio 3's name choice applies.
                    If gudtラジオボックス項目Data(C_ラジオ3).mintFlag = INT_PARA_1 Then
                        If .chk2_1.Checked = True Then
                            .gbox_rbn_3.Visible = True
                        Else
                            .gbox_rbn_3.Visible = False
                        End If
                    End If
                Case 2
                Case 3
                Case 4
                Case 5
            End Select

        End With

    End Sub

    ''
    '' プリント・明細内容対応
    ''
    Public Sub gFrmプリント範囲_Got(ByVal e As Integer)
        Dim intTag As Integer

        'Got重複対応
        If mintBakGot_e <> e Then
            ' Acts only when the control number differs from the last one, so a repeated focus
            ' event for the same control is skipped.
            mintBakGot_e = e

            With gFrmプリント範囲
                intTag = e

            End With

        End If

    End Sub

    ''
    ''ＣＳＶ書出処理
    ''
    ''【機能説明】
    ''
    ''【注意】
    ''
    Private Sub subＣＳＶ書出処理()
        Dim strCSV_Write_Name As String
        Dim intCSV_Write_Status As Integer

        ' Shows message 26 first. pfcCSV_Write_Main then asks for a file using the title, folder,
        ' name and filter set here and returns a status. Status 0 continues to the write, and 1, 2
        ' and any other value each show their own message and return.
        With gobjCommDB
            If .FncGET_MSG(26, 26) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With

        gFrmプリント範囲.CntFP.cntsubFP_Disp(C_F印刷)

        ' Full-width and ASCII spaces are removed from the title for both the dialog title and the
        ' file name. The file is named after the title and program id, joined by an underscore,
        ' with a .csv extension.
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"
        ' When this setting is 1, the dialog starts in the folder used last time. After a complete
        ' write, the chosen folder goes back into gstrIniCSV_WRITE_PATHLast, which FormClosed
        ' saves.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

        gobjCommDB.pfcCSV_Write_Main()
        strCSV_Write_Name = gobjCommDB.mstrCSV_Write_File_Name
        intCSV_Write_Status = gobjCommDB.mintCSV_Write_Status


        ' The head line, the column titles and every data row are written in that order. A failure
        ' at any stage stops the rest. Only full success shows message 27 and remembers the
        ' folder.
        Select Case intCSV_Write_Status
            '   0:ＯＫ
            Case 0
                '
                If fncCSV_Write_Head() = True Then
                    If fncCSV_Write_Item() = True Then
                        With gobjCommDB
                            If .FncGET_MSG(27, 27) = True Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End If
                        End With
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(C_F印刷)
                        gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                    Else

                    End If
                Else
                End If
            Case 1
                With gobjCommDB
                    If .FncGET_MSG(21, 21) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(C_F印刷)
                End With

                Exit Sub
            Case 2
                With gobjCommDB
                    If .FncGET_MSG(23, 23) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(C_F印刷)
                End With

                Exit Sub
            Case Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(C_F印刷)
                End With
                Exit Sub
        End Select

        Exit Sub

    End Sub

    Private Function fncCSV_Write_Head() As Boolean
        Dim strHead As String

        ' The first line is the space-free title with the program id in brackets. This is the only
        ' write that passes False as the second argument; every later line passes True.
        strHead = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strHead) = True Then
            If fncCSV_Write_Title() = True Then
                Return True
            Else
                Return False
            End If
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then MsgBox(.mstrMsg_1, MsgBoxStyle.OkOnly)
            End With
            Return False
        End If

    End Function

    Private Function fncCSV_Write_Title() As Boolean
        Dim strData As String

        ' The fifth column has no heading, and data rows put the row kind there (前残, 明細 or 伝票計).
        ' In slip-total rows the following fields line up with these headings: date, slip,
        ' division, division name, an empty MEISAI, purchase, returns and discounts, tax, other,
        ' payment, running balance and memo.
        strData = "店舗,店舗名称,仕入先,仕入先名称,,"
        strData = strData & "処理日付,伝票番号,区分,区分名,MEISAI,"
        strData = strData & "仕入金額,返品・値引,税金,その他,支払金額,買掛残,備考"

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) = True Then
            Return True
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then MsgBox(.mstrMsg_1, MsgBoxStyle.OkOnly)
            End With
            Return False
        End If

    End Function

    Private Function fncCSV_Write_Item() As Boolean
        Dim intColumnCnt As Integer
        Dim dcmZanKin As Decimal

        Dim strData As String

        Dim intRecCnt As Integer

        intColumnCnt = gdtbMain.Columns.Count

        intRecCnt = 0
        dcmZanKin = 0
        ' The progress bar runs from 0 to the number of rows in gdtbMain and advances once per row
        ' written.
        gFrmプリント範囲.CntFP.mcntFPintPbar(INT_PARA_0) = gdtbMain.Rows.Count
        gFrmプリント範囲.CntFP.mcntFPintPbar(INT_PARA_1) = intRecCnt

        ' Rows must be in the order Sub問合せ実行処理 leaves them, because dcmZanKin is a running balance
        ' carried from row to row. An opening row resets it to its ZAN, and each slip-total row
        ' adds SIIRE + TAX + HENPIN - HARAI, while line rows leave it alone. For example, opening
        ' 1000 and a slip with SIIRE 500, TAX 50, HENPIN 0 and HARAI 300 print 1250. SONOTA is
        ' printed but not added, and HENPIN is added with its stored sign.
        For Each objROW As DataRow In gdtbMain.Rows
            intRecCnt = intRecCnt + 1
            gFrmプリント範囲.CntFP.mcntFPintPbar(INT_PARA_1) = intRecCnt
            gFrmプリント範囲.CntFP.cntsubFP_Disp(C_F即印刷)

            '
            '検索された行数分ループを行う
            strData = ""


            ' Store 99999 is the all-store total row. It is written with an empty store code and
            ' 店舗合計 in place of the store name.
            If CInt(objROW("TENPO")) = 99999 Then
                strData += ","
                strData += "店舗合計,"
            Else
                strData = strData & objROW("TENPO").ToString & ","
                strData = strData & gFnc店舗名称取得(CInt(objROW("TENPO"))) & ","
            End If
            strData = strData & objROW("SIIRECD").ToString & ","
            strData = strData & gFnc仕入先名称取得(CInt(objROW("SIIRECD"))) & ","

            Select Case CInt(objROW("TYPE"))
                Case 0
                    dcmZanKin = 0
                    strData += "前残,"
                    strData += ","
                    strData += ","
                    strData += ","
                    strData += ","
                    strData += ","
                    strData += ","
                    strData += ","
                    strData += ","
                    strData += ","
                    strData += ","
                    strData = strData & objROW("ZAN").ToString & ","
                    strData += ","
                    dcmZanKin = CDec(objROW("ZAN"))
                Case 1
                    ' Type 1 rows exist only when gblnItem was True for the query, because only
                    ' then are lines fetched. A zero purchase or return amount is left blank
                    ' rather than printed as 0.
                    If gblnItem = True Then
                        strData += "明細,"
                        strData += ","
                        strData += ","
                        strData += ","
                        strData += ","
                        strData = strData & objROW("JANNM").ToString & ","
                        If CDec(objROW("SIIRE")) <> 0 Then
                            strData = strData & objROW("SIIRE").ToString & ","
                        Else
                            strData += ","
                        End If
                        If CDec(objROW("HENPIN")) <> 0 Then
                            strData = strData & objROW("HENPIN").ToString & ","
                        Else
                            strData += ","
                        End If
                        strData += ","
                        strData += ","
                        strData += ","
                        strData += ","
                        strData += ","
                        strData += ","

                    End If
                Case 2
                    strData += "伝票計,"
                    strData = strData & objROW("SDATE").ToString & ","
                    strData = strData & objROW("DENP").ToString & ","
                    strData = strData & objROW("KUBN").ToString & ","
                    strData = strData & objROW("KUBNNM").ToString & ","
                    strData += ","
                    strData = strData & objROW("SIIRE").ToString & ","
                    strData = strData & objROW("HENPIN").ToString & ","
                    strData = strData & objROW("TAX").ToString & ","
                    strData = strData & objROW("SONOTA").ToString & ","
                    strData = strData & objROW("HARAI").ToString & ","
                    dcmZanKin = dcmZanKin + CDec(objROW("SIIRE")) + CDec(objROW("TAX")) + CDec(objROW("HENPIN")) - CDec(objROW("HARAI"))
                    strData = strData & CStr(dcmZanKin) & ","
                    strData = strData & objROW("MEMO").ToString & ","
            End Select

            ' Each row is written as soon as it is built. A failed write shows message 20 and
            ' returns False, and rows already written are not removed.
            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) = True Then
            Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then MsgBox(.mstrMsg_1, MsgBoxStyle.OkOnly)
                End With
                Return False
            End If
        Next

        Return True

    End Function

    Private Sub subMainDataTable_Set()

        ' The key has seven columns: store, supplier, date, slip, row type, sequence and line.
        ' Opening rows use 0 for everything after the supplier, so each store and supplier has at
        ' most one. Slip totals use type 2 and lines type 1, which keeps a total and a line with
        ' otherwise equal keys apart.
        Dim Columns(6) As DataColumn

        ' Clearing removes only rows. The columns and key added below stay, so this routine must
        ' run only once on the table.
        gdtbMain.Clear()

        Columns(0) = gdtbMain.Columns.Add("TENPO", GetType(Int32))
        gdtbMain.Columns("TENPO").DefaultValue = 0

        Columns(1) = gdtbMain.Columns.Add("SIIRECD", GetType(Int32))
        gdtbMain.Columns("SIIRECD").DefaultValue = 0

        Columns(2) = gdtbMain.Columns.Add("SDATE", GetType(Int32))
        gdtbMain.Columns("SDATE").DefaultValue = 0

        Columns(3) = gdtbMain.Columns.Add("DENP", GetType(Int32))
        gdtbMain.Columns("DENP").DefaultValue = 0                'GDENP

        Columns(4) = gdtbMain.Columns.Add("TYPE", GetType(Int32))
        gdtbMain.Columns("TYPE").DefaultValue = 0 '0:前残　1:明細　2：伝票合計

        Columns(5) = gdtbMain.Columns.Add("SEQ", GetType(Int32))
        gdtbMain.Columns("SEQ").DefaultValue = 0

        Columns(6) = gdtbMain.Columns.Add("LINE", GetType(Int64))
        gdtbMain.Columns("LINE").DefaultValue = 0

        gdtbMain.PrimaryKey = Columns
        '
        gdtbMain.Columns.Add("KUBN", GetType(Int64))
        gdtbMain.Columns("KUBN").DefaultValue = 0
        gdtbMain.Columns.Add("KUBNNM", GetType(String))
        gdtbMain.Columns("KUBNNM").DefaultValue = ""
        gdtbMain.Columns.Add("JAN", GetType(Int64))
        gdtbMain.Columns("JAN").DefaultValue = 0
        gdtbMain.Columns.Add("JANNM", GetType(String))
        gdtbMain.Columns("JANNM").DefaultValue = ""
        gdtbMain.Columns.Add("KOSU", GetType(Int64))
        gdtbMain.Columns("KOSU").DefaultValue = 0
        ' Money columns are Int64. Decimal sums added in the update routines are stored as whole
        ' numbers.
        gdtbMain.Columns.Add("SIIRE", GetType(Int64))
        gdtbMain.Columns("SIIRE").DefaultValue = 0
        gdtbMain.Columns.Add("HENPIN", GetType(Int64))
        gdtbMain.Columns("HENPIN").DefaultValue = 0
        gdtbMain.Columns.Add("TAX", GetType(Int64))
        gdtbMain.Columns("TAX").DefaultValue = 0
        gdtbMain.Columns.Add("SONOTA", GetType(Int64))
        gdtbMain.Columns("SONOTA").DefaultValue = 0
        gdtbMain.Columns.Add("HARAI", GetType(Int64))
        gdtbMain.Columns("HARAI").DefaultValue = 0
        gdtbMain.Columns.Add("ZAN", GetType(Int64))
        gdtbMain.Columns("ZAN").DefaultValue = 0
        gdtbMain.Columns.Add("MEMO", GetType(String))
        gdtbMain.Columns("MEMO").DefaultValue = ""
        gdtbMain.Columns.Add("SIIRENM", GetType(String))
        gdtbMain.Columns("SIIRENM").DefaultValue = ""

        ' REC_MARK stays empty except on line rows that get a tax-master entry in
        ' subMain_Insert_伝票明細.
        gdtbMain.Columns.Add("REC_MARK", GetType(String)).DefaultValue = String.Empty

    End Sub

    Private Function CreateTaxDataTable() As DataTable
        Dim NewTable As New DataTable

        ' Tax breakdown table, created again for each query. Its key adds TAXRATE to store,
        ' supplier, date, slip and sequence, so one slip's amounts split into one row per rate.
        ' Sub税率別データ_Set also adds rows under supplier 9999999 as a per-store total over all
        ' suppliers.
        Dim colTENPO As DataColumn = NewTable.Columns.Add("TENPO", GetType(Int32))
        Dim colSIIRE As DataColumn = NewTable.Columns.Add("SIIRECD", GetType(Int32))
        Dim colDate As DataColumn = NewTable.Columns.Add("SDATE", GetType(Int32))
        Dim colDENP As DataColumn = NewTable.Columns.Add("DENP", GetType(Int32))
        Dim colSEQ As DataColumn = NewTable.Columns.Add("SEQ", GetType(Int32))
        Dim colTAX As DataColumn = NewTable.Columns.Add("TAXRATE", GetType(Int32))
        NewTable.PrimaryKey = {colTENPO, colSIIRE, colDate, colDENP, colSEQ, colTAX}

        NewTable.Columns.Add("SIIRE", GetType(Decimal)).DefaultValue = 0
        NewTable.Columns.Add("HENPIN", GetType(Decimal)).DefaultValue = 0
        NewTable.Columns.Add("TAX", GetType(Decimal)).DefaultValue = 0
        NewTable.Columns.Add("GENKIN", GetType(Decimal)).DefaultValue = 0
        NewTable.Columns.Add("OUTDKEI", GetType(Decimal)).DefaultValue = 0

        Return NewTable
    End Function

    Private Sub Sub前残データ_Set(ByVal dROW As DataRow)

        Dim intTenpo As Integer
        Dim col_key_value(6) As Object

        ' An opening balance goes to up to two rows. It goes to the store's own row when per-store
        ' output (chk1_1) is on, and to the store-99999 row when the all-store total (chk1_2) is
        ' on. Both add the same TOT1_KURI, so the 99999 row sums every store's carry-over for that
        ' supplier.
        intTenpo = dROW("GTENPO")
        If gblnTenpo_Item = True Then
            col_key_value(0) = intTenpo
            col_key_value(1) = CInt(dROW("GSIIRE"))
            col_key_value(2) = 0
            col_key_value(3) = 0
            col_key_value(4) = 0
            col_key_value(5) = 0
            col_key_value(6) = 0

            '検索されたROWの取得を行う
            Dim findRow As DataRow
            ' Find on the full key decides between insert and update. Several query rows for the
            ' same store and supplier therefore add into one row instead of raising a
            ' duplicate-key error.
            findRow = gdtbMain.Rows.Find(col_key_value)
            If findRow Is Nothing Then
                Call subMain_Insert_前残(dROW, intTenpo)
            Else
                Call subMain_Update_前残(findRow, dROW)
            End If
        End If

        If gblnTenpo_All = True Then
            col_key_value(0) = 99999
            col_key_value(1) = CInt(dROW("GSIIRE"))
            col_key_value(2) = 0
            col_key_value(3) = 0
            col_key_value(4) = 0
            col_key_value(5) = 0
            col_key_value(6) = 0

            '検索されたROWの取得を行う
            Dim findRow As DataRow
            findRow = gdtbMain.Rows.Find(col_key_value)
            If findRow Is Nothing Then
                Call subMain_Insert_前残(dROW, 99999)
            Else
                Call subMain_Update_前残(findRow, dROW)
            End If

        End If

    End Sub

    Private Sub subMain_Insert_前残(ByVal Row As DataRow, ByVal intTenpo As Integer)
        Dim NewRow As DataRow
        NewRow = gdtbMain.NewRow
        NewRow("TENPO") = intTenpo
        NewRow("SIIRECD") = CInt(Row("GSIIRE"))

        Dim blnFlag As Boolean = False
        With NewRow
            Dim strSIIRENM As String
            ' The supplier name comes from gSiire_Item, which sub対象仕入先条件取得 fills, and only falls
            ' back to a master read when the supplier is not listed there. gintNameGet 0 picks the
            ' name and any other value the kana. A failed read leaves the name empty. The other
            ' insert routines repeat the same lookup.
            Dim intSiireCd As Integer = CInt(Row("GSIIRE"))
            strSIIRENM = String.Empty

            For Each uSIIRE As Siiredata In gSiire_Item
                If intSiireCd = uSIIRE.intSiire Then
                    If gintNameGet = 0 Then
                        strSIIRENM = uSIIRE.strNM
                    Else
                        strSIIRENM = uSIIRE.strKANA
                    End If

                    blnFlag = True
                    Exit For
                End If
            Next uSIIRE
            .Item("SIIRENM") = strSIIRENM

            If blnFlag = False Then
                With gobjSiire
                    .sub_Clear_All()
                    '仕入先マスター（ＷＨＥＲＥ条件）
                    .mudtSIIRE(0).mintKAISYA = gintIni会社
                    .mudtSIIRE(0).mintCD = CInt(Row("GSIIRE"))          '仕入先コード
                    ' 仕入先ﾏｽﾀﾃﾞｰﾀ読込み()
                    If .fnc仕入先_get() = True Then
                        If gintNameGet = 0 Then
                            NewRow("SIIRENM") = .mudtSIIRE(0).mstrNM   '仕入先名称
                        Else
                            NewRow("SIIRENM") = .mudtSIIRE(0).mstrKANA   '仕入先名称
                        End If
                    Else
                        NewRow("SIIRENM") = ""
                    End If
                End With
            End If
        End With


        ' The balance is added before the row joins the table, starting from ZAN's default of 0.
        Call subMain_Update_前残(NewRow, Row)
        gdtbMain.Rows.Add(NewRow)
    End Sub

    Private Sub subMain_Update_前残(ByVal rowFind As DataRow, ByVal ROW As DataRow)

        ' Carry-over amounts add up, so a row that already exists, such as the 99999 total, sums
        ' every matching query row.
        rowFind("ZAN") = CDec(rowFind("ZAN")) + CDec(ROW("TOT1_KURI"))

    End Sub

    Private Sub Sub伝票合計データ_Set(ByVal dROW As DataRow)

        Dim intTenpo As Integer
        Dim col_key_value(6) As Object

        intTenpo = dROW("GTENPO")
        If gblnTenpo_Item = True Then
            ' An opening row is created first when it is missing, so every group with slips also
            ' has a type-0 row. The CSV writer resets its running balance on that row.
            Sub前残行のチェック(intTenpo, dROW("GSIIRE"))

            col_key_value(0) = intTenpo
            col_key_value(1) = CInt(dROW("GSIIRE"))
            col_key_value(2) = CInt(dROW("GDATE"))
            col_key_value(3) = CInt(dROW("GDENP"))
            col_key_value(4) = 2 '0:前残　1:明細　2：伝票計
            col_key_value(5) = CInt(dROW("GSEQ"))
            col_key_value(6) = CInt(dROW("GGYO"))

            '検索されたROWの取得を行う
            Dim findRow As DataRow
            findRow = gdtbMain.Rows.Find(col_key_value)
            If findRow Is Nothing Then
                Call subMain_Insert_伝票合計(dROW, intTenpo)
            Else
                Call subMain_Update_伝票合計(findRow, dROW)
            End If
        End If

        If gblnTenpo_All = True Then
            Sub前残行のチェック(99999, CInt(dROW("GSIIRE")))

            col_key_value(0) = 99999
            col_key_value(1) = CInt(dROW("GSIIRE"))
            col_key_value(2) = CInt(dROW("GDATE"))
            col_key_value(3) = CInt(dROW("GDENP"))
            col_key_value(4) = 2 '0:前残　1:明細　2：伝票計
            col_key_value(5) = CInt(dROW("GSEQ"))
            col_key_value(6) = CInt(dROW("GGYO"))

            '検索されたROWの取得を行う
            Dim findRow As DataRow
            findRow = gdtbMain.Rows.Find(col_key_value)
            If findRow Is Nothing Then
                Call subMain_Insert_伝票合計(dROW, 99999)
            Else
                Call subMain_Update_伝票合計(findRow, dROW)
            End If
        End If

    End Sub

    Private Sub subMain_Insert_伝票合計(ByVal Row As DataRow, ByVal intTenpo As Integer)
        Dim NewRow As DataRow
        NewRow = gdtbMain.NewRow
        NewRow("TENPO") = intTenpo
        NewRow("SIIRECD") = CInt(Row("GSIIRE"))
        NewRow("SDATE") = CInt(Row("GDATE"))
        NewRow("DENP") = CInt(Row("GDENP"))
        NewRow("TYPE") = 2 '0:前残　1:明細　2：伝票合計
        NewRow("SEQ") = CInt(Row("GSEQ"))
        NewRow("LINE") = CInt(Row("GGYO"))
        NewRow("KUBN") = CInt(Row("GKUBN"))
        ' Division codes are turned into names once, when the row is created. Later updates to the
        ' same slip keep the first name.
        NewRow("KUBNNM") = Fnc区分名称(CInt(Row("GKUBN")))

        Dim blnFlag As Boolean = False
        With NewRow
            Dim strSIIRENM As String
            Dim intSiireCd As Integer = CInt(Row("GSIIRE"))
            strSIIRENM = String.Empty

            For Each uSIIRE As Siiredata In gSiire_Item
                If intSiireCd = uSIIRE.intSiire Then
                    If gintNameGet = 0 Then
                        strSIIRENM = uSIIRE.strNM
                    Else
                        strSIIRENM = uSIIRE.strKANA
                    End If
                    blnFlag = True
                    Exit For
                End If
            Next uSIIRE
            .Item("SIIRENM") = strSIIRENM

            If blnFlag = False Then
                With gobjSiire
                    .sub_Clear_All()
                    '仕入先マスター（ＷＨＥＲＥ条件）
                    .mudtSIIRE(0).mintKAISYA = gintIni会社
                    .mudtSIIRE(0).mintCD = CInt(Row("GSIIRE"))          '仕入先コード
                    ' 仕入先ﾏｽﾀﾃﾞｰﾀ読込み()
                    If .fnc仕入先_get() = True Then
                        If gintNameGet = 0 Then
                            NewRow("SIIRENM") = .mudtSIIRE(0).mstrNM   '仕入先名称
                        Else
                            NewRow("SIIRENM") = .mudtSIIRE(0).mstrKANA   '仕入先名称
                        End If
                    Else
                        NewRow("SIIRENM") = ""
                    End If
                End With
            End If
        End With


        ' Amounts start from the column defaults of 0 and are added before the row joins the
        ' table.
        Call subMain_Update_伝票合計(NewRow, Row)
        gdtbMain.Rows.Add(NewRow)
    End Sub

    Private Sub subMain_Update_伝票合計(ByVal rowFind As DataRow, ByVal ROW As DataRow)

        ' Amounts from each matching query row are added. MEMO is replaced instead, so the last
        ' row read for the slip decides the memo.
        rowFind("SIIRE") = CDec(rowFind("SIIRE")) + CDec(ROW("KA_MEISAI_SIIRE"))
        rowFind("HENPIN") = CDec(rowFind("HENPIN")) + CDec(ROW("KA_MEISAI_HENPIN"))
        rowFind("TAX") = CDec(rowFind("TAX")) + CDec(ROW("KA_MEISAI_TAX"))
        rowFind("SONOTA") = CDec(rowFind("SONOTA")) + CDec(ROW("KA_MEISAI_SONOTA"))
        rowFind("HARAI") = CDec(rowFind("HARAI")) + CDec(ROW("KA_MEISAI_HARAI"))
        rowFind("MEMO") = CStr(ROW("KA_MEISAI_BIKOU"))


    End Sub

    Private Sub Sub伝票明細データ_Set(ByVal dROW As DataRow)

        Dim intTenpo As Integer
        Dim col_key_value(6) As Object

        intTenpo = dROW("GTENPO")
        If gblnTenpo_Item = True Then
            Sub前残行のチェック(intTenpo, dROW("GSIIRE"))

            col_key_value(0) = intTenpo
            col_key_value(1) = CInt(dROW("GSIIRE"))
            col_key_value(2) = CInt(dROW("GDATE"))
            col_key_value(3) = CInt(dROW("GDENP"))
            ' Type 1 in the key keeps a line row apart from the slip-total row that shares its
            ' store, supplier, date, slip, sequence and line.
            col_key_value(4) = 1 '0:前残　1:明細　2：伝票計
            col_key_value(5) = CInt(dROW("GSEQ"))
            col_key_value(6) = CInt(dROW("GGYO"))

            '検索されたROWの取得を行う
            Dim findRow As DataRow
            findRow = gdtbMain.Rows.Find(col_key_value)
            If findRow Is Nothing Then
                Call subMain_Insert_伝票明細(dROW, intTenpo)
            Else
                Call subMain_Update_伝票明細(findRow, dROW)
            End If
        End If

        If gblnTenpo_All = True Then
            Sub前残行のチェック(99999, CInt(dROW("GSIIRE")))

            col_key_value(0) = 99999
            col_key_value(1) = CInt(dROW("GSIIRE"))
            col_key_value(2) = CInt(dROW("GDATE"))
            col_key_value(3) = CInt(dROW("GDENP"))
            col_key_value(4) = 1 '0:前残　1:明細　2：伝票計
            col_key_value(5) = CInt(dROW("GSEQ"))
            col_key_value(6) = CInt(dROW("GGYO"))

            '検索されたROWの取得を行う
            Dim findRow As DataRow
            findRow = gdtbMain.Rows.Find(col_key_value)
            If findRow Is Nothing Then
                Call subMain_Insert_伝票明細(dROW, 99999)
            Else
                Call subMain_Update_伝票明細(findRow, dROW)
            End If
        End If

    End Sub

    Private Sub subMain_Insert_伝票明細(ByVal Row As DataRow, ByVal intTenpo As Integer)

        Dim NewRow As DataRow
        Dim blnFlag As Boolean

        Dim intTenpoIn As Integer
        Dim lngJan As Long
        Dim intBumonCode As Integer
        intTenpoIn = CInt(Row("GTENPO"))
        lngJan = CLng(Row("KA_SITZM_JAN"))
        intBumonCode = CInt(Row("KA_SITZM_BUMON"))

        NewRow = gdtbMain.NewRow
        NewRow("TENPO") = intTenpo
        NewRow("SIIRECD") = CInt(Row("GSIIRE"))
        NewRow("SDATE") = CInt(Row("GDATE"))
        NewRow("DENP") = CInt(Row("GDENP"))
        NewRow("TYPE") = 1 '0:前残　1:明細　2：伝票計
        NewRow("SEQ") = CInt(Row("GSEQ"))
        NewRow("LINE") = CInt(Row("GGYO"))
        NewRow("KUBN") = 0
        NewRow("KUBNNM") = ""


        ' A line with a product code shows the product name. The exception is when radio group 3
        ' is enabled and its second option is chosen, which shows the department name. A line with
        ' product code 0 stores the department code in JAN and always shows the department name.
        If lngJan <> 0 Then
            NewRow("JAN") = lngJan
            If gudtラジオボックス項目Data(C_ラジオ3).mintFlag = INT_PARA_0 Then
                NewRow("JANNM") = Row("SYOHNNM")
            Else
                Select Case gintRbn3_type
                    Case 2
                        NewRow("JANNM") = Row("BUMONNM")
                    Case Else
                        NewRow("JANNM") = Row("SYOHNNM")
                End Select
            End If

        Else
            NewRow("JAN") = intBumonCode
            NewRow("JANNM") = Row("BUMONNM")
        End If

        ' All amounts start at 0 so that the update call below adds the first query row exactly
        ' once.
        NewRow("KOSU") = 0
        NewRow("SIIRE") = 0
        NewRow("HENPIN") = 0
        NewRow("TAX") = 0
        NewRow("SONOTA") = 0
        NewRow("HARAI") = 0
        NewRow("ZAN") = 0
        NewRow("MEMO") = ""

        blnFlag = False
        With NewRow
            Dim strSIIRENM As String
            Dim intSiireCd As Integer = CInt(Row("GSIIRE"))
            strSIIRENM = String.Empty

            For Each uSIIRE As Siiredata In gSiire_Item
                If intSiireCd = uSIIRE.intSiire Then
                    If gintNameGet = 0 Then
                        strSIIRENM = uSIIRE.strNM
                    Else
                        strSIIRENM = uSIIRE.strKANA
                    End If
                    blnFlag = True
                    Exit For
                End If
            Next uSIIRE
            .Item("SIIRENM") = strSIIRENM

            If blnFlag = False Then
                With gobjSiire
                    .sub_Clear_All()
                    '仕入先マスター（ＷＨＥＲＥ条件）
                    .mudtSIIRE(0).mintKAISYA = gintIni会社
                    .mudtSIIRE(0).mintCD = CInt(Row("GSIIRE"))          '仕入先コード
                    ' 仕入先ﾏｽﾀﾃﾞｰﾀ読込み()
                    If .fnc仕入先_get() = True Then
                        If gintNameGet = 0 Then
                            NewRow("SIIRENM") = .mudtSIIRE(0).mstrNM   '仕入先名称
                        Else
                            NewRow("SIIRENM") = .mudtSIIRE(0).mstrKANA   '仕入先名称
                        End If
                    Else
                        NewRow("SIIRENM") = ""
                    End If
                End With
            End If
        End With

        ' When multiple rates are on and a chosen supplier has tax division 1, the line's tax
        ' number (0 is read as 1) and slip date select a tax-master entry, and its REC_MARK is
        ' stored. If no entry is found, REC_MARK keeps its default.
        Dim targetDate As Integer, multipleTaxMFNum As Integer
        Dim taxInfo As clsTAXMF.TaxInfo
        '複数税率マスター対応
        If gintMultipleTax = 1 AndAlso gblnHasTaxKubn1 = True Then
            targetDate = CInt(Row("GDATE"))
            multipleTaxMFNum = CInt(Row("KA_SITZM_TAXNO_D"))
            If multipleTaxMFNum = 0 Then multipleTaxMFNum = 1
            taxInfo = gobjTaxMF.GetTaxInfo(multipleTaxMFNum, targetDate)

            If taxInfo IsNot Nothing Then
                NewRow("REC_MARK") = taxInfo.REC_MARK
            End If
        End If

        Call subMain_Update_伝票明細(NewRow, Row)
        gdtbMain.Rows.Add(NewRow)
    End Sub

    Private Sub subMain_Update_伝票明細(ByVal rowFind As DataRow, ByVal ROW As DataRow)

        ' Quantity, purchase and return amounts add up across query rows with the same key. The
        ' other amount columns stay 0 on line rows.
        rowFind("KOSU") = CDec(rowFind("KOSU")) + CDec(ROW("KA_SITZM_KOSU"))
        rowFind("SIIRE") = CDec(rowFind("SIIRE")) + CDec(ROW("KA_SITZM_SIIRE"))
        rowFind("HENPIN") = CDec(rowFind("HENPIN")) + CDec(ROW("KA_SITZM_HENPIN"))

    End Sub

    Private Sub Sub前残行のチェック(ByVal intTenpo As Integer, ByVal intSiire As Integer)
        Dim col_key_value(6) As Object
        Dim findRow As DataRow

        ' Creates a zero opening row for the store and supplier when none exists yet. An existing
        ' row is left untouched, so opening balances read earlier keep their ZAN. LINE is not set
        ' and keeps its default of 0, which matches the key used by Sub前残データ_Set.
        col_key_value(0) = intTenpo
        col_key_value(1) = intSiire
        col_key_value(2) = 0
        col_key_value(3) = 0
        col_key_value(4) = 0
        col_key_value(5) = 0
        col_key_value(6) = 0


        findRow = gdtbMain.Rows.Find(col_key_value)
        If findRow Is Nothing Then
            '
            Dim NewRow As DataRow
            Dim blnFlag As Boolean

            NewRow = gdtbMain.NewRow
            NewRow("TENPO") = intTenpo
            NewRow("SIIRECD") = intSiire
            NewRow("SDATE") = 0
            NewRow("DENP") = 0
            NewRow("TYPE") = 0 '0:前残　1:明細　2：伝票計
            NewRow("SEQ") = 0
            NewRow("KUBN") = 0
            NewRow("KUBNNM") = ""
            NewRow("JAN") = 0
            NewRow("JANNM") = ""
            NewRow("KOSU") = 0
            NewRow("SIIRE") = 0
            NewRow("HENPIN") = 0
            NewRow("TAX") = 0
            NewRow("SONOTA") = 0
            NewRow("HARAI") = 0
            NewRow("ZAN") = 0
            NewRow("MEMO") = ""

            blnFlag = False
            With NewRow
                Dim strSIIRENM As String
                strSIIRENM = String.Empty

                For Each uSIIRE As Siiredata In gSiire_Item
                    If intSiire = uSIIRE.intSiire Then
                        If gintNameGet = 0 Then
                            strSIIRENM = uSIIRE.strNM
                        Else
                            strSIIRENM = uSIIRE.strKANA
                        End If
                        blnFlag = True
                        Exit For
                    End If
                Next uSIIRE
                .Item("SIIRENM") = strSIIRENM

                If blnFlag = False Then
                    With gobjSiire
                        .sub_Clear_All()
                        '仕入先マスター（ＷＨＥＲＥ条件）
                        .mudtSIIRE(0).mintKAISYA = gintIni会社
                        .mudtSIIRE(0).mintCD = intSiire          '仕入先コード
                        ' 仕入先ﾏｽﾀﾃﾞｰﾀ読込み()
                        If .fnc仕入先_get() = True Then
                            If gintNameGet = 0 Then
                                NewRow("SIIRENM") = .mudtSIIRE(0).mstrNM   '仕入先名称
                            Else
                                NewRow("SIIRENM") = .mudtSIIRE(0).mstrKANA   '仕入先名称
                            End If
                        Else
                            NewRow("SIIRENM") = ""
                        End If
                    End With
                End If
            End With

            gdtbMain.Rows.Add(NewRow)

        End If
    End Sub

    Private Function Fnc区分名称(ByVal intKUBN As Integer) As String
        Dim strKUBNNM As String

        strKUBNNM = ""
        ' Divisions 1, 2, 3, 20, 21, 23 and 29 have fixed names. Divisions 30 to 39 are looked up
        ' in the name master under main code 4, with the division as sub code. Any other division
        ' gives an empty name.
        Select Case intKUBN
            Case 1
                strKUBNNM = "仕入"
            Case 2
                strKUBNNM = "返品"
            Case 3
                strKUBNNM = "値引き"
            Case 20
                strKUBNNM = "消費税"
            Case 21
                strKUBNNM = "仕入（買掛）"
            Case 23
                strKUBNNM = "値引（買掛）"
            Case 29
                strKUBNNM = "税金(入力)"
            Case 30, 31, 32, 33, 34, 35, 36, 37, 38, 39
                With gobjSname
                    .mintKaisya = gintIni会社
                    .mintMain = 4
                    .mlngSub = intKUBN
                    .fncSname_Check()
                    strKUBNNM = .mstrSname_Name
                End With
        End Select

        Return strKUBNNM

    End Function

    Private Sub Sub税率別データ_Set(ByVal tenpo As Integer, ByVal siire As Integer, ByVal taxKubn As Integer, ByVal dROW As DataRow)
        Dim intSDATE As Integer
        Dim intDENP As Integer
        Dim intSEQ As Integer
        Dim multipleTaxMFNum As Integer
        Dim taxRate As Integer
        Dim taxInfo As clsTAXMF.TaxInfo

        ' Store and supplier come from the caller and may be the 99999 and 9999999 totals. Date,
        ' slip, sequence and tax number come from the query row.
        intSDATE = CInt(dROW("GDATE"))
        intDENP = CInt(dROW("GDENP"))
        intSEQ = CInt(dROW("GSEQ"))
        multipleTaxMFNum = CInt(dROW("KA_MEISAI_SITZM_TAXNO_D"))

        taxRate = CInt(dROW("KA_MEISAI_SITZM_TAXRATE_D"))
        ' A rate of 0 on the line is replaced from the tax master. The entry is chosen by the
        ' line's tax number (0 is read as 1) and the slip date, and its rate is converted with
        ' CInt. If no entry is found, the amounts are filed under rate 0.
        If taxRate = 0 Then '複数税率マスター対応
            If multipleTaxMFNum = 0 Then multipleTaxMFNum = 1
            taxInfo = gobjTaxMF.GetTaxInfo(multipleTaxMFNum, intSDATE)
            If taxInfo IsNot Nothing Then
                taxRate = CInt(taxInfo.RITU)
            End If
        End If

        ' Finds the row for this store, supplier, slip and rate, or adds an empty one. Amounts are
        ' then added in both cases.
        Dim findRow As DataRow = gdtbTaxDataTable.Rows.Find(New Object() {tenpo, siire, intSDATE, intDENP, intSEQ, taxRate})

        If findRow Is Nothing Then
            findRow = gdtbTaxDataTable.NewRow
            findRow("TENPO") = tenpo
            findRow("SIIRECD") = siire
            findRow("SDATE") = intSDATE
            findRow("DENP") = intDENP
            findRow("SEQ") = intSEQ
            findRow("TAXRATE") = taxRate

            gdtbTaxDataTable.Rows.Add(findRow)
        End If
        With findRow
            .Item("SIIRE") = CDec(.Item("SIIRE")) + CDec(dROW("KA_MEISAI_SITZM_SIIRE"))
            .Item("HENPIN") = CDec(.Item("HENPIN")) + CDec(dROW("KA_MEISAI_SITZM_HENPIN"))

            ' The taxable amount OUTDKEI is added only for suppliers with tax division 1. Purchase
            ' and return amounts are added for every supplier.
            If taxKubn = 1 Then
                .Item("OUTDKEI") = CDec(.Item("OUTDKEI")) + CDec(dROW("KA_MEISAI_SITZM_OUTDKEI"))
            End If

        End With
    End Sub

    ''
    '' データベースから取得
    ''
    Private Sub Sub問合せ実行処理()
        ' Collects the report data. It rebuilds gdtbMain and the tax table, then fills them in
        ' seven progress steps: delete, insert, opening balances, slip totals, tax breakdown, slip
        ' lines (only when line printing is on), and finally sorting with optional removal of idle
        ' suppliers. mdecRec_Cnt ends as the final row count, and 0 means there is nothing to
        ' output. A failed query stops the collection there with mdecRec_Cnt 0.
        Dim intTenpo As Integer
        Dim intSiire As Integer
        Dim intCnt As Integer
        Dim intType As Integer
        Dim strSortS As String = "TENPO , SIIRECD , SDATE , SEQ ,DENP , TYPE ,  LINE "    '20110711 ソート追加

        ''
        mintStepCo = 1
        ' By default the output is ordered by supplier code and idle suppliers are dropped. Each
        ' default is replaced by the dialog's first radio button only when that radio group is
        ' enabled.
        gblnOrderByCD = True
        If gudtラジオボックス項目Data(C_ラジオ1).mintFlag = INT_PARA_1 Then
            gblnOrderByCD = gFrmプリント範囲.rbn1_1.Checked
        End If
        gblnZanariOnly = True
        If gudtラジオボックス項目Data(C_ラジオ2).mintFlag = INT_PARA_1 Then
            gblnZanariOnly = gFrmプリント範囲.rbn2_1.Checked
        End If

        With gFrmプリント範囲
            ' Seven progress steps match the stages below. The bar is reset to 0 at the end,
            ' whether the run succeeded or not.
            .CntFP.mcntFPintPbar(INT_PARA_0) = 7
            .CntFP.cntsubFP_Disp(C_F即印刷)
            With gobjCommDB
                If .FncGET_MSG(37, 37) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(C_F印刷)
            End With

            ' Radio and check states go into globals before the tables are emptied. gdtbMain keeps
            ' its columns and key, and the tax table is replaced with a new empty one.
            Call SubRBox_CBox_Set()
            gdtbMain.Clear()
            gdtbTaxDataTable = CreateTaxDataTable()

            .CntFP.mcntFPintPbar(INT_PARA_1) = 1
            .CntFP.cntsubFP_Disp(C_F即印刷)
            '=== 20200403 ===
            .CntFP.Refresh()
            '=== 20200403 ===

            gFrm買掛売掛明細.gintIni会社 = gintIni会社

            ' Removes this store and terminal's earlier work rows before new ones are inserted. If
            ' the delete or the insert fails, the later steps are skipped and the emptied gdtbMain
            ' leads to the no-data message below.
            If gFrm買掛売掛明細.FncKAURkan_Delete(gintIni店舗, gintIni端末) = True Then
                .CntFP.mcntFPintPbar(INT_PARA_1) = 2
                .CntFP.cntsubFP_Disp(C_F即印刷)
                '=== 20200403 ===
                .CntFP.Refresh()
                '=== 20200403 ===

                If FncKAURKAN_Set() = True Then

                    .CntFP.mcntFPintPbar(INT_PARA_1) = 3
                    .CntFP.cntsubFP_Disp(C_F即印刷)
                    '=== 20200403 ===
                    .CntFP.Refresh()
                    '=== 20200403 ===

                    Call sub前残高取得()
                    ' Each query step sets mdecRec_Cnt to 1 on success, and subErr_Syori sets it
                    ' to 0 on cancel or error. This test therefore stops at the first failed step,
                    ' which skips the final count and leaves mdecRec_Cnt at 0.
                    If mdecRec_Cnt = 0 Then Exit Sub

                    .CntFP.mcntFPintPbar(INT_PARA_1) = 4
                    .CntFP.cntsubFP_Disp(C_F即印刷)
                    '=== 20200403 ===
                    .CntFP.Refresh()
                    '=== 20200403 ===

                    Call sub伝票合計取得()
                    If mdecRec_Cnt = 0 Then Exit Sub
                    .CntFP.mcntFPintPbar(INT_PARA_1) = 5
                    .CntFP.cntsubFP_Disp(C_F即印刷)
                    .CntFP.Refresh()

                    ' Returns True without querying when per-rate data is not needed. False comes
                    ' only after subErr_Syori has already reset the count and the progress bar.
                    If fnc買掛税率別取得() = False Then Exit Sub

                    .CntFP.mcntFPintPbar(INT_PARA_1) = 6
                    .CntFP.cntsubFP_Disp(C_F即印刷)
                    '=== 20200403 ===
                    .CntFP.Refresh()
                    '=== 20200403 ===

                    If gblnItem = True Then
                        ' Line rows are fetched only when detail printing (chk2_1) is ticked, so
                        ' without it gdtbMain holds only opening and slip-total rows.
                        Call sub伝票明細取得()
                        If mdecRec_Cnt = 0 Then Exit Sub
                    End If
                    .CntFP.mcntFPintPbar(INT_PARA_1) = 7
                    .CntFP.cntsubFP_Disp(C_F即印刷)
                    '=== 20200403 ===
                    .CntFP.Refresh()
                    '=== 20200403 ===

                    'MM-TKT-0052(プリント範囲学習)
                    If gblnOrderByCD = True Then
                        ' gintDispSort 1 orders by slip number before sequence, and any other
                        ' value orders by sequence first. With name order, SIIRENM takes the place
                        ' of the supplier code. SDATE is third in every order and opening rows
                        ' have SDATE 0, so a group's opening row comes before its slips as long as
                        ' slip dates are positive.
                        Select Case gintDispSort
                            Case 1
                                strSortS = "TENPO , SIIRECD , SDATE , DENP , TYPE , SEQ , LINE "
                            Case Else
                                strSortS = "TENPO , SIIRECD , SDATE , SEQ ,DENP , TYPE ,  LINE "
                        End Select
                    Else

                        Select Case gintDispSort
                            Case 1
                                strSortS = "TENPO , SIIRENM , SDATE , DENP , TYPE , SEQ , LINE "
                            Case Else
                                strSortS = "TENPO , SIIRENM , SDATE , SEQ ,DENP , TYPE ,  LINE "
                        End Select
                    End If
                    'MM-TKT-0052(プリント範囲学習)
                    Dim view As DataView = gdtbMain.DefaultView
                    ' The sort is applied by copying rows in view order into a clone with the same
                    ' columns and key, which then replaces gdtbMain. The removal loop, the CSV
                    ' writer and the print forms all read this new table in that order.
                    Dim Temp_DataTable As DataTable
                    Temp_DataTable = gdtbMain.Clone
                    view.Sort = strSortS
                    For Each rowView As DataRowView In view
                        Temp_DataTable.ImportRow(rowView.Row)
                    Next

                    gdtbMain.Clear()
                    gdtbMain = Temp_DataTable

                    ' Only a group-end row that is an opening row with zero balance is removed.
                    ' Opening rows sort first, so an opening row is also its group's last row only
                    ' when the group has no slips or lines. A supplier is therefore dropped only
                    ' when it has neither transactions nor a carry-over.
                    If gblnZanariOnly = True Then
                        Dim intSiireBak As Integer
                        Dim intTenpoBak As Integer
                        intSiireBak = 99999999
                        intTenpoBak = 99999
                        ' Walks backwards so that removing a row does not shift the rows still to
                        ' be visited. intTenpoBak and intSiireBak hold the store and supplier of the
                        ' row after this one in sorted order. The test below is therefore true only
                        ' for the last row of each store and supplier group. The starting values
                        ' make the final row of the table count as a group end.
                        For intCnt = gdtbMain.Rows.Count - 1 To 0 Step -1
                            Dim drMain As DataRow = gdtbMain.Rows(intCnt)
                            intTenpo = CInt(drMain("TENPO"))
                            intSiire = CInt(drMain("SIIRECD"))
                            intType = CInt(drMain("TYPE"))
                            If intTenpo <> intTenpoBak Or intSiire <> intSiireBak Then
                                If intType = 0 And CDec(drMain("ZAN")) = 0 Then
                                    gdtbMain.Rows.Remove(drMain)
                                End If
                            End If
                            intSiireBak = intSiire
                            intTenpoBak = intTenpo
                        Next intCnt
                    End If
                End If
            End If
            .CntFP.mcntFPintPbar(INT_PARA_1) = INT_PARA_0
            .CntFP.cntsubFP_Disp(C_F即印刷)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(C_F印刷)

            ' The final row count is the success signal for the output keys. A count of 0 shows
            ' message 15 and puts focus in the store From box if it is enabled, or the date From
            ' box otherwise.
            mdecRec_Cnt = gdtbMain.Rows.Count
            If mdecRec_Cnt = 0 Then
                '例：　該当するデータがありません。  （プリント範囲へ戻る）
                With gobjCommDB
                    If .FncGET_MSG(15, 15) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                If .txt店舗From.Enabled = True Then
                    .txt店舗From.Focus()
                Else
                    .txt日付From.Focus()
                End If
                .CntFP.mcntFPintPbar(INT_PARA_1) = INT_PARA_0
                .CntFP.cntsubFP_Disp(C_F即印刷)
            End If
        End With

    End Sub

    ''
    '' スーパーセット
    ''
    Private Sub subDate_get(ByVal intSouYyyyMm As Integer)


        ' Turns one fiscal year-month (yyyymm) into a start and end date through gobj日付管理, using
        ' the fiscal start and company closing day from the system master. Both results are
        ' formatted yyyy/mm/dd into gdtmS_Date and gdtmE_Date.
        With gobj日付管理
            .mint期首 = gint期首
            .mint締日 = gint締日
            .mintStart年月度 = intSouYyyyMm
            .mintEnd年月度 = intSouYyyyMm

            .Fnc年月範囲取得()

            gdtmS_Date = Format(.mintStart月日付, "0000/00/00")
            gdtmE_Date = Format(.mintEnd月日付, "0000/00/00")
        End With


    End Sub

    ''
    ''買掛売掛明細XREFTABLEのINSERT
    ''
    ''【機能説明】
    ''sttemp表より、売上日指定毎の1部門別or1商品別のデータをDISTINCTして読込み、
    ''XREFTABLE_店舗(sttemp)にINSERTする
    ''
    Private Function FncKAURKAN_Set() As Boolean

        Dim blnFunction As Boolean = True
        Dim intCnt As Integer

        With gFrm買掛売掛明細
            ' All per-supplier inserts run in one transaction on mcnnMate. Each supplier uses its
            ' own closing-date range from gSiire_Item, while the store range is shared. Commit
            ' happens only when every insert succeeds, and the first failure stops the loop.
            .mtrnOracle = mcnnMate.BeginTransaction        'ＴＲＡＮ開始
            .gintIni会社 = gintIni会社

            ' gSiire_Max counts the suppliers kept by sub対象仕入先条件取得. When it is 0 the loop does
            ' nothing and the function returns True.
            For intCnt = 0 To gSiire_Max - 1
                If .FncKAURKAN_KaInsert(gintIni店舗, gintIni端末, gSiire_Item(intCnt).intSiire, gintTenpo_S, gintTenpo_E,
                                gSiire_Item(intCnt).intSime_DateS, gSiire_Item(intCnt).intSime_DateE) = False Then
                    blnFunction = False
                    Exit For
                End If
            Next

            If blnFunction = True Then
                .mtrnOracle.Commit()
            End If
        End With

        Return blnFunction
    End Function

    Private Sub sub前残高取得()

        With gFrm買掛売掛明細
            ' Each query step follows the same pattern. subPara_new resets the parameters,
            ' sub買掛売掛明細_共通項目作成 adds the store condition, grouping and wanted fields are flagged,
            ' and ShowDialog runs the query modally. gblnCancel False means gudtOutTable_1 holds
            ' the result.
            .subPara_new()

            .gintDataTableNo = 1
            .gintBaraType = C_基本

            .gblnFrmDisp = False
            ' This first step runs with the query form minimized and gblnFrmDisp False, unlike the
            ' later steps, which set gblnFrmDisp True.
            .WindowState = FormWindowState.Minimized

            .gParaヒント(7).strHinto = " /*+ USE_HASH(A Z) */ "        '20110309"

            '共通項目作成(X,Y)
            Call sub買掛売掛明細_共通項目作成()

            ' Grouping only by store and supplier gives one carry-over row (TOT1_KURI) per store
            ' and supplier.
            .gPara基本(2).intGroup = 0     '店舗   1)
            .gPara基本(3).intGroup = 1     '仕入先 2)

            '部門済or商品済(a,b,c,d)
            .gPara取得(C_RBN1_1).blnGetFlag = True
            .gPara取得(C_RBN1_1).intTotal41 = 1
            .gPara取得(C_RBN1_2).blnGetFlag = True
            .gPara取得(C_RBN1_2).intTotal41 = 1

            .gPara取得(C_RBN2_1).blnGetFlag = True

            .gPara明細(1).blnGetFlag = True
            .gPara明細(3).blnGetFlag = True

            .ShowDialog()


            ' Success sets the count to 1 before the rows are merged, so the check in Sub問合せ実行処理
            ' sees only whether the query itself failed.
            If .gblnCancel = False Then
                mdecRec_Cnt = 1
                Call sub前残取得処理_1()
            Else
                Call subErr_Syori()
                Exit Sub
            End If

        End With


    End Sub

    Private Sub sub前残取得処理_1()
        Dim intRecCnt As Integer
        Dim drROW As DataRow
        Dim intRow As Integer

        ' Every result row is merged through Sub前残データ_Set, which files it per store, in the
        ' all-store total, or both. An empty result adds nothing and is not an error.
        intRow = gFrm買掛売掛明細.gudtOutTable_1.Rows.Count
        With gFrm買掛売掛明細
            If intRow <> INT_PARA_0 Then
                For intRecCnt = 0 To intRow - 1
                    drROW = .gudtOutTable_1.Rows(intRecCnt)
                    Call Sub前残データ_Set(drROW)
                Next
            End If
        End With

    End Sub

    Private Sub sub伝票合計取得()

        With gFrm買掛売掛明細
            .subPara_new()

            .gintDataTableNo = 1
            .gintBaraType = C_基本

            .gblnFrmDisp = True

            .gParaヒント(7).strHinto = " /*+ USE_HASH(A Z) */ "        '20110309"

            '共通項目作成(X,Y)
            Call sub買掛売掛明細_共通項目作成()

            ' Grouping by store, supplier and five further fields returns one row per slip line.
            ' The merge reads these rows as GDATE, GDENP, GSEQ, GGYO and GKUBN together with the
            ' KA_MEISAI amounts.
            .gPara基本(2).intGroup = 0     '店舗   1)
            .gPara基本(3).intGroup = 1     '仕入先 2)
            .gPara基本(1).intGroup = 2
            .gPara基本(7).intGroup = 3
            .gPara基本(5).intGroup = 4
            .gPara基本(6).intGroup = 5
            .gPara基本(10).intGroup = 6

            '明細区分(?)
            .gPara取得(C_RBN1_3).blnGetFlag = True

            '明細項目(?)
            .gPara明細(2).blnGetFlag = True
            .gPara明細(3).blnGetFlag = True
            .gPara明細(4).blnGetFlag = True
            .gPara明細(5).blnGetFlag = True
            .gPara明細(6).blnGetFlag = True
            .gPara明細(16).blnGetFlag = True             '摘要（備考

            .ShowDialog()


            If .gblnCancel = False Then
                mdecRec_Cnt = 1
                Call sub伝票合計取得処理_1()

            Else
                Call subErr_Syori()
                Exit Sub
            End If

        End With

    End Sub

    Private Sub sub伝票合計取得処理_1()
        Dim intRecCnt As Integer
        Dim drROW As DataRow
        Dim intRow As Integer

        intRow = gFrm買掛売掛明細.gudtOutTable_1.Rows.Count
        With gFrm買掛売掛明細

            If intRow <> INT_PARA_0 Then
                For intRecCnt = 0 To intRow - 1
                    drROW = .gudtOutTable_1.Rows(intRecCnt)
                    Call Sub伝票合計データ_Set(drROW)
                Next
            End If
        End With


    End Sub

    Private Function fnc買掛税率別取得() As Boolean
        ' Per-rate data is fetched only when multiple rates are on and at least one chosen
        ' supplier has tax division 1. Otherwise the step succeeds without a query.
        If gintMultipleTax <> 1 OrElse gblnHasTaxKubn1 = False Then Return True

        Dim drROW As DataRow
        With gFrm買掛売掛明細
            .subPara_new()

            .gintDataTableNo = 1
            .gintBaraType = C_基本

            .gblnFrmDisp = True

            .gParaヒント(7).strHinto = "  "        '20110309"

            '共通項目作成(X,Y)
            Call sub買掛売掛明細_共通項目作成()

            .gPara基本(2).intGroup = 0     '店舗   1)
            .gPara基本(3).intGroup = 1     '仕入先 2)
            .gPara基本(1).intGroup = 2
            .gPara基本(7).intGroup = 3
            .gPara基本(5).intGroup = 4
            .gPara基本(6).intGroup = 5
            .gPara基本(10).intGroup = 6

            '明細税率別(?)
            .gPara取得(C_RBN1_6).blnGetFlag = True

            .gPara明細(2).blnGetFlag = True
            .gPara明細(3).blnGetFlag = True
            .gPara明細(4).blnGetFlag = True
            .gPara明細(C_RBN2_1).blnGetFlag = True             '摘要）行
            .gPara明細(C_RBN2_2).blnGetFlag = True             '摘要（備考
            .gPara明細(15).blnGetFlag = True             '消費税対象額

            .ShowDialog()
            If .gblnCancel = False Then
                mdecRec_Cnt = 1
                Dim taxKubn As Integer
                Dim tenpoCode As Integer
                Dim siireCode As Integer
                ' Each result row gets its supplier's tax division from gSiire_Item, or 0 when the
                ' supplier is not listed. The row is then filed up to four times. With per-store
                ' output on, it goes under its store, once for the supplier and once for supplier
                ' 9999999. With the all-store total on, the same two go under store 99999.
                For Each drROW In .gudtOutTable_1.Rows
                    tenpoCode = CInt(drROW("GTENPO"))
                    siireCode = CInt(drROW("GSIIRE"))
                    taxKubn = 0
                    For Each uSIIRE As Siiredata In gSiire_Item
                        If siireCode = uSIIRE.intSiire Then
                            taxKubn = uSIIRE.intTaxKubn
                            Exit For
                        End If
                    Next uSIIRE

                    If gblnTenpo_Item = True Then
                        Sub税率別データ_Set(tenpoCode, siireCode, taxKubn, drROW)
                        Sub税率別データ_Set(tenpoCode, 9999999, taxKubn, drROW)
                    End If

                    If gblnTenpo_All = True Then
                        Sub税率別データ_Set(99999, siireCode, taxKubn, drROW)
                        Sub税率別データ_Set(99999, 9999999, taxKubn, drROW)
                    End If
                Next

            Else
                Call subErr_Syori()
                Return False
            End If
        End With

        Return True
    End Function

    Private Sub sub伝票明細取得()

        With gFrm買掛売掛明細
            .subPara_new()

            .gintDataTableNo = 1
            .gintBaraType = C_基本

            .gblnFrmDisp = True
            ' This step alone sets gblnGetNm, and its rows are the ones from which SYOHNNM and
            ' BUMONNM are read when line rows are built.
            .gblnGetNm = True
            .gParaヒント(6).strHinto = " /*+ USE_HASH(A Z) */ "        '20110309"

            '共通項目作成(X,Y)
            Call sub買掛売掛明細_共通項目作成()

            .gPara基本(2).intGroup = 0     '店舗   1)
            .gPara基本(3).intGroup = 1     '仕入先 2)
            .gPara基本(1).intGroup = 2
            .gPara基本(7).intGroup = 3
            .gPara基本(5).intGroup = 4
            .gPara基本(6).intGroup = 5
            .gPara基本(10).intGroup = 6

            '明細区分(?)
            .gPara取得(C_RBN1_4).blnGetFlag = True

            '明細項目(?)
            .gPara明細(2).blnGetFlag = True
            .gPara明細(3).blnGetFlag = True
            .gPara明細(9).blnGetFlag = True
            .gPara明細(10).blnGetFlag = True
            .gPara明細(11).blnGetFlag = True
            .gPara明細(12).blnGetFlag = True
            .gPara明細(C_RBN2_1).blnGetFlag = True             '摘要）行
            .gPara明細(C_RBN2_2).blnGetFlag = True             '摘要（備考

            .ShowDialog()


            If .gblnCancel = False Then
                mdecRec_Cnt = 1
                Call sub伝票明細取得処理_1()

            Else
                Call subErr_Syori()
                Exit Sub
            End If

        End With

    End Sub

    Private Sub sub伝票明細取得処理_1()
        Dim intRecCnt As Integer
        Dim drROW As DataRow
        Dim intRow As Integer

        intRow = gFrm買掛売掛明細.gudtOutTable_1.Rows.Count
        With gFrm買掛売掛明細
            If intRow <> INT_PARA_0 Then
                For intRecCnt = 0 To intRow - 1
                    drROW = .gudtOutTable_1.Rows(intRecCnt)
                    Call Sub伝票明細データ_Set(drROW)
                Next
            End If
        End With

    End Sub

    ''
    '' データベースから取得
    ''
    Private Sub subErr_Syori()

        '例：　エラーが発生しましたので、処理を中止してください。
        MsgBox("エラーが発生しましたので、処理を中止してください。")
        ' Zeroing the count makes every caller in Sub問合せ実行処理 stop at its next check. The progress
        ' bar and panel message are reset for the next attempt.
        mdecRec_Cnt = 0
        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(INT_PARA_1) = INT_PARA_0
            .CntFP.cntsubFP_Disp(C_F即印刷)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(C_F印刷)
        End With
        Exit Sub
    End Sub

    Private Sub SubRBox_CBox_Set()

        ' Every radio type and check flag is reset first, so a disabled group leaves 0 or False.
        ' In an enabled group the first ticked button, in order 1 to 8, sets the type. For
        ' example, rbn3_2 ticked gives gintRbn3_type 2, which makes subMain_Insert_伝票明細 show
        ' department names.
        gintRbn1_type = 0
        gintRbn2_type = 0
        gintRbn3_type = 0

        gblnChk1_Flag1 = False
        gblnChk1_Flag2 = False
        gblnChk1_Flag3 = False
        gblnChk1_Flag4 = False
        gblnChk1_Flag5 = False
        gblnChk1_Flag6 = False
        gblnChk1_Flag7 = False
        gblnChk1_Flag8 = False

        gblnChk2_Flag1 = False
        gblnChk2_Flag2 = False
        gblnChk2_Flag3 = False
        gblnChk2_Flag4 = False
        gblnChk2_Flag5 = False
        gblnChk2_Flag6 = False
        gblnChk2_Flag7 = False
        gblnChk2_Flag8 = False

        gblnChk3_Flag1 = False
        gblnChk3_Flag2 = False
        gblnChk3_Flag3 = False
        gblnChk3_Flag4 = False
        gblnChk3_Flag5 = False
        gblnChk3_Flag6 = False
        gblnChk3_Flag7 = False
        gblnChk3_Flag8 = False

        With gFrmプリント範囲
            If .gudtラジオボックス項目Data(C_ラジオ1).mintFlag = INT_PARA_1 Then
                If .rbn1_1.Checked = True Then
                    gintRbn1_type = 1
                ElseIf .rbn1_2.Checked = True Then
                    gintRbn1_type = 2
                ElseIf .rbn1_3.Checked = True Then
                    gintRbn1_type = 3
                ElseIf .rbn1_4.Checked = True Then
                    gintRbn1_type = 4
                ElseIf .rbn1_5.Checked = True Then
                    gintRbn1_type = 5
                ElseIf .rbn1_6.Checked = True Then
                    gintRbn1_type = 6
                ElseIf .rbn1_7.Checked = True Then
                    gintRbn1_type = 7
                ElseIf .rbn1_8.Checked = True Then
                    gintRbn1_type = 8
                End If
            End If

            If .gudtラジオボックス項目Data(C_ラジオ2).mintFlag = INT_PARA_1 Then
                If .rbn2_1.Checked = True Then
                    gintRbn2_type = 1
                ElseIf .rbn2_2.Checked = True Then
                    gintRbn2_type = 2
                ElseIf .rbn2_3.Checked = True Then
                    gintRbn2_type = 3
                ElseIf .rbn2_4.Checked = True Then
                    gintRbn2_type = 4
                ElseIf .rbn2_5.Checked = True Then
                    gintRbn2_type = 5
                ElseIf .rbn2_6.Checked = True Then
                    gintRbn2_type = 6
                ElseIf .rbn2_7.Checked = True Then
                    gintRbn2_type = 7
                ElseIf .rbn2_8.Checked = True Then
                    gintRbn2_type = 8
                End If
            End If

            If .gudtラジオボックス項目Data(C_ラジオ3).mintFlag = INT_PARA_1 Then
                If .rbn3_1.Checked = True Then
                    gintRbn3_type = 1
                ElseIf .rbn3_2.Checked = True Then
                    gintRbn3_type = 2
                ElseIf .rbn3_3.Checked = True Then
                    gintRbn3_type = 3
                ElseIf .rbn3_4.Checked = True Then
                    gintRbn3_type = 4
                ElseIf .rbn3_5.Checked = True Then
                    gintRbn3_type = 5
                ElseIf .rbn3_6.Checked = True Then
                    gintRbn3_type = 6
                ElseIf .rbn3_7.Checked = True Then
                    gintRbn3_type = 7
                ElseIf .rbn3_8.Checked = True Then
                    gintRbn3_type = 8
                End If
            End If


            ' Check flags are copied one by one, so several may be True. A group disabled in the
            ' definition leaves all eight False.
            If .gudtチェックボックス項目Data(C_チェック1).mintFlag = INT_PARA_1 Then
                If .chk1_1.Checked = True Then gblnChk1_Flag1 = True
                If .chk1_2.Checked = True Then gblnChk1_Flag2 = True
                If .chk1_3.Checked = True Then gblnChk1_Flag3 = True
                If .chk1_4.Checked = True Then gblnChk1_Flag4 = True
                If .chk1_5.Checked = True Then gblnChk1_Flag5 = True
                If .chk1_6.Checked = True Then gblnChk1_Flag6 = True
                If .chk1_7.Checked = True Then gblnChk1_Flag7 = True
                If .chk1_8.Checked = True Then gblnChk1_Flag8 = True
            End If

            If .gudtチェックボックス項目Data(C_チェック2).mintFlag = INT_PARA_1 Then
                If .chk2_1.Checked = True Then gblnChk2_Flag1 = True
                If .chk2_2.Checked = True Then gblnChk2_Flag2 = True
                If .chk2_3.Checked = True Then gblnChk2_Flag3 = True
                If .chk2_4.Checked = True Then gblnChk2_Flag4 = True
                If .chk2_5.Checked = True Then gblnChk2_Flag5 = True
                If .chk2_6.Checked = True Then gblnChk2_Flag6 = True
                If .chk2_7.Checked = True Then gblnChk2_Flag7 = True
                If .chk2_8.Checked = True Then gblnChk2_Flag8 = True
            End If


        End With

    End Sub

    ''
    '' 実行時の処理選択表示
    ''
    Public Sub gFrmプリント範囲_Out(ByVal e As Integer)
        Dim intPDFrtn As Integer = 0

        Dim fs設定 As FrmH0806MTAA_設定

        Dim frmPrint1 As mFrmRptPrint
        Dim frmPrint3 As mFrmRptPrint
        Dim frmPrint4 As mFrmRptPrint

        With gFrmプリント範囲
            '非処理中にする
            .CntFP.mcntFPintPbar(INT_PARA_1) = INT_PARA_0
            .CntFP.cntsubFP_Disp(C_F即印刷)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(C_F印刷)

            ' The progress bar and message are cleared before every key. e is the function-key
            ' number, and keys without a Case here do nothing beyond that reset.
            Select Case e           'e-ファンクションキーNo
                ' Opens the settings dialog modally and redraws the panel when it closes. No
                ' report runs.
                Case C_F設定
                    fs設定 = New FrmH0806MTAA_設定
                    fs設定.ShowDialog()
                    fs設定 = Nothing
                    .CntFP.cntsubFP_Disp(C_F終了)
                Case C_F終了        'F1-終了
                    ' The operator shown on the dialog is copied back first so that FormClosed
                    ' saves it. Closing the dialog ends the ShowDialog in Shown, and this form
                    ' then closes as well.
                    glngIni担当者 = .glngIni担当者
                    .Close()
                    Me.Close()

                ' Each output key checks the conditions and runs the whole query again. Only a
                ' positive mdecRec_Cnt opens the print form, with gintPrintType set to 1 for this
                ' display key, 2 for immediate print and 3 for PDF.
                Case C_F印刷
                    'RB_条件１の設定アセスメント対応
                    If Fnc実行条件チェック() = True Then
                        Call Sub問合せ実行処理()
                        'タックシール表示

                        If mdecRec_Cnt > 0 Then
                            gintPrintType = 1

                            frmPrint1 = New mFrmRptPrint
                            frmPrint1.ShowDialog()
                            frmPrint1 = Nothing

                        Else

                            With gobjCommDB
                                If .FncGET_MSG(15, 15) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(C_F印刷)

                        End If
                    End If

                Case C_F即印刷      'F6 即印刷
                    'RB_条件１の設定アセスメント対応'F6-帳票
                    If Fnc実行条件チェック() = True Then
                        Call Sub問合せ実行処理()
                        If mdecRec_Cnt > 0 Then

                            With gobjCommDB
                                If .FncGET_MSG(24, 24) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If

                            End With

                            .CntFP.cntsubFP_Disp(C_F印刷)
                            '=== 20200403 ===
                            .CntFP.Refresh()
                            '=== 20200403 ===
                            gintPrintType = 2
                            frmPrint3 = New mFrmRptPrint
                            frmPrint3.ShowDialog()
                            frmPrint3 = Nothing

                            With gobjCommDB
                                If .FncGET_MSG(25, 25) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If

                            End With

                            .CntFP.cntsubFP_Disp(C_F印刷)
                            '=== 20200403 ===
                            .CntFP.Refresh()
                            '=== 20200403 ===

                        End If
                    End If

                Case C_FＰＤＦ
                    'RB_条件１の設定アセスメント対応
                    If Fnc実行条件チェック() = True Then
                        Call Sub問合せ実行処理()

                        If mdecRec_Cnt > 0 Then

                            With gobjCommDB
                                If .FncGET_MSG(28, 28) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(C_F印刷)

                            ' The PDF file name is chosen first. The print form opens only when
                            ' that dialog returns status 0, and other statuses have already shown
                            ' their message.
                            intPDFrtn = subPDFFile_Out()
                            If intPDFrtn = 0 Then
                                gintPrintType = 3
                                frmPrint4 = New mFrmRptPrint
                                frmPrint4.ShowDialog()
                                frmPrint4 = Nothing
                            End If
                        Else
                            With gobjCommDB
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
                            End With
                            .CntFP.cntsubFP_Disp(C_F印刷)
                        End If
                    End If

                Case C_FＣＳＶ
                    'RB_条件１の設定アセスメント対応
                    If Fnc実行条件チェック() = True Then

                        Call Sub問合せ実行処理()

                        If mdecRec_Cnt > 0 Then
                            ' The CSV write runs only when rows exist. With no rows, the panel
                            ' message is cleared instead.
                            Call subＣＳＶ書出処理()
                        Else
                            .CntFP.mcntFPstrMsg = ""
                            .CntFP.cntsubFP_Disp(C_F印刷)
                        End If
                    End If

            End Select
            'コントロールが押されていない状態にする
            .mblnChk_Cancel = False
        End With


        Exit Sub

    End Sub

    Private Function Fnc実行条件チェック() As Boolean
        'RB_条件１の設定アセスメント対応
        Dim blnReturn As Boolean
        Dim inti As Integer
        Dim intSiireCD_S As Integer, intSiireCD_E As Integer, strCDName As String

        blnReturn = True

        intSiireCD_S = CInt(gFrmプリント範囲.txt仕入先From.Text)
        intSiireCD_E = CInt(gFrmプリント範囲.txt仕入先To.Text)
        strCDName = Replace(gFrmプリント範囲.lbl仕入先.Text, "*", "")
        ' chk1_1 turns on per-store rows, chk1_2 the store-99999 total rows, and chk2_1 the line
        ' rows. gblnHasTaxKubn1 starts False and is set again while the supplier list is built.
        gblnTenpo_Item = gFrmプリント範囲.chk1_1.Checked
        gblnTenpo_All = gFrmプリント範囲.chk1_2.Checked
        gblnItem = gFrmプリント範囲.chk2_1.Checked
        gblnHasTaxKubn1 = False
        With gFrmプリント範囲
            gintTenpo_S = CInt(.txt店舗From.Text)
            ' When the To box is hidden (store mode 3), the range is the single store in the From
            ' box.
            If .txt店舗To.Visible = True Then
                gintTenpo_E = CInt(.txt店舗To.Text)
            Else
                gintTenpo_E = CInt(.txt店舗From.Text)
            End If
        End With

        ' With neither per-store nor total output ticked there is nothing to report, so message 17
        ' is shown and no query runs.
        If gblnTenpo_Item = False And gblnTenpo_All = False Then
            With gobjCommDB
                If .FncGET_MSG(17, 17) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(C_F印刷)
            blnReturn = False
        Else
            With gobjSiire
                .mintKAISYA = gintIni会社
                ' Fills dtbSiire with the suppliers in the typed code range. No suppliers shows a
                ' message and returns False. A failed lookup returns False with no message here.
                If .FncSIIRE範囲_取得(dtbSiire, intSiireCD_S, intSiireCD_E) = True Then

                    inti = dtbSiire.Rows.Count
                    If inti = 0 Then
                        mdecRec_Cnt = 0
                        MsgBox("対象仕入先はありませんでした。")
                        blnReturn = False
                    Else
                        Call sub対象仕入先条件取得(inti)
                    End If
                Else
                    blnReturn = False
                End If
            End With
        End If

        Return blnReturn

    End Function

    Private Sub sub対象仕入先条件取得(ByVal intMax As Integer)
        'RB_条件１の設定アセスメント対応
        Dim inti As Integer
        Dim intSimeDate_S As Integer, intSimeDate_E As Integer
        Dim intSime As Integer, intKei As Integer
        Dim intSime_Date_Idx As Integer

        ' Builds gSiire_Item, the supplier list that every later step uses. With closing day 0
        ' each supplier in dtbSiire is kept with the typed From and To dates. Otherwise Fnc締日のチェック
        ' is asked for the supplier's closing-day slot for the box value. Only suppliers with a
        ' nonzero answer are kept, and sub範囲日付を取得する works out their own date range.
        intKei = CInt(gFrmプリント範囲.txtレポートFrom.Text)
        ' Dates typed as yyyy/mm/dd become the integer yyyymmdd by dropping the slashes.
        intSimeDate_S = CInt(Replace(gFrmプリント範囲.txt日付From.Text, "/", ""))
        intSimeDate_E = CInt(Replace(gFrmプリント範囲.txt日付To.Text, "/", ""))

        gFrmプリント範囲.CntFP.mcntFPstrMsg = "対象仕入先取得中です。"
        gFrmプリント範囲.CntFP.cntsubFP_Disp(C_F印刷)
        '=== 20200403 ===
        gFrmプリント範囲.CntFP.Refresh()
        '=== 20200403 ===
        intSime_Date_Idx = -1
        For inti = 0 To intMax - 1
            With gobjSiire

                If intKei = 0 Then

                    intSime_Date_Idx = intSime_Date_Idx + 1
                    ' In this branch every supplier is kept, so the kept index always equals inti
                    ' and the array grows by one each pass.
                    ReDim Preserve gSiire_Item(inti)

                    gSiire_Item(intSime_Date_Idx).intSiire = dtbSiire.Rows(inti)("SIIRE")
                    gSiire_Item(intSime_Date_Idx).intSime_DateS = intSimeDate_S         '締日開始
                    gSiire_Item(intSime_Date_Idx).intSime_DateE = intSimeDate_E         '締日開始
                    ''仕入先取得
                    .sub_Clear_All()
                    '仕入先マスター（ＷＨＥＲＥ条件）
                    .mudtSIIRE(0).mintKAISYA = gintIni会社          '会社コード
                    .mudtSIIRE(0).mintCD = dtbSiire.Rows(inti)("SIIRE")      '仕入先コード
                    '仕入先マスターデータ読込み()
                    If .fnc仕入先_get() = True Then
                        ' A supplier with tax division 1 sets gblnHasTaxKubn1, which turns on the
                        ' per-rate query and the REC_MARK lookup. When the master read fails, the
                        ' tax fields are still copied from the master record and the names are
                        ' left empty.
                        gSiire_Item(intSime_Date_Idx).intTaxKubn = .mudtSIIRE(0).mintTAXKUBN
                        gSiire_Item(intSime_Date_Idx).intTaxComp = .mudtSIIRE(0).mintTAXCOMP
                        gSiire_Item(intSime_Date_Idx).strNM = .mudtSIIRE(0).mstrNM
                        gSiire_Item(intSime_Date_Idx).strKANA = .mudtSIIRE(0).mstrKANA
                        If .mudtSIIRE(0).mintTAXKUBN = 1 Then
                            gblnHasTaxKubn1 = True
                        End If
                    Else
                        gSiire_Item(intSime_Date_Idx).intTaxComp = .mudtSIIRE(0).mintTAXCOMP
                        gSiire_Item(intSime_Date_Idx).intTaxKubn = .mudtSIIRE(0).mintTAXKUBN
                        gSiire_Item(intSime_Date_Idx).strNM = String.Empty
                        gSiire_Item(intSime_Date_Idx).strKANA = String.Empty
                    End If

                Else
                    .sub_Clear_All()
                    '仕入先マスター（ＷＨＥＲＥ条件）
                    .mudtSIIRE(0).mintKAISYA = gintIni会社          '会社コード
                    .mudtSIIRE(0).mintCD = dtbSiire.Rows(inti)("SIIRE")      '仕入先コード
                    '締日抽出
                    intSime = .Fnc締日のチェック(intKei)
                    ' The slot number is used as a condition, so any nonzero slot counts as a
                    ' match and 0 skips the supplier.
                    If intSime Then
                        intSime_Date_Idx = intSime_Date_Idx + 1
                        ReDim Preserve gSiire_Item(intSime_Date_Idx)
                        gSiire_Item(intSime_Date_Idx).intSiire = dtbSiire.Rows(inti)("SIIRE")

                        '範囲日付の取得

                        Call sub範囲日付を取得する(intSime, intSime_Date_Idx)

                        ''仕入先マスター（ＷＨＥＲＥ条件）
                        .mudtSIIRE(0).mintKAISYA = gintIni会社          '会社コード
                        .mudtSIIRE(0).mintCD = dtbSiire.Rows(inti)("SIIRE")      '仕入先コード
                        '仕入先マスターデータ読込み()
                        If .fnc仕入先_get() = True Then
                            gSiire_Item(intSime_Date_Idx).intTaxKubn = .mudtSIIRE(0).mintTAXKUBN
                            gSiire_Item(intSime_Date_Idx).intTaxComp = .mudtSIIRE(0).mintTAXCOMP
                            gSiire_Item(intSime_Date_Idx).strNM = .mudtSIIRE(0).mstrNM
                            gSiire_Item(intSime_Date_Idx).strKANA = .mudtSIIRE(0).mstrKANA
                            If .mudtSIIRE(0).mintTAXKUBN = 1 Then
                                gblnHasTaxKubn1 = True
                            End If
                        Else
                            gSiire_Item(intSime_Date_Idx).intTaxKubn = .mudtSIIRE(0).mintTAXKUBN
                            gSiire_Item(intSime_Date_Idx).intTaxComp = .mudtSIIRE(0).mintTAXCOMP
                            gSiire_Item(intSime_Date_Idx).strNM = String.Empty
                            gSiire_Item(intSime_Date_Idx).strKANA = String.Empty
                        End If

                    End If

                End If

            End With


        Next inti

        ' The kept count is the last index plus one, so no matches gives gSiire_Max 0. mdecRec_Cnt
        ' takes the same value.
        gSiire_Max = intSime_Date_Idx + 1
        mdecRec_Cnt = gSiire_Max

        gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
        gFrmプリント範囲.CntFP.cntsubFP_Disp(C_F印刷)
        '=== 20200403 ===
        gFrmプリント範囲.CntFP.Refresh()
        '=== 20200403 ===

    End Sub

    Private Sub sub範囲日付を取得する(ByVal intNo As Integer, ByVal intJ As Integer)
        Dim dtmMonthStart As Date
        Dim intCnt As Integer
        Dim i As Integer
        Dim intSC_Date As Integer

        ' intNo is the supplier's closing-day slot in gobjSiire.mintSime_date, and a slot value of
        ' 99 stands for the last day of the month, taken from DaysInMonth. The end date is that
        ' slot's day in the year-month chosen on the dialog, so intSC_Date is yyyymm00 and the day
        ' is added to it.
        intSC_Date = CInt(Replace(gFrmプリント範囲.txt年月From.Text, "/", "")) * 100
        dtmMonthStart = Format(CInt(Replace(gFrmプリント範囲.txt年月From.Text, "/", "")) * 100 + 1, "0000/00/00")

        If gobjSiire.mintSime_date(intNo) = 99 Then
            i = System.DateTime.DaysInMonth(dtmMonthStart.Year, dtmMonthStart.Month)
            gSiire_Item(intJ).intSime_DateE = intSC_Date + i
        Else
            gSiire_Item(intJ).intSime_DateE = intSC_Date + gobjSiire.mintSime_date(intNo)
        End If

        ' For a later slot, the start is the day after the previous slot's day in the same month.
        ' With closing days 10 and 25 and slot 2, the range is the 11th to the 25th of the chosen
        ' month.
        If intNo > 1 Then
            intNo = intNo - 1
            If gobjSiire.mintSime_date(intNo) = 99 Then
                i = System.DateTime.DaysInMonth(dtmMonthStart.Year, dtmMonthStart.Month)
                gSiire_Item(intJ).intSime_DateS = intSC_Date + i
            Else
                gSiire_Item(intJ).intSime_DateS = intSC_Date + gobjSiire.mintSime_date(intNo) + 1
            End If
        Else
            ' For slot 1 the start comes from the month before, after the last nonzero slot. If 20
            ' is the only closing day, the end is day 20 of the chosen month. The loop finds slot
            ' 1 again, steps back to the first of the previous month and adds 20 days, which gives
            ' the 21st of that month. A 99 there adds the previous month's length, which gives the
            ' first of the chosen month.
            For intCnt = 6 To 1 Step -1
                If gobjSiire.mintSime_date(intCnt) <> 0 Then
                    intNo = intCnt
                    dtmMonthStart = dtmMonthStart.AddMonths(-1)
                    If gobjSiire.mintSime_date(intNo) = 99 Then
                        i = System.DateTime.DaysInMonth(dtmMonthStart.Year, dtmMonthStart.Month)
                        gSiire_Item(intJ).intSime_DateS = CInt(Format(dtmMonthStart.AddDays(i), "yyyyMMdd"))
                    Else
                        gSiire_Item(intJ).intSime_DateS = CInt(Format(dtmMonthStart.AddDays(gobjSiire.mintSime_date(intNo)), "yyyyMMdd"))
                    End If
                    Exit For
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Sets the store filter shared by every query, up to gintTenpo_E (the From store when the To box
    ''' is hidden). A range of 0 to 99999 or more means all stores, so no condition is added. A
    ''' terminal bound to one store (gintIni処理店舗 other than 99999) always filters on that store.
    ''' </summary>
    Private Sub sub買掛売掛明細_共通項目作成()

        ' Nothing is set when the store item is disabled in the definition, and the query then has
        ' no store condition at all.
        With gFrm買掛売掛明細

            '   出力指定項目がある場合、条件を生成する 1.店舗-2
            If gudt項目Data(C_店舗).mintFlag = INT_PARA_1 Then
                If gintIni処理店舗 = 99999 Then
                    ' From 0 with To at 99999 or above adds no condition. From 1 with To 5 filters
                    ' stores 1 to 5.
                    If CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And gintTenpo_E >= 99999 Then
                        .gPara基本(2).blnWhereFlag = False
                    Else
                        .gPara基本(2).blnWhereFlag = True
                        .gPara基本(2).lngFrom = CLng(gFrmプリント範囲.txt店舗From.Text)
                        .gPara基本(2).lngTo = gintTenpo_E
                    End If
                Else
                    .gPara基本(2).blnWhereFlag = True
                    .gPara基本(2).lngFrom = gintIni処理店舗
                    .gPara基本(2).lngTo = gintIni処理店舗
                End If
            End If

        End With


    End Sub

    ''
    ''ＰＤＦ書出処理
    ''
    ''【機能説明】
    ''
    ''【注意】
    ''　実行するFUNCTIONより呼び出されること
    ''
    Private Function subPDFFile_Out() As Integer
        Dim strPDF_Write_Name As String
        Dim intPDF_Write_Status As Integer

        ' Reuses the CSV save-dialog settings for the PDF. The folder always starts at
        ' gstrIniPDF_PATH, and the chosen folder is not remembered.
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"

        gobjCommDB.pfcCSV_Write_Main()
        strPDF_Write_Name = gobjCommDB.mstrCSV_Write_File_Name
        intPDF_Write_Status = gobjCommDB.mintCSV_Write_Status

        ' Status 0 means a file was chosen and shows message 29. 1, 2 and other values show
        ' messages 21, 22 and 20.
        Select Case intPDF_Write_Status
            '   0:ＯＫ
            Case 0
                With gobjCommDB
                    If .FncGET_MSG(29, 29) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(C_F印刷)
            Case 1
                '   1:担当者コード不正
                With gobjCommDB
                    If .FncGET_MSG(21, 21) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(C_F印刷)
            Case 2
                With gobjCommDB
                    If .FncGET_MSG(22, 22) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(C_F印刷)
            Case Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(C_F印刷)
        End Select

        ' The status goes back to the caller, which opens the print form only for 0.
        subPDFFile_Out = intPDF_Write_Status
        Exit Function

    End Function

End Class
