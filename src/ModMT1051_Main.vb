''' <summary>
''' Objects, settings and definition arrays shared by the launcher, the print-range dialog and the
''' output classes.
''' </summary>
Public Module ModMT1051_Main
#Region "構造体定義"
    '//項目定義 (1 record of the screen definition)
    Public Structure udt項目Data
        ''' <summary>
        ''' One record of the item definitions. The dialog tests show mstrMemo1 as the message for a
        ''' bad entry, and CopyFlag making the To box follow the From box.
        ''' </summary>
        Dim mstrName As String
        Dim mintFlag As Integer
        Dim mintKey As Integer
        Dim mintPosX As Integer
        Dim mintPosY As Integer
        Dim mintIndex As Integer
        Dim mintTabStop As Integer
        Dim mintHome As Integer
        Dim mintOrder As Integer
        Dim mintNoteFlag As Integer
        Dim mstrNoteContents As String
        Dim mintToTxtFlag As Integer
        Dim mlngInitFrom As Long
        Dim mlngInitTo As Long
        Dim mintNnsMaxByte As Integer
        Dim mintCopyFlag As Integer
        Dim mstrMemo1 As String
        Dim mstrMemo2 As String
    End Structure
    '//チェックボックス・ラジオボックス項目定義
    Public Structure udtボックス項目Data
        Dim mintFlag As Integer
        Dim mstrGbxNm As String
        Dim mintLocationX As Integer
        Dim mintLocationY As Integer
        Dim mintSizeWidth As Integer
        Dim mintSizeHeight As Integer
        Dim mblnchkNm1Flag As Boolean
        Dim mintchkNm1_X As Integer
        Dim mintchkNm1_Y As Integer
        Dim mstrchkNm1 As String
        Dim mblnchkNm2Flag As Boolean
        Dim mintchkNm2_X As Integer
        Dim mintchkNm2_Y As Integer
        Dim mstrchkNm2 As String
        Dim mblnchkNm3Flag As Boolean
        Dim mintchkNm3_X As Integer
        Dim mintchkNm3_Y As Integer
        Dim mstrchkNm3 As String
        Dim mblnchkNm4Flag As Boolean
        Dim mintchkNm4_X As Integer
        Dim mintchkNm4_Y As Integer
        Dim mstrchkNm4 As String
        Dim mblnchkNm5Flag As Boolean
        Dim mintchkNm5_X As Integer
        Dim mintchkNm5_Y As Integer
        Dim mstrchkNm5 As String
        Dim mblnchkNm6Flag As Boolean
        Dim mintchkNm6_X As Integer
        Dim mintchkNm6_Y As Integer
        Dim mstrchkNm6 As String
        Dim mblnchkNm1_Chk As Boolean
        Dim mblnchkNm2_Chk As Boolean
        Dim mblnchkNm3_Chk As Boolean
        Dim mblnchkNm4_Chk As Boolean
        Dim mblnchkNm5_Chk As Boolean
        Dim mblnchkNm6_Chk As Boolean
    End Structure
    '//帳票ヘッダー項目定義
    Public Structure udt帳票ヘッダー項目Data
        ''' <summary>
        ''' The report reads only the entry at index 1, using names 1 to 8 as column headings; a
        ''' blank name 7 becomes 数量 or 金額 according to gintRbnFlag1.
        ''' </summary>
        Dim mstrHeaderNm1, mstrHeaderNm2, mstrHeaderNm3, mstrHeaderNm4, mstrHeaderNm5 As String
        Dim mstrHeaderNm6, mstrHeaderNm7, mstrHeaderNm8, mstrHeaderNm9, mstrHeaderNm10 As String
        Dim mstrHeaderNm11, mstrHeaderNm12, mstrHeaderNm13, mstrHeaderNm14, mstrHeaderNm15 As String
        Dim mstrHeaderNm16, mstrHeaderNm17, mstrHeaderNm18, mstrHeaderNm19, mstrHeaderNm20 As String
        Dim mstrHeaderNm21, mstrHeaderNm22, mstrHeaderNm23, mstrHeaderNm24, mstrHeaderNm25 As String
        Dim mstrHeaderNm26, mstrHeaderNm27, mstrHeaderNm28, mstrHeaderNm29, mstrHeaderNm30 As String
    End Structure
    '//コマンドライン引数
    Public Structure udtCommandData
        Dim mstrCommand As String
    End Structure
    '//集計1行分
    Public Structure udtItemData
        Dim intTENPO As Integer
        Dim lngKyaku As Long
        Dim decUri As Decimal
    End Structure
#End Region
#Region "共通オブジェクト"
    Public gobjCommDB As New ClsCommDB
    Public gobjTenpo As New ClsTenpo
    Public gobjDbnri As New ClsDbnri
    Public gobjBunri As New ClsBunri
    Public gobjBumon As New ClsBumon
    Public gobjTanto As New ClsTanto
    Public gobjSiire As New ClsSiire
    Public gobjMaker As New ClsMaker
    Public gobjSyohn As New ClsSyohn
    Public gobjKmf As New ClsKmf
    Public gobjClass As New ClsClass
    Public gobjSname As New ClsSname
    Public gobjRegmf As New ClsRegmf
    Public gobjSystm As New ClsSystm
    Public gobjDM_Print As New ClsDM_Print
    Public gFrmMs_Get As New FrmMs_Get
    ''' <summary>
    ''' A single shared instance, so its parameter arrays keep their values from one ShowDialog to
    ''' the next until subPara_new clears them.
    ''' </summary>
    Public gFrm集計明細 As New Frm集計明細
    Public gFrmプリント範囲 As New Frmプリント範囲
    Public mcnnMate As New NpgsqlConnection

    ''' <summary>
    ''' The report reads each row by the columns TENPO, KYAKU, NAME, ADDR, TEL, K_TENPO, CHIKUNM,
    ''' URI and UDATE. Rows of one store must be adjacent, or the store heading is drawn again.
    ''' </summary>
    Public gdtbMain As New DataTable
    Public gdtbDm As New DataTable
    Public gdtbSname As New DataTable

    ''' <summary>
    ''' VB array bounds are upper bounds, so these hold 16, 3, 4, 5 and 6 entries.
    ''' </summary>
    Public gudt項目Data(15) As udt項目Data
    Public gudtチェックボックス項目Data(2) As udtボックス項目Data
    Public gudtラジオボックス項目Data(3) As udtボックス項目Data
    Public gudt帳票ヘッダー項目Data(4) As udt帳票ヘッダー項目Data
    Public gudtCommandData(5) As udtCommandData
    Public gItemData As udtItemData
#End Region
#Region "初期設定の写し"
    ''' <summary>
    ''' The company used by gFnc店舗名称取得 and by the aggregation query of Frm集計明細.
    ''' </summary>
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    ''' <summary>
    ''' After F8 writes a list, this holds the folder of the written file without a trailing
    ''' separator.
    ''' </summary>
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
    Public gintIniDMType As Integer
#End Region
#Region "プログラム共通"
    ''' <summary>
    ''' A yyyymmdd number; the report formats it with 0000/00/00, so 20261201 prints as 2026/12/01.
    ''' </summary>
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    Public gint期首 As Integer
    Public gint締日 As Integer
    Public gstrAPL_PATH As String
    Public gHeaderTitle As String = ""
    ''' <summary>
    ''' gintRbnFlag1 is 1 for quantity and 2 for amount; gintRbnFlag2 is 1 for 分類 scope and 2 for 部門
    ''' scope. Both are set from the dialog's first and third radio groups.
    ''' </summary>
    Public gintRbnFlag1 As Integer
    Public gintRbnFlag2 As Integer
    ''' <summary>
    ''' gintPrintType is 1 for the preview window, 2 for direct printing and 3 for PDF. A blank
    ''' gstrPrinterNm means the default printer, and Shift+F5 saves it.
    ''' </summary>
    Public gintPrintType As Integer
    Public gstrPrinterNm As String = ""
    Public gstrPGMID As String = "MT1051"
    Public gstrName As String = "お買上フォローリスト"
    Public gstrVER As String = "Ver 1.0.0"
    '//Ｆkeyの色
    Public gcolB表示 As Color = Color.LightSkyBlue
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.Wheat
    Public gcolFＣＳＶ As Color = Color.Black
#End Region

    '''<summary>
    '''店舗マスターから店舗名称を取得する
    '''</summary>
    Public Function gFnc店舗名称取得(ByVal intTenpo As Integer) As String
        ' Store names always come from the company in gintIni会社; the report calls this once for
        ' every store heading it draws.
        Return gobjTenpo.fnc店舗名称_get(gintIni会社, intTenpo)
    End Function
End Module
