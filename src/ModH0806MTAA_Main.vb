''' <summary>
''' Holds the process-wide state for a printing/report program: settings loaded from the
''' environment, range and check-box choices, shared master-data helper objects, forms and data
''' tables, all as public module members that any part of the program can read or change. Two lookup
''' functions sit on top of this state. gFnc店舗名称取得 resolves a store code through the print-range
''' form's store table. gFnc仕入先名称取得 resolves a supplier code either through that form or through the
''' supplier class, as gintNameGet selects.
''' </summary>
Module ModH0806MTAA_Main
    '------------------------------------------------------------------------------------------------------------------------
    'クラス名  : ModH0806MTAA_Main
    '------------------------------------------------------------------------------------------------------------------------

#Region "Common_変数定義"

    '   環境変数関連
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintIni複数起動 As Integer  '1:複数起動可
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer
    Public gintIniTotalPage As Integer
    Public gintSyohnTenpoLock As Integer

    Public gblnOrderByCD As Boolean     '並び順にCDを使用する
    Public gblnZanariOnly As Boolean    '残金のみ印字する

    '商品マスタオープン用
    Public gstrAPL_PATH As String
    Public gintSTART_Date As Integer    'NNS起動日付
    Public gintSTART_Time As Integer    'NNS起動時間

    Public gint期首 As Integer          '締日(期首の場合は、99)
    Public gint締日 As Integer          '締日(期首の場合は、99)
    Public gintPrintType As Integer     '0:企業別　1:店舗毎   2:伝票毎
    Public gdtbTaxDataTable As DataTable    'WELVOLOR_TaxMfから一括して取得しておいたテーブル
    Public gintMultipleTax As Integer
    Public gblnHasTaxKubn1 As Boolean   '税区分が「1:税込」の店がある=0

    Public gblnItemTenpo As Boolean
    Public gblnAllTenpo As Boolean

    ''' <summary>
    ''' A pair of string bounds for a range entry; both members are strings, so any numeric
    ''' comparison needs a conversion.
    ''' </summary>
    Structure FromToData
        Dim strFrom As String
        Dim strTo As String
    End Structure

    '各仕入先の締日範囲を保持する
    Structure Siiredata
        ''' <summary>
        ''' One row per supplier: code, start and end of its closing-date range, two tax settings,
        ''' name and kana.
        ''' </summary>
        Dim intSiire As Integer
        Dim intSime_DateS As Integer
        Dim intSime_DateE As Integer
        Dim intTaxKubn As Integer
        Dim intTaxComp As Integer
        Dim strNM As String
        Dim strKANA As String
    End Structure

    Structure UriData
        ''' <summary>
        ''' Single-slip record: date, store, sequence, slip and kind keys, then the decimal amounts
        ''' that make up a balance line.
        ''' </summary>
        Dim intDate As Integer
        Dim intTenpo As Integer
        Dim intSEQ As Integer
        Dim intDENP As Integer
        Dim intKubn As Integer
        Dim decSIIRE As Decimal
        Dim decHenpin As Decimal
        Dim decTax As Decimal
        Dim decSonota As Decimal
        Dim decHarai As Decimal
        Dim decZan_E As Decimal
    End Structure

    Public gItemData As UriData
    ''' <summary>
    ''' Declared without bounds, so it is Nothing until a ReDim sizes it; reading an element before
    ''' that throws.
    ''' </summary>
    Public gSiire_Item() As Siiredata
    Public gSiire_Max As Integer

    Public gblnTenpo_Item As Boolean
    Public gblnTenpo_All As Boolean
    Public gblnItem As Boolean

    ''' <summary>
    ''' In VB.NET both names take the trailing As Integer, so gintTenpo_S and gintTenpo_E are both
    ''' Integer.
    ''' </summary>
    Public gintTenpo_S, gintTenpo_E As Integer
    Public gintDispSort As Integer

    Public gdtmS_Date As Date
    Public gdtmE_Date As Date
    Public gintSimeDate As Integer          '現在の締日
    Public gintSyoiTenpo As Integer

    Public gHeaderTitle As String           '画面左上の帳票見出し

    Public gintNameGet As Integer           '名称取得方法(0:WELVOLOR_Sname,1:ms_siire)

    '帳票関連
    Public gintRbnFlag As Integer           '償却期間選択ラジオボタンインデックス
    Public gstrPrinterNm As String
    ''' <summary>
    ''' Starts as IntPtr.Zero until something assigns a handle.
    ''' </summary>
    Public gHandle As IntPtr

    '   複合簿別ソート用変数
    Structure 帳票ヘッダー項目
        ''' <summary>
        ''' Thirty header caption slots per row; gudt帳票ヘッダー項目Data(4) below gives five such rows.
        ''' </summary>
        Public mstrHeaderNm1 As String
        Public mstrHeaderNm2 As String
        Public mstrHeaderNm3 As String
        Public mstrHeaderNm4 As String
        Public mstrHeaderNm5 As String
        Public mstrHeaderNm6 As String
        Public mstrHeaderNm7 As String
        Public mstrHeaderNm8 As String
        Public mstrHeaderNm9 As String
        Public mstrHeaderNm10 As String
        Public mstrHeaderNm11 As String
        Public mstrHeaderNm12 As String
        Public mstrHeaderNm13 As String
        Public mstrHeaderNm14 As String
        Public mstrHeaderNm15 As String
        Public mstrHeaderNm16 As String
        Public mstrHeaderNm17 As String
        Public mstrHeaderNm18 As String
        Public mstrHeaderNm19 As String
        Public mstrHeaderNm20 As String
        Public mstrHeaderNm21 As String
        Public mstrHeaderNm22 As String
        Public mstrHeaderNm23 As String
        Public mstrHeaderNm24 As String
        Public mstrHeaderNm25 As String
        Public mstrHeaderNm26 As String
        Public mstrHeaderNm27 As String
        Public mstrHeaderNm28 As String
        Public mstrHeaderNm29 As String
        Public mstrHeaderNm30 As String
    End Structure
    Public mblnFromTo As Boolean     '開始終了入力:True,範囲指定:false

    Public gintRbn1_type As Integer
    Public gintRbn2_type As Integer
    Public gintRbn3_type As Integer

    Public gblnChk1_Flag1 As Boolean                '0:残高有り
    Public gblnChk1_Flag2 As Boolean                '1:全表示
    Public gblnChk1_Flag3 As Boolean
    Public gblnChk1_Flag4 As Boolean
    Public gblnChk1_Flag5 As Boolean
    Public gblnChk1_Flag6 As Boolean
    Public gblnChk1_Flag7 As Boolean
    Public gblnChk1_Flag8 As Boolean

    Public gblnChk2_Flag1 As Boolean
    Public gblnChk2_Flag2 As Boolean
    Public gblnChk2_Flag3 As Boolean
    Public gblnChk2_Flag4 As Boolean
    Public gblnChk2_Flag5 As Boolean
    Public gblnChk2_Flag6 As Boolean
    Public gblnChk2_Flag7 As Boolean
    Public gblnChk2_Flag8 As Boolean

    Public gblnChk3_Flag1 As Boolean
    Public gblnChk3_Flag2 As Boolean
    Public gblnChk3_Flag3 As Boolean
    Public gblnChk3_Flag4 As Boolean
    Public gblnChk3_Flag5 As Boolean
    Public gblnChk3_Flag6 As Boolean
    Public gblnChk3_Flag7 As Boolean
    Public gblnChk3_Flag8 As Boolean

#End Region

#Region " フォーム宣言 "
    '商品マスタ関連
    Public gstrName As String = "WELVOLOR_MATE"
    Public gstrVER As String = ""
    Public gstrPGMID As String = "H0806MTA"
    ''' <summary>
    ''' Created at module start-up but not opened; a connection string must be set and Open called
    ''' before any command runs on it.
    ''' </summary>
    Public mcnnMate As Oracle.DataAccess.Client.OracleConnection = New Oracle.DataAccess.Client.OracleConnection

    ''' <summary>
    ''' These instances are built the first time the module is touched and are shared by every
    ''' caller, so state left in one (for example gobjSiire.mudtSIIRE) is seen by the next user.
    ''' </summary>
    Public gobjCommDB As New clsCommDB.mclsCommDB
    Public gobjTenpo As New clsTENPO.mclsTENPO
    Public gobjBumon As New clsBUMON.mclsBUMON
    Public gobjSystm As New clsSYSTM.mclsSYSTM
    Public gobjSiire As New clsSIIRE.mclsSIIRE
    Public gobjSyohn As New clsSYOHN.mclsSYOHN
    Public gobjSname As New clsSNAME.mclsSNAME
    Public gobjTaxMF As New clsTAXMF.mclsTAXMF
    Public gobjTax As New cls共通.mclsTAX
    Public gobjPassWord As New cls共通.mFrmPassWord
    Public gobj日付管理 As New cls共通.mCls日付管理
    Public gFrmMs_Get As New frmMASTER_GET.mfrmMASTER_GET
    Public gFrm買掛売掛明細 As New Frm買掛売掛明細.mFrm買掛売掛明細
    Public gFrmプリント範囲 As New Frmプリント範囲.mFrmプリント範囲
    Public gobj画面 As New cls画面.mcls画面

    ''' <summary>
    ''' Four output modes (display, immediate print, PDF, CSV), each with a saturated gcolF colour
    ''' and a pale gcolB colour of the same hue.
    ''' </summary>
    Public gcolF表示 As System.Drawing.Color = Color.FromArgb(40, 255, 40)
    Public gcolF即印字 As System.Drawing.Color = Color.FromArgb(255, 130, 0)
    Public gcolFＰＤＦ As System.Drawing.Color = Color.FromArgb(255, 0, 130)
    Public gcolFＣＳＶ As System.Drawing.Color = Color.FromArgb(0, 130, 255)
    Public gcolB表示 As System.Drawing.Color = Color.FromArgb(190, 255, 190)
    Public gcolB即印字 As System.Drawing.Color = Color.FromArgb(255, 255, 190)
    Public gcolBＰＤＦ As System.Drawing.Color = Color.FromArgb(255, 190, 255)
    Public gcolBＣＳＶ As System.Drawing.Color = Color.FromArgb(190, 255, 255)

    ''' <summary>
    ''' Empty tables; columns and rows come only from whatever later fills them.
    ''' </summary>
    Public gdtbMain As New DataTable
    Public gdtbTenpo As New DataTable
    Public gdtbDbnri As New DataTable
    Public gdtbBunri As New DataTable
    Public gdtbBumon As New DataTable
    Public gdtbSiire As New DataTable
    Public gdtbMaker As New DataTable
    Public gdtbTanto As New DataTable
    Public gdtbSyohn As New DataTable
    Public gdtbKmf As New DataTable
    Public gdtbClass As New DataTable

    Public dtbSiire As New DataTable

    ''' <summary>
    ''' VB array bounds are upper indexes, so (20) holds 21 elements, 0 through 20; the same applies
    ''' to every array declared below.
    ''' </summary>
    Public gPara基本明細(20) As Frm買掛売掛明細.mFrm買掛売掛明細.基本項目
    Public gpara明細明細(12) As Frm買掛売掛明細.mFrm買掛売掛明細.明細項目
    Public gpara取得明細(50) As Frm買掛売掛明細.mFrm買掛売掛明細.取得項目
    Public gparaソート明細(5) As Frm買掛売掛明細.mFrm買掛売掛明細.ソート項目

    Public gudtCommandData(5) As Frmプリント範囲.mFrmプリント範囲.Command項目
    Public gudt帳票ヘッダー項目Data(4) As 帳票ヘッダー項目
    Public gudtチェックボックス項目Data(2) As Frmプリント範囲.mFrmプリント範囲.チェックボックス項目
    Public gudtラジオボックス項目Data(3) As Frmプリント範囲.mFrmプリント範囲.チェックボックス項目
    Public gudt項目Data(20) As Frmプリント範囲.mFrmプリント範囲.項目
    ''' <summary>
    ''' A separate instance from gobj日付管理, so state set on one is not seen through the other.
    ''' </summary>
    Public g日付管理 As New cls共通.mCls日付管理

#End Region

    ''' <summary>
    ''' Returns "" unless a name is found. A hit in the form's store table returns its NM column. A
    ''' miss returns message text 87 when that message can be read, and stays "" otherwise. For
    ''' example, code 5 with a matching row named "A" gives "A".
    ''' </summary>
    Public Function gFnc店舗名称取得(intCd As Integer) As String

        gFnc店舗名称取得 = ""

        With gFrmプリント範囲

            ' Uses the form's own gdtbTenpo, not this module's table. Rows.Find matches intCd
            ' against the table's PrimaryKey and throws MissingPrimaryKeyException if none is set.
            Dim foundRow = .gdtbTenpo.Rows.Find(intCd)

            If foundRow Is Nothing Then
                ' If FncGET_MSG returns False, the function result stays "".
                If gobjCommDB.FncGET_MSG(87, 87) Then       '該当コードで修正
                    gFnc店舗名称取得 = gobjCommDB.mstrMsg_1
                End If
            Else
                gFnc店舗名称取得 = foundRow("NM").ToString
            End If

        End With

    End Function

    ''' <summary>
    ''' Picks the lookup source from gintNameGet: 0 goes through the print-range form, 1 goes
    ''' through the supplier class. Any other value skips both cases and returns "".
    ''' </summary>
    Public Function gFnc仕入先名称取得(intCd As Integer) As String

        gFnc仕入先名称取得 = ""

        Select Case gintNameGet
            Case 0      'WELVOLOR_Sname
                With gFrmプリント範囲

                    ' Forces the form's item-7 flag to 1 for the duration of fncSiire_Nm_Get,
                    ' because the flag is shared form state that the call can read.
                    .gudt項目Data(7).mintFlag = 1

                    gFnc仕入先名称取得 = .fncSiire_Nm_Get(intCd)

                    ' Afterwards the flag is set from this module's gudt項目Data(7), not from the
                    ' value the form held before the call.
                    .gudt項目Data(7).mintFlag = gudt項目Data(7).mintFlag

                End With
            Case 1      'ms_siire
                With gobjSiire
                    ' Clearing first keeps keys or results from an earlier lookup on the shared
                    ' gobjSiire from mixing into this one; the search key is company plus code in
                    ' slot 0.
                    .sub_Clear_All()
                    .mudtSIIRE(0).mintKAISYA = gintIni会社
                    .mudtSIIRE(0).mintCD = intCd
                    If .fnc仕入先_get() = True Then
                        ' The value returned is the kana field of the matched supplier. When
                        ' fnc仕入先_get reports no match, the result stays "".
                        gFnc仕入先名称取得 = .mudtSIIRE(0).mstrKANA
                    End If
                End With
        End Select

    End Function

End Module
