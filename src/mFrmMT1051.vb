' Ranks customers by their purchases. Load reads the settings and a comma-separated screen
' definition. The modal range dialog gFrmプリント範囲 then raises events that land in this form's
' handlers. Each output key fills the parameters of gFrm集計明細, shows it, and folds its
' gudtOutTable_1 rows into one of two tables, summing quantity or amount into URI: gdtbMain (one
' row per store and customer) or gdtbDm (one row per customer). The totals are cut to the dialog's
' range, sorted by URI descending, limited to a top-N count, and passed to the report form, the
' CSV writer or gobjDM_Print. Load must finish before Shown, because Shown and every handler read
' the module tables, definition arrays and helper objects that Load connects and fills.
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.xml.serialization
Imports MT1051.ModMT1051_Main

''' <summary>
''' Hidden launcher form: the designer gives it a tiny size and keeps it out of the taskbar. It
''' stays enabled, as Mono does not close a disabled form. Load sets up the database and shared
''' objects. Shown hands the screen definitions to
''' gFrmプリント範囲 and opens it modally; when that dialog returns, this form closes and the program
''' ends.
''' </summary>
Public Class mFrmMT1051
#Region "グローバル変数定義"
    ''' <summary>
    ''' True only when Load opened the connection itself. FormClosed then closes it. When Load
    ''' reuses a connection that is already open, this stays False and the connection is left as it
    ''' was.
    ''' </summary>
    Private mblnDBOpen As Boolean                   '//DBOpenフラグ
    ''' <summary>
    ''' Relative path that starts with a backslash, so it is appended straight to the startup
    ''' folder. Shown also copies it to the dialog.
    ''' </summary>
    Private mstr画面定義_File As String = "\INI\MT1051_お買上フォローリスト.xml"      '//xml画面定義ファイル名取得
    ''' <summary>
    ''' Full path, built at the start of subXml_画面定義_Read. subXML_NoFile writes the default file to
    ''' this same path, so the read must set it before the defaults are written.
    ''' </summary>
    Private mstrXml画面定義_File As String          '//xml画面定義ファイル
    ''' <summary>
    ''' Shift_JIS is used for both reading and writing, so a file written from the defaults reads
    ''' back with the same encoding.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Holds one comma-separated record per screen item. subXml_to_項目Data splits them into the
    ''' shared definition arrays, and Shown reads Xmlプリンター directly.
    ''' </summary>
    Public mXml画面定義 As XmlData = New XmlData
    ''' <summary>
    ''' Serializes the public fields of XmlData as XML elements. The same serializer reads an
    ''' existing file and writes the default one.
    ''' </summary>
    Private serializer As New _
    System.Xml.Serialization.XmlSerializer(GetType(XmlData))
    ''' <summary>
    ''' Row count returned by the last aggregation run, counted before the amount filter and the
    ''' top-N cut. The output handlers skip printing when it is zero. It is also forced to zero when
    ''' the top-N box holds 0.
    ''' </summary>
    Private mdecRec_Cnt As Decimal = 0
    Private mdecRec_Cnt_M As Decimal = 0
    Private mdecRec_Cnt_T As Decimal = 0
    Private mTxtBox As NnsTextBox.NnsTextBox        '//変換Textbox
    Private mintTag As Integer                      '//Textbox TAG
    ''' <summary>
    ''' Command-line text captured in Load. subXml_to_項目Data splits it on commas into
    ''' gudtCommandData slots 1 to 5.
    ''' </summary>
    Private mstrCommand As String                   '//Command

#End Region
#Region "Xml定義"
    '//Xml定義
    Public Structure XmlData                        'Xml保存用構造体
        ''' <summary>
        ''' Each field holds one comma-separated record, and field 0 of every record is a
        ''' placeholder that the converters skip. Item records carry 19 fields: label, flag, key,
        ''' position, index, tab stop, home, order, note flag, note text, to-box flag, initial
        ''' range, max byte, copy flag and two memos.
        ''' </summary>
        Dim Xml名称 As String
        Dim Xmlタイトル As String
        Dim Xml店舗 As String
        Dim Xml年月 As String
        Dim Xml日付 As String
        Dim Xml大分類 As String
        Dim Xml分類 As String
        Dim Xml部門 As String
        Dim Xml仕入先 As String
        Dim Xmlメーカー As String
        Dim Xml商品 As String
        Dim Xml得意先 As String
        Dim Xml担当者 As String
        Dim Xmlクラス As String
        Dim Xml委託 As String
        Dim Xmlレポート As String
        Dim Xmlレジ As String
        ''' <summary>
        ''' Check and radio records carry 31 fields: flag, group box caption, location and size,
        ''' then six groups of flag, X, Y and caption that end at index 30.
        ''' </summary>
        Dim Xmlチェック1 As String
        Dim Xmlチェック2 As String
        Dim Xmlラジオ1 As String
        Dim Xmlラジオ2 As String
        Dim Xmlラジオ3 As String
        ''' <summary>
        ''' Report header records map fields 1 to 30 onto mstrHeaderNm1 to 30, so each record needs
        ''' at least 31 comma-separated parts or the conversion throws.
        ''' </summary>
        Dim Xml帳票ヘッダーA As String
        Dim Xml帳票ヘッダーB As String
        Dim Xml帳票ヘッダーC As String
        Dim Xml帳票ヘッダーD As String
        ''' <summary>
        ''' An empty value leaves header slot 11 unchanged in Shown, and gstrPrinterNm becomes
        ''' empty.
        ''' </summary>
        Dim Xmlプリンター As String               '//プリンター
    End Structure

#End Region
#Region "定数定義"
    ''' <summary>
    ''' Function-key numbers. They index the CntFP arrays and the dialog's Fkey array, and the
    ''' dialog passes them back as the argument of gFrmプリント範囲_Out.
    ''' </summary>
    Const C_F終了 = 1
    Const C_F中止 = 3
    Const C_F印刷 = 5
    Const C_F即印刷 = 6
    Const C_FＰＤＦ As Integer = 7
    Const C_FＣＳＶ As Integer = 8
    Const C_FＤＭ = 9
    Const C_F実行 = 12
    Const C_F担当 = 13
    Const C_F設定 = 17
    ''' <summary>
    ''' Indexes into gudt項目Data.
    ''' </summary>
    Const C_店舗 = 1
    ''' <summary>
    ''' C_担当者変更 sits apart from the sequence and is not referenced in this file.
    ''' </summary>
    Const C_年月 = 2
    Const C_日付 = 3
    Const C_大分 = 4
    Const C_分類 = 5
    Const C_部門 = 6
    Const C_仕入先 = 7
    Const C_メーカー = 8
    Const C_商品 = 9
    Const C_得意先 = 10
    Const C_担当者 = 11
    Const C_担当者変更 = 91
    Const C_クラス = 12
    Const C_委託 = 13
    Const C_レポート = 14
    Const C_レジ = 15
    ''' <summary>
    ''' Checkbox, radio and header indexes address their own arrays, so reusing 1 to 4 does not
    ''' clash with the item indexes above.
    ''' </summary>
    Const C_チェック1 = 1
    Const C_チェック2 = 2
    Const C_ラジオ1 As Integer = 1
    Const C_ラジオ2 As Integer = 2
    Const C_ラジオ3 As Integer = 3
    Const C_ヘッダー1 = 1
    Const C_ヘッダー2 = 2
    Const C_ヘッダー3 = 3
    Const C_ヘッダー4 = 4
    Const C_基本 = 0
    Const C_バラ = 1
#End Region
#Region "初期処理関連"
    '''<summary>
    '''メインメソッド
    '''</summary>
    '''<remarks></remarks>
    <STAThread()> _
    Public Shared Sub Main()
        ' The form's Load and Shown events drive the whole run. When this form closes,
        ' Application.Run returns and the process ends.
        System.Windows.Forms.Application.Run(New mFrmMT1051)
    End Sub


    '''<summary>
    '''Form Close時の処理
    '''</summary>
    '''<remarks></remarks>
    Private Sub mFrmMT1051_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        '//共通クラス Update
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        ' These three values go back into the common settings object before psb共通終了 runs, so that
        ' call sees this run's operator, level and last CSV folder. Format pads the operator
        ' number, so 42 becomes "00042".
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast
        '//DB切断
        gobjCommDB.psb共通終了()

        ' A connection that Load did not open is left open here.
        If mblnDBOpen Then
            gobjCommDB.mcnnMate.Close()
        End If

        ' After these references are cleared no helper can be used, which is why the failure paths
        ' in Load and in the definition reader stop with End instead of closing the form.
        gobjCommDB = Nothing

        '//各Class解除
        gobjTenpo = Nothing
        gobjDbnri = Nothing
        gobjBunri = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSiire = Nothing
        gobjMaker = Nothing
        gobjRegmf = Nothing
        gobjSystm = Nothing
        gobjClass = Nothing
        gobjSname = Nothing
        gobjDM_Print = Nothing
        gFrmMs_Get = Nothing
        gFrm集計明細 = Nothing
        gFrmプリント範囲 = Nothing

    End Sub
    '''<summary>
    '''Form Load時の処理
    '''</summary>
    '''<remarks></remarks>
    Private Sub mFrmMT1051_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim intRtn As Integer

        '//パス取得
        gstrAPL_PATH = Application.StartupPath
        ' The startup folder must reach the common class before pfc共通開始 runs.
        gobjCommDB.mstrPATH = gstrAPL_PATH
        '//共通クラス初期処理
        If Not gobjCommDB.pfc共通開始() Then
            ' End stops the process at once, without running FormClosed or reaching Shown.
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If
        '//DB接続
        If mcnnMate.State = ConnectionState.Closed Then
            If Not gobjCommDB.pfcDBOpen() Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If
            '//DB設定
            ModMT1051_Main.mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True
        Else
            gobjCommDB.mcnnMate = ModMT1051_Main.mcnnMate
            mblnDBOpen = False

        End If
        '//各Classに接続をコピー
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        gobjDbnri.mcnnMate = gobjCommDB.mcnnMate
        gobjBunri.mcnnMate = gobjCommDB.mcnnMate
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjSiire.mcnnMate = gobjCommDB.mcnnMate
        gobjMaker.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjKmf.mcnnMate = gobjCommDB.mcnnMate
        gobjClass.mcnnMate = gobjCommDB.mcnnMate
        gobjSname.mcnnMate = gobjCommDB.mcnnMate
        gobjRegmf.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate

        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
        gFrm集計明細.gcnnMate = gobjCommDB.mcnnMate

        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate
        '//Class設定
        gobjTenpo.mobjcommDB = gobjCommDB
        gobjDbnri.mobjcommDB = gobjCommDB
        gobjBunri.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSiire.mobjcommDB = gobjCommDB
        gobjMaker.mobjcommDB = gobjCommDB
        gobjRegmf.mobjcommDB = gobjCommDB
        gobjSystm.mobjcommDB = gobjCommDB
        gobjSyohn.mobjcommDB = gobjCommDB
        gobjKmf.mobjcommDB = gobjCommDB
        gobjClass.mobjcommDB = gobjCommDB
        gobjSname.mobjcommDB = gobjCommDB
        gobjDM_Print.mobjcommdb = gobjCommDB
        gFrmプリント範囲.gobjCommDB = gobjCommDB
        '//スタート日付時間取得
        Call gobjCommDB.pfcGetSysdate()
        ' The start date and time come from the database system date fetched just above.
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        ' Copies the settings into module globals. The rest of the program reads these globals,
        ' and FormClosed writes three of them back.
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintInt複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        '//メモリープリントの設定
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日
        gintIniTotalPage = gobjCommDB.Xml初期設定.XmlTotalPage
        ' DM type, later handed to gobjDM_Print in subDM出力処理.
        gintIniDMType = gobjCommDB.Xml初期設定.XmlDMType
        '//コマンドライン
        mstrCommand = Command()
        '//
        subXml_画面定義_Read()
        '//システムマスター取得
        Call gobjSystm.subシステム_Clear_All()
        ' The command line was captured before the screen definition was read, because that reader
        ' ends by splitting mstrCommand. The system master is cleared, keyed by the configured
        ' company in record 0, and fetched. Record 0 then supplies the fiscal start and closing
        ' day.
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        intRtn = gobjSystm.fncシステム_get()
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME
        ' Builds the columns and primary keys of gdtbMain, gdtbDm and gdtbSname. Rows.Find in the
        ' output handlers needs those keys. subGetSnameNM adds columns without clearing them
        ' first, so this sequence runs once.
        subMainDataTable_Set()
        subDmDataTable_Set()
        subGetSnameNM()


    End Sub
    ''' <summary>
    ''' Raised by the dialog after it is shown. When a fixed store is configured (anything but
    ''' 99999), the store item's to-box flag is cleared and the year-month text is selected.
    ''' </summary>
    Private Sub gFrmプリント範囲_ShownGo()
        If gintIni処理店舗 <> 99999 Then
            gFrmプリント範囲.gudt項目Data(C_店舗).mintToTxtFlag = 0
            gFrmプリント範囲.txt年月From.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' Wires the dialog events, hands over the definition arrays, fills the header and key bar,
    ''' sets default checks, applies the command argument, and then blocks in ShowDialog. Closing
    ''' this form afterwards ends the program.
    ''' </summary>
    Private Sub FrmMT1051_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim intCnt As Integer

        With gFrmプリント範囲
            ' The dialog raises these events and this form handles them, so all data work happens
            ' here while the dialog stays modal. The Out event carries the function-key number.
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            '//親FrmのXmlから子FrmにＸｍｌ定義をコピー
            .mstr画面定義_File = Me.mstr画面定義_File
            '//Command項目
            ReDim .gudtCommandData(gudtCommandData.Length)
            ' Arrays are reference types, so after this assignment the dialog and the module share
            ' one array and each side sees element changes made by the other. The array from the
            ' ReDim above is replaced by this assignment.
            .gudtCommandData = gudtCommandData
            '//チェックボックス項目
            ReDim .gudtチェックボックス項目Data(gudtチェックボックス項目Data.Length)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data
            '//ラジオボックス項目
            ReDim .gudtラジオボックス項目Data(gudtラジオボックス項目Data.Length)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data
            '//項目定義
            ReDim .gudt項目Data(gudt項目Data.Length)
            .gudt項目Data = gudt項目Data
            '//HeaderTitle
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd
            .Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")
            '//ヘッダー設定
            .CntHP.mcntHP_Init()
            ' Header slots 0 to 8 hold title, name, version and the labelled store, terminal and
            ' operator numbers.
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_NAME(1) = gstrName
            .CntHP.mcntHP_NAME(2) = gstrVER
            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            ' "####0" prints the number without padding, so store 3 shows as "3". Slot 8 is later
            ' rewritten with zero padding.
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")
            ' A configured printer name overwrites header slot 11.
            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If
            .CntHP.mcntHP_Disp()
            '//Ｆkey設定
            .CntFP.mcntFP_Init()
            ' For each key, the index is the key number: enable flag, label, button text and
            ' colors.
            .CntFP.mcntFPintF_FUNC(0) = True
            .CntFP.mcntFPintF_FUNC(C_F終了) = True
            .CntFP.mcntFPstrL_NAME(C_F終了) = "F1"
            .CntFP.mcntFPstrB_NAME(C_F終了) = "終了"
            .CntFP.mcntFPcolBColor(C_F終了) = Color.LightCoral
            .CntFP.mcntFPcolFColor(C_F終了) = Color.Black
            ' Stop starts disabled in the bar's flags. It is still forced on in the Fkey array
            ' further down.
            .CntFP.mcntFPintF_FUNC(C_F中止) = False
            .CntFP.mcntFPstrL_NAME(C_F中止) = "F3"
            .CntFP.mcntFPstrB_NAME(C_F中止) = "中止"
            .CntFP.mcntFPcolBColor(C_F中止) = Color.LightPink
            .CntFP.mcntFPcolFColor(C_F中止) = Color.Red
            .CntFP.mcntFPintF_FUNC(C_F印刷) = True
            .CntFP.mcntFPstrL_NAME(C_F印刷) = "F5"
            .CntFP.mcntFPstrB_NAME(C_F印刷) = "表示"
            .CntFP.mcntFPcolBColor(C_F印刷) = gcolB表示
            .CntFP.mcntFPcolFColor(C_F印刷) = gcolF表示
            .CntFP.mcntFPintF_FUNC(C_F即印刷) = True
            .CntFP.mcntFPstrL_NAME(C_F即印刷) = "F6"
            .CntFP.mcntFPstrB_NAME(C_F即印刷) = "即印字"
            .CntFP.mcntFPcolBColor(C_F即印刷) = gcolB即印字
            .CntFP.mcntFPcolFColor(C_F即印刷) = gcolF即印字
            .CntFP.mcntFPintF_FUNC(C_FＰＤＦ) = True
            .CntFP.mcntFPstrL_NAME(C_FＰＤＦ) = "F7"
            .CntFP.mcntFPstrB_NAME(C_FＰＤＦ) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(C_FＰＤＦ) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(C_FＰＤＦ) = gcolFＰＤＦ
            .CntFP.mcntFPintF_FUNC(C_FＣＳＶ) = True
            .CntFP.mcntFPstrL_NAME(C_FＣＳＶ) = "F8"
            .CntFP.mcntFPstrB_NAME(C_FＣＳＶ) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(C_FＣＳＶ) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(C_FＣＳＶ) = gcolFＣＳＶ

            ' DM reuses the CSV colors.
            .CntFP.mcntFPintF_FUNC(C_FＤＭ) = True
            .CntFP.mcntFPstrL_NAME(C_FＤＭ) = "F9"
            .CntFP.mcntFPstrB_NAME(C_FＤＭ) = "ＤＭ"
            .CntFP.mcntFPcolBColor(C_FＤＭ) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(C_FＤＭ) = gcolFＣＳＶ

            ' Keys 13 and 17 are disabled in the bar's flags but are set True in the Fkey array
            ' below.
            .CntFP.mcntFPintF_FUNC(C_F担当) = False
            .CntFP.mcntFPstrL_NAME(C_F担当) = "F1 "
            .CntFP.mcntFPstrB_NAME(C_F担当) = "担当者"
            .CntFP.mcntFPcolBColor(C_F担当) = Color.LightGray
            .CntFP.mcntFPcolFColor(C_F担当) = Color.Black
            .CntFP.mcntFPintF_FUNC(C_F設定) = False
            .CntFP.mcntFPstrL_NAME(C_F設定) = "F5 "
            .CntFP.mcntFPstrB_NAME(C_F設定) = "設定"
            .CntFP.mcntFPcolBColor(C_F設定) = Color.LightGray
            .CntFP.mcntFPcolFColor(C_F設定) = Color.Black

            ' Copies the enable flags of keys 1 to 24 into the dialog's Fkey array before the
            ' first bar display.
            For intCnt = 1 To 24
                .Fkey(intCnt) = .CntFP.mcntFPintF_FUNC(intCnt)
            Next
            .CntFP.cntsubFP_Disp(1)
            .mblnChk_Cancel = False
            '//ヘッダー設定
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()

            ' These keys are forced on before subFkey_Function applies the Fkey array. Key 9 keeps
            ' the value copied in the loop above.
            .Fkey(C_F終了) = True
            .Fkey(C_F中止) = True
            .Fkey(C_F印刷) = True
            .Fkey(C_F即印刷) = True
            .Fkey(C_FＰＤＦ) = True
            .Fkey(C_FＣＳＶ) = True
            .Fkey(C_F担当) = True
            .Fkey(C_F設定) = True
            .subFkey_Function()
            ' Initial states are set before the dialog shows. fnc実行条件チェック later refuses any output
            ' when both chk1_1 and chk1_2 are unchecked.
            .gudtチェックボックス項目Data(C_チェック1).mblnchkNm1_Chk = True
            .gudtチェックボックス項目Data(C_チェック1).mblnchkNm2_Chk = True
            ' Option 1 of radio groups 1 and 3 starts selected.
            .gudtラジオボックス項目Data(C_ラジオ1).mblnchkNm1_Chk = True
            .gudtラジオボックス項目Data(C_ラジオ3).mblnchkNm1_Chk = True
            ' Runs after the defaults so the command argument can choose a radio group 2 option.
            Call subCommand_処理()
            ' Blocks until the dialog closes, which the F1 handler triggers. Closing this form
            ' then runs FormClosed, and Application.Run returns.
            .ShowDialog()
            Me.Close()
        End With

    End Sub
    ''' <summary>
    ''' Acts only when radio group 2's definition flag is 1, and the default record sets it to 0.
    ''' The first command-line part selects option 1 to 6, and anything else selects option 6. For
    ''' example, "3" selects option 3, while "abc", "0" or "9" select option 6.
    ''' </summary>
    Private Sub subCommand_処理()
        With gFrmプリント範囲
            If .gudtラジオボックス項目Data(C_ラジオ2).mintFlag = 1 Then
                ' In VB string comparison an empty string equals Nothing. A run with no arguments
                ' stores "" in slot 1 and so lands here.
                If gudtCommandData(1).mstrCommand = Nothing Then
                    .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True
                ElseIf Not IsNumeric(gudtCommandData(1).mstrCommand) Then
                    .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True
                ElseIf CInt(gudtCommandData(1).mstrCommand) = 0 Then
                    .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True
                Else
                    Select Case CInt(gudtCommandData(1).mstrCommand)
                        Case 1
                            .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm1_Chk = True
                        Case 2
                            .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm2_Chk = True
                        Case 3
                            .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm3_Chk = True
                        Case 4
                            .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm4_Chk = True
                        Case 5
                            .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm5_Chk = True
                        Case 6
                            .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True
                        Case Else
                            .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True
                    End Select
                End If
            End If
        End With
    End Sub


    ''' <summary>
    ''' Loads the screen definition from the startup folder, or writes the defaults when the file is
    ''' missing. Parsing runs inside the Try, so a record with too few fields or a non-numeric value
    ''' is handled as a read failure: message 90 is shown and the program ends.
    ''' </summary>
    Private Sub subXml_画面定義_Read()
        Dim srSJIS_Read As StreamReader


        ' The startup folder plus the relative path gives the file inside the INI subfolder.
        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File

        If File.Exists(mstrXml画面定義_File) Then

            srSJIS_Read = New StreamReader(mstrXml画面定義_File, Shift_JIS)
            Try
                mXml画面定義 = serializer.Deserialize(srSJIS_Read)
                srSJIS_Read.Close()
                '//XML定義データデータセット
                subXml_to_項目Data()
            Catch ex As Exception
                With gobjCommDB
                    ' FncGET_MSG returns True when the message number is found and leaves its text
                    ' in mstrMsg_1. Every message display in this form follows this pattern.
                    If .FncGET_MSG(90, 90) Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                srSJIS_Read.Close()
                '//例外が発生した時の処理
                ' End stops the process at once, as Load's other failures do: a Close here would
                ' run FormClosed, which releases the objects that Load and Shown still use.
                End
            End Try
        Else
            '//XML定義データが無い時デフォルト値を設定
            Call subXML_NoFile()
            subXml_to_項目Data()
        End If

    End Sub
    ''' <summary>
    ''' Fills every record with built-in values and writes them to the definition path, overwriting
    ''' any existing file. The next start then reads the file instead of these literals.
    ''' </summary>
    Private Sub subXML_NoFile()
        '//初期値設定
        mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          " & _
        ",ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      " & _
        ",Meno2             ,"
        ' Title record. Its Memo1 field (index 17) becomes the window and header title.
        mXml画面定義.Xmlタイトル = "Dummy,           ,0001,000,0000,0000,0000,0000,0999,00000,0000,                      " & _
        ",000000000,0000000000000,0000000000000,0000000000,00000000,お 買 上 げ フ ォ ロ ー リ ス ト                           " & _
        ",                  ,"
        ' Splitting this record gives the label "店舗コード*:   " with its padding, flag 1, key 3, X
        ' 220, Y 124 and initial range 0 to 99999. The max byte count is 5.
        mXml画面定義.Xml店舗 = "Dummy,店舗コード*:   ,0001,003,0220,0124,0001,0001,0003,00001,0000,店舗                  " & _
        ",000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   " & _
        ",                  ,"
        mXml画面定義.Xml年月 = "Dummy,基準年月*:     ,0001,000,0220,0176,0002,0001,0900,00000,0002,年月                  " & _
        ",000000000,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   " & _
        ",                  ,"
        mXml画面定義.Xml日付 = "Dummy,基準日付*:     ,0001,001,0220,0202,0003,0001,0900,00000,0002,日付                  " & _
        ",000000001,0000000000000,0000099999999,0000000007,00000000,日付を設定してください。                                   " & _
        ",                  ,"
        ' The flag field 0000 makes the large-category item mintFlag 0, so sub集計明細_共通項目作成 sets no
        ' range for it. Supplier, maker, customer, operator, class and register records also carry
        ' 0000.
        mXml画面定義.Xml大分類 = "Dummy,大分類*:     ,0000,004,0220,0234,0000,0001,0007,00000,0000,大分類                " & _
        ",000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   " & _
        ",                  ,"
        mXml画面定義.Xml分類 = "Dummy,分類*:         ,0001,005,0220,0482,0006,0001,0006,00000,0000,分類                  " & _
        ",000000000,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     " & _
        ",                  ,"
        mXml画面定義.Xml部門 = "Dummy,部門*:         ,0001,006,0220,0482,0007,0001,0005,00001,0000,部門                  " & _
        ",000000000,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     " & _
        ",                  ,"
        mXml画面定義.Xml仕入先 = "Dummy,仕入先*:     ,0000,007,0220,0386,0000,0001,0008,00001,0000,仕入先                " & _
        ",000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               " & _
        ",                  ,"
        mXml画面定義.Xmlメーカー = "Dummy,メーカー*: ,0000,008,0220,0234,0000,0001,0009,00001,0000,メーカー              " & _
        ",000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       " & _
        ",                  ,"
        mXml画面定義.Xml商品 = "Dummy,商品*:         ,0001,010,0220,0482,0008,0001,0101,00001,0000,商品　　              " & _
        ",000000000,0000000000000,0999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           " & _
        ",                  ,"
        mXml画面定義.Xml得意先 = "Dummy,得意先*:     ,0000,012,0220,0554,0000,0001,0022,00001,0000,得意先　              " & _
        ",000000001,0000000000000,0999999999999,0000000013,00000001,得意先を設定してください。　０－９９９９９９９９９         " & _
        ",                  ,"
        mXml画面定義.Xml担当者 = "Dummy,担当者*:   　,0000,011,0220,0234,0000,0001,0014,00001,0000,担当者　　            " & _
        ",000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         " & _
        ",                  ,"
        mXml画面定義.Xmlクラス = "Dummy,クラス*:   　,0000,009,0220,0498,0000,0001,0023,00001,0000,クラス　　            " & _
        ",000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   " & _
        ",                  ,"
        ' This item's From box is read as the top-N count by the print, DM and output routines.
        ' Its initial range allows 0 to 999.
        mXml画面定義.Xml委託 = "Dummy,上位何名 :   　,0001,019,0220,0372,0005,0001,0999,00001,0000,委託　　　            " & _
        ",000000000,0000000000000,0000000000999,0000000003,00000001,抽出順位を設定してください。　０－９９９  　　       　　　" & _
        ",                  ,"
        ' This item's From and To boxes bound URI, the summed quantity or amount, in both print
        ' routines.
        mXml画面定義.Xmlレポート = "Dummy,売上金額 : ,0001,015,0220,0322,0004,0001,0999,00001,0000,レポート　            " & _
        ",000000001,0000000000000,0000099999999,0000000008,00000001,数量／金額を設定してください。　０－９９９９９９９９       " & _
        ",                  ,"
        mXml画面定義.Xmlレジ = "Dummy,レジ番号 :     ,0000,020,0220,0480,0000,0001,0999,00001,0000,レジ番号　            " & _
        ",000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 " & _
        ",                  ,"
        ' Index 0 ("使用禁止" here) is skipped. Index 1 holds the group flag, and the checkbox
        ' captions follow in groups of four.
        mXml画面定義.Xmlチェック1 = "使用禁止,0,プリント店舗,220,410,590,062,1,152,024,個別店舗,1,388,024,店舗合計,0,588," & _
        "024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"
        mXml画面定義.Xmlチェック2 = "使用禁止,0,プリント店舗,222,400,590,062,1,152,024,個別店舗,1,388,024,店舗合計,0,588," & _
        "024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"
        mXml画面定義.Xmlラジオ1 = "　   Dummy,1,抽出条件,220,252,590,062,1,152,024,数量    ,1,388,024,金額    ,0,588,024,box3      " & _
        ",0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,"
        ' Radio group 2 has flag 0 here, so subCommand_処理 does nothing with the default file.
        mXml画面定義.Xmlラジオ2 = "　   Dummy,0,抽出条件,220,502,650,062,0,152,024,商品分類,0,322,024,商品部門,0,492,024,商品コード,0,060,160,　　　　,0,060,200,　　　　,0,060,240,　　　　,"
        mXml画面定義.Xmlラジオ3 = "　   Dummy,1,抽出条件,220,412,650,062,1,152,024,商品分類,1,322,024,商品部門,1,492,024,商品コード,0,060,160,　　　　,0,060,200,　　　　,0,060,240,　　　　,"
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,得意先番号,得意先名称,住所,電話番号,店舗,地区,,お買上日,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,    ,        ,         ,        ,        ,      ,      ,        ,        ,      ,      ,        ,        ,      ,      ,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,部門,部門名称,売上点数,売上金額,構成比,前年比,売上点数,売上金額,構成比,前年比,売上点数,売上金額,構成比,前年比,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xmlプリンター = ""
        Dim srSJIS_Write As StreamWriter

        ' False makes the writer replace the file. Shift_JIS matches the reader.
        srSJIS_Write = New StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        serializer.Serialize(srSJIS_Write, mXml画面定義)
        srSJIS_Write.Close()

    End Sub
    ''' <summary>
    ''' Splits each definition record on commas and maps it into the shared arrays. In the file path
    ''' these calls run inside the reader's Try, so a short or non-numeric record ends the program
    ''' there. The last step copies the command-line parts into gudtCommandData.
    ''' </summary>
    Private Sub subXml_to_項目Data()
        '//ヘッダーの開始位置
        gudt項目Data(0).mintHome = C_レポート
        Dim arrData() As String
        '//項目定義の分解
        arrData = Split(mXml画面定義.Xmlタイトル, ",")
        Call sub各項目定義変換処理(arrData, 0)
        arrData = Split(mXml画面定義.Xml店舗, ",")
        Call sub各項目定義変換処理(arrData, C_店舗)
        arrData = Split(mXml画面定義.Xml年月, ",")
        Call sub各項目定義変換処理(arrData, C_年月)
        arrData = Split(mXml画面定義.Xml日付, ",")
        Call sub各項目定義変換処理(arrData, C_日付)
        arrData = Split(mXml画面定義.Xml大分類, ",")
        Call sub各項目定義変換処理(arrData, C_大分)
        arrData = Split(mXml画面定義.Xml分類, ",")
        Call sub各項目定義変換処理(arrData, C_分類)
        arrData = Split(mXml画面定義.Xml部門, ",")
        Call sub各項目定義変換処理(arrData, C_部門)
        arrData = Split(mXml画面定義.Xml仕入先, ",")
        Call sub各項目定義変換処理(arrData, C_仕入先)
        arrData = Split(mXml画面定義.Xmlメーカー, ",")
        Call sub各項目定義変換処理(arrData, C_メーカー)
        arrData = Split(mXml画面定義.Xml商品, ",")
        Call sub各項目定義変換処理(arrData, C_商品)
        arrData = Split(mXml画面定義.Xml得意先, ",")
        Call sub各項目定義変換処理(arrData, C_得意先)
        arrData = Split(mXml画面定義.Xml担当者, ",")
        Call sub各項目定義変換処理(arrData, C_担当者)
        arrData = Split(mXml画面定義.Xmlクラス, ",")
        Call sub各項目定義変換処理(arrData, C_クラス)
        arrData = Split(mXml画面定義.Xml委託, ",")
        Call sub各項目定義変換処理(arrData, C_委託)
        arrData = Split(mXml画面定義.Xmlレポート, ",")
        Call sub各項目定義変換処理(arrData, C_レポート)
        arrData = Split(mXml画面定義.Xmlレジ, ",")
        Call sub各項目定義変換処理(arrData, C_レジ)
        arrData = Split(mXml画面定義.Xmlチェック1, ",")
        Call subチェックボックス定義変換処理(arrData, C_チェック1)
        arrData = Split(mXml画面定義.Xmlチェック2, ",")
        Call subチェックボックス定義変換処理(arrData, C_チェック2)
        arrData = Split(mXml画面定義.Xmlラジオ1, ",")
        Call subラジオボックス定義変換処理(arrData, C_ラジオ1)
        arrData = Split(mXml画面定義.Xmlラジオ2, ",")
        Call subラジオボックス定義変換処理(arrData, C_ラジオ2)
        arrData = Split(mXml画面定義.Xmlラジオ3, ",")
        Call subラジオボックス定義変換処理(arrData, C_ラジオ3)
        '//ヘッダー項目定義の分解
        arrData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        Call sub帳票ヘッダー項目定義変換処理(arrData, C_ヘッダー1)
        arrData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        Call sub帳票ヘッダー項目定義変換処理(arrData, C_ヘッダー2)
        arrData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        Call sub帳票ヘッダー項目定義変換処理(arrData, C_ヘッダー3)
        arrData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        Call sub帳票ヘッダー項目定義変換処理(arrData, C_ヘッダー4)
        '//プリンターの設定
        gstrPrinterNm = mXml画面定義.Xmlプリンター
        ' Split of an empty command line returns one empty string, so slot 1 becomes "" and the
        ' slots after it keep their earlier values.
        arrData = Split(mstrCommand, ",")
        Call subＣｏｍｍａｎｄ項目定義変換処理(arrData)
    End Sub
    ''' <summary>
    ''' Only the first five parts are used, stored in slots 1 to 5. Extra parts are ignored.
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        Dim intI As Integer
        For intI = 0 To strData.GetUpperBound(0)
            Select Case intI
                Case 0
                    gudtCommandData(1).mstrCommand = strData(0)
                Case 1
                    gudtCommandData(2).mstrCommand = strData(1)
                Case 2
                    gudtCommandData(3).mstrCommand = strData(2)
                Case 3
                    gudtCommandData(4).mstrCommand = strData(3)
                Case 4
                    gudtCommandData(5).mstrCommand = strData(4)
            End Select
        Next

    End Sub
    ''' <summary>
    ''' Index 0 is skipped, and fields 1 to 30 fill the 30 header names of the chosen record.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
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
    ''' <summary>
    ''' Implicit conversions turn "1" or "0" into Boolean True or False and digit strings into
    ''' integers. Captions keep any padding spaces.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        With gudtチェックボックス項目Data(intI)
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
        End With

    End Sub
    ''' <summary>
    ''' Uses the same field layout as the checkbox records, but writes into the radio array.
    ''' </summary>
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
        End With

    End Sub

    ''' <summary>
    ''' Copies one item record into gudt項目Data(intI). For the default store record, InitTo
    ''' "0000000099999" becomes 99999 and MaxByte "0000000005" becomes 5.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        With gudt項目Data(intI)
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
#End Region
    ''' <summary>
    ''' The designer's control setup runs before Load and Shown touch any control.
    ''' </summary>
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' gdtbSname is keyed on (MAIN, SUB) and filled for the configured company. subMain_Insert
    ''' looks up a customer's district name with MAIN 90 and SUB set to the customer's CHIKU value.
    ''' </summary>
    Private Sub subGetSnameNM()
        Dim dc1() As DataColumn
        Dim strSname As String

        strSname = ""

        ReDim dc1(1)
        dc1(0) = gdtbSname.Columns.Add("MAIN", GetType(Integer))
        dc1(1) = gdtbSname.Columns.Add("SUB", GetType(Long))
        gdtbSname.PrimaryKey = dc1

        gdtbSname.Columns.Add("NM", GetType(String))
        gdtbSname.Columns.Add("NM2", GetType(String))

        With gobjSname
            .mintKaisya = gintIni会社
            .fncSQL_DataTable_Index_Get(gdtbSname)

        End With

    End Sub

    ''' <summary>
    ''' Shows message 26, builds the default file name, and lets pfcCSV_Write_Main set a status.
    ''' Only status 0 writes the file. The default title gives a name such as お買上げフォローリスト_ followed
    ''' by gstrPGMID and ".csv".
    ''' </summary>
    Private Sub subＣＳＶ書出処理()
        Dim intRtn As Integer

        With gobjCommDB
            If .FncGET_MSG(26, 26) Then '//ｔｘｔ出力中です。
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        '//CSV保存ファイル名取得
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"
        ' A setting of 1 starts from the last folder used. Any other value starts from the fixed
        ' CSV folder.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"
        gobjCommDB.pfcCSV_Write_Main()
        intRtn = gobjCommDB.mintCSV_Write_Status

        Select Case intRtn
            Case 0      '//CSVファイル保存
                If Not fncCSV_Write_Head() Then Exit Sub
                If Not fncCSV_Write_Item() Then Exit Sub
                With gobjCommDB
                    If .FncGET_MSG(27, 27) Then '//ｔｘｔ保存終了しました
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                ' The last-folder setting is updated only after a full write, and FormClosed saves
                ' it back to the common settings.
                gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path

            ' Statuses 1, 2 and anything else show messages 21, 22 and 20, and no file content is
            ' written.
            Case 1
                With gobjCommDB
                    If .FncGET_MSG(21, 21) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
            Case 2
                With gobjCommDB
                    If .FncGET_MSG(22, 22) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
            Case Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
        End Select

    End Sub
    ''' <summary>
    ''' Writes the heading line and then the column titles. It returns False as soon as either write
    ''' fails, after showing message 20 for a heading failure.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean

        Dim strMsg As String
        '//見出し
        strMsg = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strMsg) Then
            If Not fncCSV_Write_Title() Then
                Return False
            Else
                Return True
            End If
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If

            End With
            Return False

        End If


    End Function
    Private Function fncCSV_Write_Title() As Boolean
        Dim strMsg As String
        Dim strValue As String = ""

        ' The URI column title follows radio group 1: 1 gives quantity, 2 gives amount, and any
        ' other value leaves it blank.
        If gintRbnFlag1 = 1 Then
            strValue = "数量"
        ElseIf gintRbnFlag1 = 2 Then
            strValue = "金額"
        End If
        strMsg = "店舗,店舗名称,得意先番号,得意先名称,"
        strMsg = strMsg & "住所,電話番号,店舗,地区," & strValue & ",お買上日"

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strMsg) Then
            Return True
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False

        End If

    End Function
    ''' <summary>
    ''' Writes one line per gdtbMain row in the table's current order, which is store ascending and
    ''' then URI descending. The progress bar's maximum is the row count. The function returns False
    ''' at the first failed write after showing message 20, and True when every row is written or
    ''' the table is empty.
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean
        Dim strMsg As String
        Dim intRtn As Integer

        gFrmプリント範囲.CntFP.mcntFPintPbar(0) = gdtbMain.Rows.Count
        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intRtn

        ' Preset to True, so a loop that finishes without a Return reports success.
        fncCSV_Write_Item = True

        For Each dROW As DataRow In gdtbMain.Rows
            intRtn = intRtn + 1
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intRtn
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
            strMsg = ""
            ' A row with store 99999 is written with an empty store number and the total label in
            ' place of the store name.
            If CInt(dROW("TENPO")) = 99999 Then
                strMsg = strMsg & ","
                strMsg = strMsg & "店舗合計,"
            Else
                strMsg = strMsg & dROW("TENPO").ToString & ","
                strMsg = strMsg & gFnc店舗名称取得(dROW("TENPO")) & ","
            End If
            strMsg = strMsg & dROW("KYAKU").ToString & ","
            strMsg = strMsg & dROW("NAME").ToString & ","
            strMsg = strMsg & dROW("ADDR").ToString & ","
            strMsg = strMsg & dROW("TEL").ToString & ","
            strMsg = strMsg & dROW("K_TENPO").ToString & ","
            strMsg = strMsg & dROW("CHIKUNM").ToString & ","
            strMsg = strMsg & dROW("URI").ToString & ","
            ' Every field, including the last one, is followed by a comma, so each line ends with
            ' a trailing comma.
            strMsg = strMsg & dROW("UDATE").ToString & ","

            '//datatableのデータ出力
            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strMsg) Then

            Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                Return False

            End If

        Next dROW

    End Function

    ''' <summary>
    ''' One row per customer, keyed on KYAKU alone. URI defaults to 0 so new rows can be accumulated
    ''' into.
    ''' </summary>
    Private Sub subDmDataTable_Set()
        Dim dc1() As DataColumn
        gdtbDm.Clear()
        'Create new DataColumn, set DataType, ColumnName and add to DataTable.
        ReDim dc1(0)
        dc1(0) = gdtbDm.Columns.Add("KYAKU", GetType(Long))
        gdtbDm.Columns("KYAKU").DefaultValue = 0
        gdtbDm.PrimaryKey = dc1
        gdtbDm.Columns.Add("URI", GetType(Decimal))
        gdtbDm.Columns("URI").DefaultValue = 0

    End Sub
    ''' <summary>
    ''' One row per store and customer, keyed on (TENPO, KYAKU). Defaults of 0 or "" keep new rows
    ''' free of DBNull before they are filled.
    ''' </summary>
    Private Sub subMainDataTable_Set()
        Dim dc1() As DataColumn
        gdtbMain.Clear()
        'Create new DataColumn, set DataType, ColumnName and add to DataTable.
        ReDim dc1(1)
        dc1(0) = gdtbMain.Columns.Add("TENPO", GetType(Integer))
        dc1(1) = gdtbMain.Columns.Add("KYAKU", GetType(Long))
        gdtbMain.Columns("TENPO").DefaultValue = 0
        gdtbMain.Columns("KYAKU").DefaultValue = 0
        gdtbMain.PrimaryKey = dc1
        gdtbMain.Columns.Add("NAME", GetType(String))
        gdtbMain.Columns("NAME").DefaultValue = ""
        gdtbMain.Columns.Add("ADDR", GetType(String))
        gdtbMain.Columns("ADDR").DefaultValue = ""
        gdtbMain.Columns.Add("TEL", GetType(String))
        gdtbMain.Columns("TEL").DefaultValue = ""
        gdtbMain.Columns.Add("K_TENPO", GetType(Integer))
        gdtbMain.Columns("K_TENPO").DefaultValue = 0
        gdtbMain.Columns.Add("CHIKUNM", GetType(String))
        gdtbMain.Columns("CHIKUNM").DefaultValue = ""
        gdtbMain.Columns.Add("URI", GetType(Decimal))
        gdtbMain.Columns("URI").DefaultValue = 0
        gdtbMain.Columns.Add("UDATE", GetType(Integer))
        gdtbMain.Columns("UDATE").DefaultValue = 0

    End Sub

    '''<summary>
    '''得意ダイレクトメール 
    '''</summary>
    Private Sub subdtbData_To_dtbDm_Syori()

        ' Walks the rows that gFrm集計明細 produced in the last run and folds each one into gdtbDm.
        Dim intRWcnt As Integer
        Dim intMaxCnt As Integer

        With gFrm集計明細
            intMaxCnt = .gudtOutTable_1.Rows.Count

            For intRWcnt = 0 To intMaxCnt - 1

                Call subRowData_Syori_Dm(.gudtOutTable_1.Rows(intRWcnt))

            Next intRWcnt

        End With

    End Sub
    '''<summary>
    '''得意ダイレクトメール 
    '''1行分の処理
    '''</summary>
    Private Sub subRowData_Syori_Dm(ByVal dROW As DataRow)

        Dim dr As DataRow
        Dim arrList(0) As Object

        ' The value column follows radio group 1: 1 takes URIALL_KOSU and 2 takes URIALL_URKEI.
        ' Any other flag leaves decUri at the previous row's value.
        gItemData.intTENPO = dROW("GTENPO")
        gItemData.lngKyaku = dROW("GKAYKU")
        If gintRbnFlag1 = 1 Then
            gItemData.decUri = dROW("URIALL_KOSU")
        ElseIf gintRbnFlag1 = 2 Then
            gItemData.decUri = dROW("URIALL_URKEI")
        End If

        '//得意先
        If gItemData.lngKyaku > 0 Then
            arrList(0) = gItemData.lngKyaku
            ' The store is left out of the key here, so customer 123 with 500 at store 1 and 300
            ' at store 2 becomes one gdtbDm row with URI 800.
            dr = gdtbDm.Rows.Find(arrList)
            If dr Is Nothing Then
                '//新規追加
                Call subDm_Insert()
            Else
                Call subDm_Update(dr)
            End If

        End If

    End Sub
    '''<summary>
    '''得意、委託別 Insert処理
    '''</summary>
    Private Sub subDm_Insert()

        Dim dr As DataRow

        ' The new row is filled and accumulated while still detached, and then added. Its URI
        ' starts from the column default of 0.
        dr = gdtbDm.NewRow()
        '//得意先
        dr("KYAKU") = gItemData.lngKyaku

        Call subDm_Update(dr)
        gdtbDm.Rows.Add(dr)

    End Sub
    '''<summary>
    '''得意、委託別 Update処理
    '''</summary>
    Private Sub subDm_Update(ByVal rowFind As DataRow)

        ' Adds the current row's value to the running total, so repeated rows for one key sum up.
        rowFind("URI") = CDec(rowFind("URI")) + gItemData.decUri

    End Sub


    '''<summary>
    '''得意先別
    '''</summary>
    Private Sub subdtbData_To_dtbMain_Syori()

        ' Works like the DM pass, but keeps stores apart.
        Dim intRWcnt As Integer
        Dim intMaxCnt As Integer

        With gFrm集計明細
            intMaxCnt = .gudtOutTable_1.Rows.Count

            For intRWcnt = 0 To intMaxCnt - 1

                Call subRowData_Syori(.gudtOutTable_1.Rows(intRWcnt))

            Next intRWcnt

        End With

    End Sub
    '''<summary>
    '''1行分の処理
    '''</summary>
    Private Sub subRowData_Syori(ByVal dROW As DataRow)

        Dim dr As DataRow
        Dim arrList(1) As Object

        gItemData.intTENPO = dROW("GTENPO")
        gItemData.lngKyaku = dROW("GKAYKU")
        If gintRbnFlag1 = 1 Then
            gItemData.decUri = dROW("URIALL_KOSU")
        ElseIf gintRbnFlag1 = 2 Then
            gItemData.decUri = dROW("URIALL_URKEI")
        End If

        '//得意先
        If gItemData.lngKyaku > 0 Then
            ' The key values must follow the PrimaryKey column order (TENPO, KYAKU). The customer
            ' in the example above would give two rows here: 500 for store 1 and 300 for store 2.
            arrList(0) = gItemData.intTENPO
            arrList(1) = gItemData.lngKyaku
            dr = gdtbMain.Rows.Find(arrList)
            If dr Is Nothing Then
                '//新規追加
                Call subMain_Insert()
            Else
                Call subMain_Update(dr)
            End If

        End If

    End Sub
    '''<summary>
    '''得意先 Insert処理
    '''</summary>
    Private Sub subMain_Insert()

        ' Builds a new store-and-customer row from the customer master. If the customer is
        ' missing, the name, address, phone and home store are blanked or zeroed. The district
        ' name comes from gdtbSname and is empty when not found.
        Dim dr As DataRow
        Dim strChiku As String
        Dim alist(1) As Object
        Dim drFindSname As DataRow

        strChiku = ""

        '//顧客マスターから
        With gobjKmf
            .sub顧客_Clear_All()
            .mudtKMF(0).mintKAISYA = gintIni会社
            .mudtKMF(0).mlngCD = gItemData.lngKyaku

            If .fnc顧客_get() Then
                alist(0) = 90
                alist(1) = gobjKmf.mudtKMF(0).mintCHIKU
                drFindSname = gdtbSname.Rows.Find(alist)
                If drFindSname Is Nothing Then
                    strChiku = ""
                Else
                    strChiku = drFindSname("NM")
                End If


            Else
                '//顧客は存在しない!!!
                gobjKmf.mudtKMF(0).mstrNM = ""
                gobjKmf.mudtKMF(0).mstrADDR1 = ""
                gobjKmf.mudtKMF(0).mstrADDR2 = ""
                gobjKmf.mudtKMF(0).mstrADDR3 = ""
                gobjKmf.mudtKMF(0).mstrTEL = ""
                gobjKmf.mudtKMF(0).mintTENPO = 0
                strChiku = ""
                gobjKmf.mudtKMF(0).mintUDATE = 0

            End If

        End With
        dr = gdtbMain.NewRow()
        '//顧客
        dr("TENPO") = gItemData.intTENPO
        dr("KYAKU") = gItemData.lngKyaku
        dr("NAME") = gobjKmf.mudtKMF(0).mstrNM
        ' Only the first address line is copied into ADDR.
        dr("ADDR") = gobjKmf.mudtKMF(0).mstrADDR1
        dr("TEL") = gobjKmf.mudtKMF(0).mstrTEL
        dr("K_TENPO") = gobjKmf.mudtKMF(0).mintTENPO
        dr("CHIKUNM") = strChiku
        dr("UDATE") = gobjKmf.mudtKMF(0).mintUDATE

        ' URI starts at 0, and subMain_Update then adds the first value.
        dr("URI") = 0

        Call subMain_Update(dr)
        gdtbMain.Rows.Add(dr)

    End Sub
    '''<summary>
    '''得意先 Update処理
    '''</summary>
    Private Sub subMain_Update(ByVal rowFind As DataRow)

        rowFind("URI") = CDec(rowFind("URI")) + gItemData.decUri

    End Sub

#Region "プリント範囲設定値取得"
    ''' <summary>
    ''' Only argument 1 is handled. The checked option sets gintRbnFlag1 to 1 (quantity) or 2
    ''' (amount), which the row folding and the CSV title read. The report label changes to match,
    ''' and focus moves to the report From box.
    ''' </summary>
    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)

        With gFrmプリント範囲
            Select Case e
                Case 1
                    If .rbn1_1.Checked Then
                        .rbn1_1.Checked = True
                        .rbn1_1.Enabled = True
                        gintRbnFlag1 = 1
                        .lblレポート.Text = "数量"
                    Else
                        .rbn1_2.Checked = True
                        .rbn1_2.Enabled = True
                        gintRbnFlag1 = 2
                        .lblレポート.Text = "金額"
                    End If

            End Select

            .txtレポートFrom.Focus()

        End With

    End Sub
    ''' <summary>
    ''' Shows exactly one of the category, department or product filter sets and records the choice
    ''' in gintRbnFlag2. sub集計明細_共通項目作成 reads that flag to apply only the matching range. An
    ''' argument whose radio button is not checked changes nothing.
    ''' </summary>
    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)
        With gFrmプリント範囲
            Select Case e
                Case 1

                    If .rbn3_1.Checked Then
                        gintRbnFlag2 = 1
                        .lbl分類.Visible = True
                        .lbl分類NmFrom.Visible = True
                        .lbl分類Note.Visible = True
                        .cbo分類From.Visible = True
                        .txt分類From.Visible = True
                        .lbl分類.Enabled = True
                        .lbl分類NmFrom.Enabled = True
                        .lbl分類Note.Enabled = True
                        .cbo分類From.Enabled = True
                        .txt分類From.Enabled = True

                        .lbl部門.Visible = False
                        .lbl部門NmFrom.Visible = False
                        .lbl部門Note.Visible = False
                        .cbo部門From.Visible = False
                        .txt部門From.Visible = False
                        .lbl部門.Enabled = False
                        .lbl部門NmFrom.Enabled = False
                        .lbl部門Note.Enabled = False
                        .cbo部門From.Enabled = False
                        .txt部門From.Enabled = False
                        .lbl商品.Visible = False
                        .lbl商品NmFrom.Visible = False
                        .lbl商品Note.Visible = False
                        .Cbo商品From.Visible = False
                        .txt商品From.Visible = False
                        .lbl商品.Enabled = False
                        .lbl商品NmFrom.Enabled = False
                        .lbl商品Note.Enabled = False
                        .Cbo商品From.Enabled = False
                        .txt商品From.Enabled = False
                        .txt分類From.Focus()
                    End If

                Case 2
                    If .rbn3_2.Checked Then
                        gintRbnFlag2 = 2
                        .lbl分類.Visible = False
                        .lbl分類NmFrom.Visible = False
                        .lbl分類Note.Visible = False
                        .cbo分類From.Visible = False
                        .txt分類From.Visible = False
                        .lbl分類.Enabled = False
                        .lbl分類NmFrom.Enabled = False
                        .lbl分類Note.Enabled = False
                        .cbo分類From.Enabled = False
                        .txt分類From.Enabled = False

                        .lbl部門.Visible = True
                        .lbl部門NmFrom.Visible = True
                        .lbl部門Note.Visible = True
                        .cbo部門From.Visible = True
                        .txt部門From.Visible = True
                        .lbl部門.Enabled = True
                        .lbl部門NmFrom.Enabled = True
                        .lbl部門Note.Enabled = True
                        .cbo部門From.Enabled = True
                        .txt部門From.Enabled = True
                        .lbl商品.Visible = False
                        .lbl商品NmFrom.Visible = False
                        .lbl商品Note.Visible = False
                        .Cbo商品From.Visible = False
                        .txt商品From.Visible = False
                        .lbl商品.Enabled = False
                        .lbl商品NmFrom.Enabled = False
                        .lbl商品Note.Enabled = False
                        .Cbo商品From.Enabled = False
                        .txt商品From.Enabled = False
                        .txt部門From.Focus()
                    End If

                Case 3
                    If .rbn3_3.Checked Then
                        gintRbnFlag2 = 3
                        .lbl分類.Visible = False
                        .lbl分類NmFrom.Visible = False
                        .lbl分類Note.Visible = False
                        .cbo分類From.Visible = False
                        .txt分類From.Visible = False
                        .lbl分類.Enabled = False
                        .lbl分類NmFrom.Enabled = False
                        .lbl分類Note.Enabled = False
                        .cbo分類From.Enabled = False
                        .txt分類From.Enabled = False

                        .lbl部門.Visible = False
                        .lbl部門NmFrom.Visible = False
                        .lbl部門Note.Visible = False
                        .cbo部門From.Visible = False
                        .txt部門From.Visible = False
                        .lbl部門.Enabled = False
                        .lbl部門NmFrom.Enabled = False
                        .lbl部門Note.Enabled = False
                        .cbo部門From.Enabled = False
                        .txt部門From.Enabled = False
                        .lbl商品.Visible = True
                        .lbl商品NmFrom.Visible = True
                        .lbl商品Note.Visible = True
                        .Cbo商品From.Visible = True
                        .txt商品From.Visible = True
                        .lbl商品.Enabled = True
                        .lbl商品NmFrom.Enabled = True
                        .lbl商品Note.Enabled = True
                        .Cbo商品From.Enabled = True
                        .txt商品From.Enabled = True
                        .txt商品From.Focus()
                    End If

            End Select
        End With


    End Sub
    ''' <summary>
    ''' Clears the progress bar and message, then runs the action for the key number the dialog
    ''' passed.
    ''' </summary>
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)

        Dim FrmPrint As mFrmRptPrint
        Dim intRtn As Integer
        Dim FrmSet As FrmMT1051_設定

        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)
            Select Case e
                ' The settings dialog is modal. The key bar is redisplayed after it closes.
                Case C_F設定     '//設定
                    FrmSet = New FrmMT1051_設定
                    FrmSet.ShowDialog()
                    FrmSet.Dispose()
                    FrmSet = Nothing
                    .CntFP.cntsubFP_Disp(1)
                Case C_F終了  '//終了
                    glngIni担当者 = .glngIni担当者
                    ' Closing the dialog returns from ShowDialog in Shown, which closes this form.
                    .Close()
                ' Validates, aggregates into gdtbMain and stops when the count is zero. Otherwise
                ' it sets print type 1 before opening the report form. F6 and PDF follow the same
                ' path with types 2 and 3.
                Case C_F印刷  '//印刷
                    If Not fnc実行条件チェック() Then
                        Exit Sub
                    End If
                    Call subプリント実行処理()
                    If mdecRec_Cnt <= 0 Then
                        Exit Sub
                    End If
                    gintPrintType = 1
                    FrmPrint = New mFrmRptPrint
                    FrmPrint.ShowDialog()
                    FrmPrint.Dispose()
                    FrmPrint = Nothing


                Case C_F即印刷  '//即印刷
                    If Not fnc実行条件チェック() Then
                        Exit Sub
                    End If
                    Call subプリント実行処理()
                    If mdecRec_Cnt <= 0 Then
                        Exit Sub
                    End If

                    gintPrintType = 2
                    FrmPrint = New mFrmRptPrint
                    FrmPrint.ShowDialog()
                    FrmPrint.Dispose()
                    FrmPrint = Nothing

                ' With rows present, the save path is chosen first through subPDFFile_Out, and the
                ' report form opens only when that returns status 0.
                Case C_FＰＤＦ
                    If Not fnc実行条件チェック() Then
                        Exit Sub
                    End If
                    Call subプリント実行処理()
                    If mdecRec_Cnt > 0 Then
                        With gobjCommDB
                            If .FncGET_MSG(28, 28) Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End If
                        End With
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                        intRtn = subPDFFile_Out()
                        If intRtn <> 0 Then Exit Sub
                        gintPrintType = 3
                        FrmPrint = New mFrmRptPrint
                        FrmPrint.ShowDialog()
                        FrmPrint.Dispose()
                        FrmPrint = Nothing
                    Else
                        With gobjCommDB
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
                        End With
                        .CntFP.cntsubFP_Disp(5)
                    End If

                ' Uses the same aggregation as printing, then writes CSV. With no rows only the
                ' message area is cleared.
                Case C_FＣＳＶ  '//ＣＳＶ書出し
                    If Not fnc実行条件チェック() Then
                        Exit Sub
                    End If
                    Call subプリント実行処理()
                    If mdecRec_Cnt > 0 Then
                        Call subＣＳＶ書出処理()
                    Else
                        .CntFP.mcntFPstrMsg = ""
                        .CntFP.cntsubFP_Disp(5)
                    End If
                ' The DM path aggregates per customer into gdtbDm instead of gdtbMain, and then
                ' hands the customer numbers to gobjDM_Print.
                Case C_FＤＭ
                    If Not fnc実行条件チェック() Then
                        Exit Sub
                    End If
                    Call subプリントDM実行処理()
                    If mdecRec_Cnt = 0 Then
                        Exit Sub
                    End If
                    Call subDM出力処理()
            End Select
        End With

        e = Nothing

    End Sub
    ''' <summary>
    ''' Refuses output when the dialog's error flag is set, or when chk1_1 and chk1_2 are both
    ''' unchecked. Both cases show message 17 in the key bar and return False.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean
        Dim blnReturn As Boolean
        blnReturn = True
        With gFrmプリント範囲
            If .mblnERR_On Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                blnReturn = False
                Return blnReturn
            End If

            If .chk1_1.Checked = False And .chk1_2.Checked = False Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                blnReturn = False
                Return blnReturn
            End If
        End With
        Return blnReturn

    End Function

    ''' <summary>
    ''' Copies customer numbers from gdtbDm in its current order, URI descending, until the count
    ''' reaches the top-N box. For example, 250 rows with a top-N of 100 pass the first 100. With
    ''' fewer rows than N, all rows pass.
    ''' </summary>
    Private Sub subDM出力処理()

        Dim dr As DataRow
        Dim intI As Integer
        Dim intCnt As Integer
        Dim intMaxCnt As Integer

        ' An empty gdtbDm gives -1 here, which yields an empty array, and mintKyaku_Max becomes 0.
        intMaxCnt = gdtbDm.Rows.Count - 1

        With gobjDM_Print

            .mHeaderTitle = gHeaderTitle

            ' Header slot 8 holds the padded operator text, for example "00042", which converts
            ' implicitly to 42.
            .mlng担当者 = gFrmプリント範囲.CntHP.mcntHP_NAME(8)
            .mintDMType = gintIniDMType
            .mintKaisya = gintIni会社

            ReDim .mlngKyaku(intMaxCnt)
            intCnt = 0
            For intI = 0 To intMaxCnt

                dr = gdtbDm.Rows(intI)

                '//得意先
                .mlngKyaku(intCnt) = dr("KYAKU")

                intCnt = intCnt + 1
                If intCnt = CType(gFrmプリント範囲.txt委託From.Text, Integer) Then
                    Exit For

                End If
            Next
            .mintKyaku_Max = intCnt

            Call .SubDM_print_GO()

        End With

    End Sub
    ''' <summary>
    ''' Clears the gFrm集計明細 parameters and sets the fixed options: table 1, minimized window,
    ''' grouping on slots 3 and 12, the fetch and detail flags, and an index hint for slot 4. A
    ''' range condition is added for each item whose definition flag is 1 and whose boxes do not
    ''' span the full range. The date range in slot 1 is set afterwards by the caller.
    ''' </summary>
    Private Sub sub集計明細_共通項目作成()
        With gFrm集計明細
            '//パラメータのクリア
            Call .subPara_new()

            '//取得 得意ダイレクトメール
            .gintDataTableNo = 1
            .gintBaraType = 0
            .gblnFrmDisp = True
            .gintTanaDate = 0
            .WindowState = FormWindowState.Minimized
            '//項目の設定
            '//集計キー
            .gPara基本(3).intGroup = 0
            .gPara基本(12).intGroup = 1

            .gPara取得(51).blnGetFlag = True        '//ＫＹ番号

            .gPara明細(1).blnGetFlag = True         '//店舗コード
            .gPara明細(4).blnGetFlag = True         '//店舗コード

            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "

            '//基本

            If gudt項目Data(C_店舗).mintFlag = 1 Then
                ' With 99999 configured, the user's boxes apply, and 0 to 99999 means no store
                ' condition. Any other setting pins both ends to the configured store.
                If gintIni処理店舗 = 99999 Then
                    If CLng(gFrmプリント範囲.txt店舗From.Text) = 00000 And CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                        .gPara基本(3).blnWhereFlag = False
                    Else
                        .gPara基本(3).blnWhereFlag = True
                        .gPara基本(3).lngFrom = gFrmプリント範囲.txt店舗From.Text
                        .gPara基本(3).lngTo = gFrmプリント範囲.txt店舗To.Text
                    End If
                Else
                    .gPara基本(3).blnWhereFlag = True
                    .gPara基本(3).lngFrom = gintIni処理店舗
                    .gPara基本(3).lngTo = gintIni処理店舗

                End If
            End If

            ' The date condition is always on, and the caller sets its bounds after this method
            ' returns.
            .gPara基本(1).blnWhereFlag = True
            ' A full range such as 0 to 9999 takes the empty Then branch and adds no condition.
            ' The same pattern repeats for each item below.
            If gudt項目Data(C_大分).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt大分類From.Text) = 0000 And CLng(gFrmプリント範囲.txt大分類To.Text) >= 9999 Then
                Else
                    .gPara基本(4).blnWhereFlag = True
                    .gPara基本(4).lngFrom = gFrmプリント範囲.txt大分類From.Text
                    .gPara基本(4).lngTo = gFrmプリント範囲.txt大分類To.Text

                End If
            End If
            ' Only the range of the option chosen in radio group 3 is applied, so hidden category,
            ' department or product boxes add nothing.
            If gintRbnFlag2 = 1 Then
                If gudt項目Data(C_分類).mintFlag = 1 Then
                    If CLng(gFrmプリント範囲.txt分類From.Text) = 0000 And CLng(gFrmプリント範囲.txt分類To.Text) >= 9999 Then
                    Else
                        .gPara基本(5).blnWhereFlag = True
                        .gPara基本(5).lngFrom = gFrmプリント範囲.txt分類From.Text
                        .gPara基本(5).lngTo = gFrmプリント範囲.txt分類To.Text

                    End If
                End If
            End If

            If gintRbnFlag2 = 2 Then
                If gudt項目Data(C_部門).mintFlag = 1 Then
                    If CLng(gFrmプリント範囲.txt部門From.Text) = 0000 And CLng(gFrmプリント範囲.txt部門To.Text) >= 9999 Then
                    Else
                        .gPara基本(6).blnWhereFlag = True
                        .gPara基本(6).lngFrom = gFrmプリント範囲.txt部門From.Text
                        .gPara基本(6).lngTo = gFrmプリント範囲.txt部門To.Text

                    End If
                End If
            End If
            If gudt項目Data(C_仕入先).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt仕入先From.Text) = 000000 And CLng(gFrmプリント範囲.txt仕入先To.Text) >= 999999 Then
                Else
                    .gPara基本(7).blnWhereFlag = True
                    .gPara基本(7).lngFrom = gFrmプリント範囲.txt仕入先From.Text
                    .gPara基本(7).lngTo = gFrmプリント範囲.txt仕入先To.Text

                End If
            End If
            If gudt項目Data(C_メーカー).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtメーカーFrom.Text) = 000000000 And CLng(gFrmプリント範囲.txtメーカーTo.Text) >= 999999999 Then
                Else
                    .gPara基本(8).blnWhereFlag = True
                    .gPara基本(8).lngFrom = gFrmプリント範囲.txtメーカーFrom.Text
                    .gPara基本(8).lngTo = gFrmプリント範囲.txtメーカーTo.Text

                End If
            End If

            If gudt項目Data(C_クラス).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtクラスFrom.Text) = 0000 And CLng(gFrmプリント範囲.txtクラスTo.Text) >= 9999 Then
                Else
                    .gPara基本(9).blnWhereFlag = True
                    .gPara基本(9).lngFrom = gFrmプリント範囲.txtクラスFrom.Text
                    .gPara基本(9).lngTo = gFrmプリント範囲.txtクラスTo.Text

                End If
            End If
            If gintRbnFlag2 = 3 Then
                If gudt項目Data(C_商品).mintFlag = 1 Then
                    If CLng(gFrmプリント範囲.txt商品From.Text) = 0000000000000 And CLng(gFrmプリント範囲.txt商品To.Text) >= 9999999999999 Then
                    Else
                        ' The 商品 range is stored in slot 10. The 得意先 range further down uses
                        ' slot 12 and the 担当者 range uses slot 11.
                        .gPara基本(10).blnWhereFlag = True
                        .gPara基本(10).lngFrom = gFrmプリント範囲.txt商品From.Text
                        .gPara基本(10).lngTo = gFrmプリント範囲.txt商品To.Text

                    End If
                End If
            End If

            If gudt項目Data(C_担当者).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt担当者From.Text) = 0000000000000 And CLng(gFrmプリント範囲.txt担当者To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(11).blnWhereFlag = True
                    .gPara基本(11).lngFrom = gFrmプリント範囲.txt担当者From.Text
                    .gPara基本(11).lngTo = gFrmプリント範囲.txt担当者To.Text

                End If
            End If

            If gudt項目Data(C_得意先).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txt得意先From.Text) = 0000000000000 And CLng(gFrmプリント範囲.txt得意先To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(12).blnWhereFlag = True
                    .gPara基本(12).lngFrom = gFrmプリント範囲.txt得意先From.Text
                    .gPara基本(12).lngTo = gFrmプリント範囲.txt得意先To.Text

                End If
            End If
            ' The register range goes into parameter slot 20.
            If gudt項目Data(C_レジ).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtレジFrom.Text) = 0000 And CLng(gFrmプリント範囲.txtレジTo.Text) >= 9999 Then
                Else
                    .gPara基本(20).blnWhereFlag = True
                    .gPara基本(20).lngFrom = gFrmプリント範囲.txtレジFrom.Text
                    .gPara基本(20).lngTo = gFrmプリント範囲.txtレジTo.Text

                End If
            End If

        End With

    End Sub
    ''' <summary>
    ''' Sets up the save step for a PDF named like the CSV file but ending in ".PDF", in the
    ''' configured PDF folder, and reports the result in the key bar. The caller continues only when
    ''' the returned status is 0.
    ''' </summary>
    Private Function subPDFFile_Out() As Integer

        Dim intRtn As Integer
        '//CSV保存ファイル名取得
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"
        gobjCommDB.pfcCSV_Write_Main()
        intRtn = gobjCommDB.mintCSV_Write_Status
        Select Case intRtn
            Case 0      '//PDFファイル保存
                With gobjCommDB
                    If .FncGET_MSG(29, 29) Then '//PDF保存終了しました
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            Case 1
                With gobjCommDB
                    If .FncGET_MSG(21, 21) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
            Case 2
                With gobjCommDB
                    If .FncGET_MSG(23, 23) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
            Case Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
        End Select


        Return intRtn

    End Function
    ''' <summary>
    ''' Runs one aggregation and folds it into gdtbDm per customer. It keeps rows whose URI lies in
    ''' the report range and orders them by URI descending. The top-N cut happens later in
    ''' subDM出力処理.
    ''' </summary>
    Private Sub subプリントDM実行処理()
        Dim intRWcnt As Integer
        Dim dtMain As DataTable
        Dim dtSub As DataTable
        Dim dROW As DataRow
        Dim dataView1 As DataView
        Dim drv As DataRowView

        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(0) = 4
            .CntFP.mcntFPintPbar(1) = 1
            .CntFP.cntsubFP_Disp(6)

            With gobjCommDB
                If .FncGET_MSG(37, 37) Then '//帳票出力中です。
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            gdtbDm.Clear()

            mdecRec_Cnt = 0

            Call sub集計明細_共通項目作成()

            '//表示 日付群
            .CntFP.mcntFPintPbar(1) = 2

            .CntFP.cntsubFP_Disp(6)
            With gFrm集計明細
                ' Slashes are removed, so a date typed as yyyy/mm/dd becomes an eight-digit number
                ' for the range.
                .gPara基本(1).lngFrom = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")
                .gPara基本(1).lngTo = Replace(gFrmプリント範囲.txt日付To.Text, "/", "")
                ' The result is read from gudtOutTable_1 after ShowDialog returns.
                .ShowDialog()
                '//件数のカウント
                mdecRec_Cnt = mdecRec_Cnt + .gudtOutTable_1.Rows.Count


            End With

            '//得意ダイレクトメール文処理
            Call subdtbData_To_dtbDm_Syori()

            .CntFP.mcntFPintPbar(1) = 3
            .CntFP.cntsubFP_Disp(6)

            .CntFP.mcntFPintPbar(1) = 4
            .CntFP.cntsubFP_Disp(6)

            intRWcnt = 0


            Dim strSort As String

            strSort = " URI DESC "


            'コピー先のデータテーブルを作成する
            dtSub = gdtbDm.Clone()

            For intRWcnt = 0 To gdtbDm.Rows.Count - 1

                dROW = gdtbDm.Rows(intRWcnt)
                'データの取り込み
                If CDec(.txtレポートFrom.Text) <= CDec(dROW("URI")) And CDec(.txtレポートTo.Text) >= CDec(dROW("URI")) Then
                    dtSub.ImportRow(dROW)
                End If

            Next intRWcnt
            gdtbDm.Clear()
            ' The global now refers to the filtered copy, and later steps read it through gdtbDm.
            gdtbDm = dtSub
            '//プリント範囲の設定
            dataView1 = gdtbDm.DefaultView

            'コピー先のデータテーブルを作成する
            dtMain = gdtbDm.Clone()

            ' Rows are imported in view order, so the new table's physical order is URI
            ' descending. subDM出力処理 relies on that order.
            dataView1.Sort = strSort

            For Each drv In dataView1
                'データの取り込み
                dtMain.ImportRow(drv.Row)
            Next
            gdtbDm.Clear()
            gdtbDm = dtMain

            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)
            ' A top-N of 0 forces the no-data path, and the DM handler then stops before output.
            If CType(gFrmプリント範囲.txt委託From.Text, Integer) = 0 Then
                mdecRec_Cnt = 0
            End If
            If mdecRec_Cnt = 0 Then
                With gobjCommDB
                    If .FncGET_MSG(15, 15) Then 'プリント範囲に対象データありません。
                        MsgBox(.mstrMsg_1)
                    End If

                End With
                ' Focus goes to the store box when it is enabled and otherwise to the date box.
                If .txt店舗From.Enabled Then
                    .txt店舗From.Focus()
                Else
                    .txt日付From.Focus()

                End If

                .CntFP.mcntFPintPbar(1) = 0
                .CntFP.cntsubFP_Disp(6)

            End If
        End With

    End Sub
    ''' <summary>
    ''' Works like the DM routine, but per store and customer. After the range filter and the URI
    ''' descending sort it keeps the top N rows, then re-sorts them by store and URI for printing
    ''' and CSV.
    ''' </summary>
    Private Sub subプリント実行処理()
        Dim intRWcnt As Integer
        Dim dtMain As DataTable
        Dim dtSub As DataTable
        Dim dROW As DataRow
        Dim dataView1 As DataView
        Dim dataView3 As DataView
        Dim drv As DataRowView
        Dim strOrder As String

        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(0) = 4
            .CntFP.mcntFPintPbar(1) = 1
            .CntFP.cntsubFP_Disp(6)

            With gobjCommDB
                If .FncGET_MSG(37, 37) Then '//帳票出力中です。
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            gdtbMain.Clear()

            mdecRec_Cnt = 0

            Call sub集計明細_共通項目作成()

            '//表示 日付群
            .CntFP.mcntFPintPbar(1) = 2
            .CntFP.cntsubFP_Disp(6)
            With gFrm集計明細
                .gPara基本(1).lngFrom = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")
                .gPara基本(1).lngTo = Replace(gFrmプリント範囲.txt日付To.Text, "/", "")
                .ShowDialog()
                '//件数のカウント
                mdecRec_Cnt = mdecRec_Cnt + .gudtOutTable_1.Rows.Count


            End With

            '//得意先別処理
            Call subdtbData_To_dtbMain_Syori()

            .CntFP.mcntFPintPbar(1) = 3
            .CntFP.cntsubFP_Disp(6)

            .CntFP.mcntFPintPbar(1) = 4
            .CntFP.cntsubFP_Disp(6)

            intRWcnt = 0


            Dim strSort As String

            strSort = " URI DESC "

            dataView1 = gdtbMain.DefaultView


            'コピー先のデータテーブルを作成する
            dtSub = gdtbMain.Clone()

            For intRWcnt = 0 To gdtbMain.Rows.Count - 1

                dROW = gdtbMain.Rows(intRWcnt)
                'データの取り込み
                If CDec(.txtレポートFrom.Text) <= CDec(dROW("URI")) And CDec(.txtレポートTo.Text) >= CDec(dROW("URI")) Then
                    dtSub.ImportRow(dROW)
                End If

            Next intRWcnt
            gdtbMain.Clear()
            gdtbMain = dtSub

            dataView1 = gdtbMain.DefaultView


            'コピー先のデータテーブルを作成する
            dtMain = gdtbMain.Clone()


            dataView1.Sort = strSort

            For Each drv In dataView1
                'データの取り込み
                dtMain.ImportRow(drv.Row)
            Next
            gdtbMain.Clear()
            gdtbMain = dtMain

            intRWcnt = 0


            'コピー先のデータテーブルを作成する
            dtSub = gdtbMain.Clone()

            For intRWcnt = 0 To gdtbMain.Rows.Count - 1

                ' The cut is taken over all stores after the global URI sort. With N = 3 and URIs
                ' of 900 (store 2), 700 and 500 (store 1) and 400 (store 2), the first three are
                ' kept. The final sort then lists store 1 with 700 and 500, followed by store 2
                ' with 900.
                If intRWcnt >= CType(gFrmプリント範囲.txt委託From.Text, Integer) Then
                    Exit For
                End If
                dROW = gdtbMain.Rows(intRWcnt)
                'データの取り込み
                dtSub.ImportRow(dROW)


            Next intRWcnt
            gdtbMain.Clear()
            gdtbMain = dtSub
            ' The final order groups rows by store with the highest URI first within each store.
            ' The CSV lines follow this order.
            strOrder = "TENPO ASC , URI DESC "

            '//プリント範囲の設定
            dataView3 = gdtbMain.DefaultView

            'コピー先のデータテーブルを作成する
            dtSub = gdtbMain.Clone()


            dataView3.Sort = strOrder

            For Each drv In dataView3
                'データの取り込み
                dtSub.ImportRow(drv.Row)
            Next
            gdtbMain.Clear()
            gdtbMain = dtSub
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)
            ' As in the DM routine, a top-N of 0 shows the no-data message even when rows were
            ' found.
            If CType(gFrmプリント範囲.txt委託From.Text, Integer) = 0 Then
                mdecRec_Cnt = 0
            End If
            If mdecRec_Cnt = 0 Then
                With gobjCommDB
                    If .FncGET_MSG(15, 15) Then 'プリント範囲に対象データありません。
                        MsgBox(.mstrMsg_1)
                    End If

                End With
                If .txt店舗From.Enabled Then
                    .txt店舗From.Focus()
                Else
                    .txt日付From.Focus()

                End If

                .CntFP.mcntFPintPbar(1) = 0
                .CntFP.cntsubFP_Disp(6)

            End If
        End With

    End Sub
#End Region

End Class
