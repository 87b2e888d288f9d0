' Hosts a single-product ABC analysis. On load it opens or borrows the database connection, shares
' it with the data objects and sub forms, and copies the initial settings into globals. It also
' turns the screen definition XML into the shared item, checkbox, radio and report-header tables,
' writing the XML with defaults first when the file is missing. On show it configures the range
' dialog gFrmプリント範囲, wires its events back to handlers here, runs it modally and closes this form
' when it returns. F12 in that dialog runs up to four fetches through gFrm集計明細 and merges them per
' JAN into gdtbMain. It then ranks every product on a vertical and a horizontal measure, combines
' the two classes into one of 16 zones and opens gFrm分析表示; F9 repeats only the condition read,
' ranking and display on the rows already held.
Option Explicit On

Imports System.Xml.Serialization
Partial Public Class mFrmMT2501
    ''' <summary>
    ''' True only when Load opened the connection itself. FormClosed closes the connection only in
    ''' that case, so a connection borrowed from an already open mcnnMate is left open.
    ''' </summary>
    Private mblnDBOpen As Boolean
    ''' <summary>
    ''' Relative path that starts with a backslash. subXml_画面定義_Read appends it to the startup path,
    ''' and Shown hands the same relative path to the range dialog.
    ''' </summary>
    Private mstr画面定義_File As String = "\INI\MT2501_単品ABC分析.xml"
    ''' <summary>
    ''' Full path built in subXml_画面定義_Read. It is used both to read the definitions and as the
    ''' target when subXML_NoFile writes the defaults.
    ''' </summary>
    Private mstrXml画面定義_File As String
    ''' <summary>
    ''' The definition file is read and written with this same encoding, so a file saved by this
    ''' form reads back unchanged.
    ''' </summary>
    Dim Shift_JIS As Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' A structure, so Nothing gives a default instance whose string fields are all Nothing. It is
    ''' filled either by deserialization or by subXML_NoFile before subXml_to_項目Data splits its
    ''' fields.
    ''' </summary>
    Public mXml画面定義 As XmlData = Nothing
    'シリアライザを作成
    Private serializer As XmlSerializer = New XmlSerializer(GetType(XmlData))
    ''' <summary>
    ''' Result size of the last F12 run. Fncデータ取得実行 resets it to 0 and ends with the row count of
    ''' gdtbMain, and gFrmプリント範囲_Out stops before ranking when it is 0 or less.
    ''' </summary>
    Private mdecRec_Cnt As Decimal = 0D
    Private mdecRec_Cnt_M As Decimal = 0D
    Private mdecRec_Cnt_T As Decimal = 0D

    ''' <summary>
    ''' mstrCommand keeps the raw command line from Load; subXml_to_項目Data splits it on commas into
    ''' gudtCommandData.
    ''' </summary>
    Dim mTxtBox As NnsTextBox.NnsTextBox
    Dim mintTag As Integer
    Dim mstrCommand As String

    ''' <summary>
    ''' Last focus code seen by gFrmプリント範囲_Got. A repeat of the same code returns at once, so focus
    ''' bouncing on one control does no work.
    ''' </summary>
    Dim mintBakGot_e As Integer
    ''' <summary>
    ''' These flags make each free-selection list in gFrmプリント範囲_Got load only the first time its
    ''' control gets focus during this form's life.
    ''' </summary>
    Dim mblnBumonFree_Get As Boolean = False
    Dim mblnMakerFree_Get As Boolean = False
    Dim mblnkisetFree_Get As Boolean = False
    ''' <summary>
    ''' Writes the current staff number, staff level and last CSV write path back into the shared
    ''' initial settings. It then ends common processing and closes the connection only if this form
    ''' opened it. Finally it releases the global data objects and sub forms.
    ''' </summary>
    Private Sub mFrmMT2501_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed


        ' Format pads the staff number to five digits, for example 42 becomes "00042". The level
        ' is written as a single unpadded number.
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast


        ' The settings above are stored into gobjCommDB before psb共通終了 runs. That is the last call
        ' made on the object before it is set to Nothing.
        gobjCommDB.psb共通終了()
        'ＤＢクローズ
        If mblnDBOpen Then
            gobjCommDB.mcnnMate.Close()
        End If

        gobjCommDB = Nothing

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

        ' After these lines the shared form references are Nothing. Handlers such as
        ' gFrmプリント範囲_Lost check for that before touching the dialog.
        gFrmMs_Get = Nothing
        gFrm集計明細 = Nothing
        gFrmプリント範囲 = Nothing
    End Sub

    ''' <summary>
    ''' フォームロード時処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>

    Private Sub mFrmMT2501_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The version string goes into header slot 2 in Shown, and the startup path is stored
        ' before pfc共通開始 runs.
        gstrVER = "Ver " & Me.ProductVersion
        gstrAPL_PATH = Application.StartupPath
        gobjCommDB.mstrPATH = gstrAPL_PATH


        ' The End statement stops the process at once, so on a failed start no FormClosed cleanup
        ' runs and nothing is written back.
        If gobjCommDB.pfc共通開始(Nothing) = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If
        '--------------------------------------
        'ＤＢオープン
        If mcnnMate.State = ConnectionState.Closed Then
            ' A closed shared connection is opened through gobjCommDB. A failure ends the process
            ' the same way as a failed common start.
            If gobjCommDB.pfcDBOpen() = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If
            ' The connection opened by gobjCommDB becomes the shared mcnnMate and is marked as
            ' owned, so FormClosed will close it.
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True
        Else
            ' An already open mcnnMate is handed to gobjCommDB instead. mblnDBOpen stays False, so
            ' this form does not close it.
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If

        '
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        ' Every data object and both sub forms get the same connection before any lookup or fetch
        ' runs. The SNAME and system lookups further down in Load already depend on it.
        gobjDbnri.mcnnMate = gobjCommDB.mcnnMate
        gobjBunri.mcnnMate = gobjCommDB.mcnnMate
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjSiire.mcnnMate = gobjCommDB.mcnnMate
        gobjMaker.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjKmf.mcnnMate = gobjCommDB.mcnnMate
        gobjClass.mcnnMate = gobjCommDB.mcnnMate
        gobjSNAME.mcnnMate = gobjCommDB.mcnnMate
        gobjRegmf.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate

        ' gFrm集計明細 receives the connection through a member named gcnnMate rather than mcnnMate.
        gFrm集計明細.gcnnMate = gobjCommDB.mcnnMate


        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate

        '
        gobjTenpo.mobjcommDB = gobjCommDB
        ' The same gobjCommDB instance is shared so that the data objects and the range dialog use
        ' one message and settings source.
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
        gobjSNAME.mobjcommDB = gobjCommDB
        gFrmプリント範囲.gobjCommDB = gobjCommDB


        '日付取得
        gobjCommDB.pfcGetSysdate()
        ' Start date and time are taken from gobjCommDB right after pfcGetSysdate fills them.
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        ' Copies each initial-setting value into its global. Other code reads the globals, not
        ' Xml初期設定, so changes made later in Xml初期設定 are not seen until the next load.
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintIni複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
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

        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日

        gintIni下代表示 = gobjCommDB.Xml初期設定.Xml下代表示

        gintIniTotalPage = gobjCommDB.Xml初期設定.XmlTotalPage
        ' Reads the other-name entry with main key 999 and sub key 40 for the company. Its VALUE1
        ' becomes gintSyohnTenpoLock, and a failed lookup keeps 0. When the value is 1, Fncデータ取得実行
        ' pins the master fetch's store filter to 0-0.
        gintSyohnTenpoLock = 0
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 40
            If .fncその他名_get() = True Then
                ' VALUE1 is a Decimal assigned to an Integer global, so a fractional value is
                ' rounded by the implicit conversion.
                gintSyohnTenpoLock = .mudtSNAME(0).mdecVALUE1
            End If
        End With

        gobjSyohn.mintSyohnTenpoLock = gintSyohnTenpoLock


        ' Same lookup pattern with sub key 901. A failed lookup leaves gint画像作成 at 0.
        gint画像作成 = 0
        With gobjSNAME
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 901
            If .fncその他名_get() = True Then
                gint画像作成 = .mudtSNAME(0).mdecVALUE1
            End If
        End With

        'コマンドライン
        mstrCommand = Command()
        'リスト定義格納変数読込処理＆XML定義ファイル読込処理
        subXml_画面定義_Read()

        ' The system record is cleared before it is read for the company. HAJIME and SIME become
        ' gint期首 and gint締日, which Fncデータ取得実行 passes to gobj日付管理 for period calculation.
        gobjSystm.subシステム_Clear_All()
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        gobjSystm.fncシステム_get()
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME

        ' Builds the gdtbMain schema once. Later runs only clear rows, because Clear keeps the
        ' columns.
        subMainDataTable_Set()
    End Sub
    ''' <summary>
    ''' Wires the range dialog's events to the handlers below and hands it the definition tables
    ''' filled in Load. It then sets up the header and function keys, applies the default radio
    ''' choices and reads the command-line type, and runs the dialog modally. The whole session
    ''' lives inside that ShowDialog call, and when it returns this host form closes.
    ''' </summary>
    Private Sub FrmMT2501_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim ii As Integer
        '
        With gFrmプリント範囲
            ' Handlers are added here and not removed anywhere in this class. Shown runs once per
            ' form, so each event gets one handler.
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            AddHandler .Frmプリント範囲_Disp_New_Go, AddressOf gFrmプリント範囲_Disp_New_Go
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
            AddHandler .Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
            AddHandler .Frmプリント範囲_Got, AddressOf gFrmプリント範囲_Got

            AddHandler .Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg

            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg
            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg

            ' The dialog gets the relative definition path and the same command, checkbox, radio
            ' and item tables that subXml_to_項目Data filled during Load.
            .mstr画面定義_File = mstr画面定義_File

            .gudtCommandData = gudtCommandData

            .gudtチェックボックス項目Data = gudtチェックボックス項目Data

            .gudtラジオボックス項目Data = gudtラジオボックス項目Data

            .gudt項目Data = gudt項目Data

            ' The title comes from Memo1 of item 0, with trailing spaces trimmed. The caption also
            ' drops full-width and half-width spaces, so the default "単 品 ＡＢＣＺ 分  析" shows as
            ' "単品ＡＢＣＺ分析" after gstrPGMID.
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd
            .Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")


            .CntHP.mcntHP_Init()
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_NAME(1) = gstrName
            .CntHP.mcntHP_NAME(2) = gstrVER
            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            ' "####0" gives no leading zeros, for example 7 shows as "7". The staff number is
            ' redrawn later in zero-padded form.
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")

            ' Header slot 11 is set only when the definition file names a printer. Xmlプリンター must
            ' not be Nothing here, because Trim is called on it.
            If Len(mXml画面定義.Xmlプリンター.Trim()) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If

            .CntHP.mcntHP_Disp()

            .CntFP.mcntFP_Init()
            ' Each key slot has an enabled flag, a key label, a caption and two colours. Slots 13
            ' and 17 are labelled "F1 " and "F5 ", which is slot minus 12, and slot 17 is the one
            ' gFrmプリント範囲_Out treats as the settings key.
            .CntFP.mcntFPintF_FUNC(0) = True
            .CntFP.mcntFPintF_FUNC(1) = True
            .CntFP.mcntFPstrL_NAME(1) = "F1"
            .CntFP.mcntFPstrB_NAME(1) = "終了"
            .CntFP.mcntFPcolBColor(1) = Color.LightCoral
            .CntFP.mcntFPcolFColor(1) = Color.Black

            .CntFP.mcntFPintF_FUNC(3) = False
            .CntFP.mcntFPstrL_NAME(3) = "F3"
            .CntFP.mcntFPstrB_NAME(3) = "中止"
            .CntFP.mcntFPcolBColor(3) = Color.LightPink
            .CntFP.mcntFPcolFColor(3) = Color.Red

            .CntFP.mcntFPintF_FUNC(5) = True
            .CntFP.mcntFPstrL_NAME(5) = "F5"
            .CntFP.mcntFPstrB_NAME(5) = "表示"
            .CntFP.mcntFPcolBColor(5) = gcolB表示
            .CntFP.mcntFPcolFColor(5) = gcolF表示

            .CntFP.mcntFPintF_FUNC(6) = True
            .CntFP.mcntFPstrL_NAME(6) = "F6"
            .CntFP.mcntFPstrB_NAME(6) = "即印字"
            .CntFP.mcntFPcolBColor(6) = gcolB即印字
            .CntFP.mcntFPcolFColor(6) = gcolF即印字

            .CntFP.mcntFPintF_FUNC(7) = True
            .CntFP.mcntFPstrL_NAME(7) = "F7"
            .CntFP.mcntFPstrB_NAME(7) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(7) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(7) = gcolFＰＤＦ

            .CntFP.mcntFPintF_FUNC(8) = True
            .CntFP.mcntFPstrL_NAME(8) = "F8"
            .CntFP.mcntFPstrB_NAME(8) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(8) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(8) = gcolFＣＳＶ

            .CntFP.mcntFPintF_FUNC(9) = True
            .CntFP.mcntFPstrL_NAME(9) = "F9"
            .CntFP.mcntFPstrB_NAME(9) = "再分析"
            .CntFP.mcntFPcolBColor(9) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(9) = gcolFＣＳＶ


            .CntFP.mcntFPintF_FUNC(12) = True
            .CntFP.mcntFPstrL_NAME(12) = "F12"
            .CntFP.mcntFPstrB_NAME(12) = "実行"
            .CntFP.mcntFPcolBColor(12) = Color.White
            .CntFP.mcntFPcolFColor(12) = Color.Black

            .CntFP.mcntFPintF_FUNC(13) = False
            .CntFP.mcntFPstrL_NAME(13) = "F1 "
            .CntFP.mcntFPstrB_NAME(13) = "担当者"
            .CntFP.mcntFPcolBColor(13) = Color.LightGray
            .CntFP.mcntFPcolFColor(13) = Color.Black

            .CntFP.mcntFPintF_FUNC(17) = False
            .CntFP.mcntFPstrL_NAME(17) = "F5 "
            .CntFP.mcntFPstrB_NAME(17) = "設定"
            .CntFP.mcntFPcolBColor(17) = Color.LightGray
            .CntFP.mcntFPcolFColor(17) = Color.Black

            ' Copies the enabled flags of slots 1 to 24 into the dialog's Fkey array and draws the
            ' key bar from them.
            For ii = 1 To 24
                .Fkey(ii) = .CntFP.mcntFPintF_FUNC(ii)
            Next
            .CntFP.cntsubFP_Disp(1)

            .mblnChk_Cancel = False

            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()

            ' Overrides the initial state. Only exit, cancel, run and the two second-bank keys
            ' start enabled. Display, print, PDF, CSV and re-analysis stay off until
            ' gFrmプリント範囲_Out enables F9 after a run that found rows.
            .Fkey(1) = True
            .Fkey(3) = True
            .Fkey(5) = False
            .Fkey(6) = False
            .Fkey(7) = False
            .Fkey(8) = False
            .Fkey(9) = False
            .Fkey(12) = True
            .Fkey(13) = True
            .Fkey(17) = True
            .subFkey_Function()

            ' Default selections are the first vertical measure, the third period option and the
            ' second horizontal measure. With the default labels these are sales quantity, monthly
            ' and sales value.
            .gudtラジオボックス項目Data(1).mblnchkNm1_Chk = True
            .gudtラジオボックス項目Data(2).mblnchkNm3_Chk = True
            .gudtラジオボックス項目Data(3).mblnchkNm2_Chk = True

            ' gudtCommandData was filled during Load, so the processing type is known before the
            ' dialog opens.
            subCommand_処理()

            ' Control stays here until the dialog closes. All fetch and ranking work happens in
            ' the event handlers meanwhile.
            .ShowDialog()

            ' Mono ignores Close on a disabled form, so the start form is enabled first.
            Me.Enabled = True
            Me.Close()
        End With
    End Sub
    ''' <summary>
    ''' The first command-line token sets gint処理タイプ, and an empty token gives 0.
    ''' </summary>
    Private Sub subCommand_処理()

        If gudtCommandData(1).mstrCommand = "" Then
            gint処理タイプ = 0
        Else
            ' Val reads only leading digits, so "3x" gives 3 and a non-numeric token gives 0
            ' instead of an error.
            gint処理タイプ = CInt(Val(gudtCommandData(1).mstrCommand))
        End If

    End Sub
    ''' <summary>
    ''' Only designer initialization happens here. Connection, settings and definitions are set up
    ''' in Load.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        Call InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub


    ''' <summary>
    ''' Loads the definition file when it exists, otherwise writes defaults first, and in both cases
    ''' converts the definitions into the shared tables.
    ''' </summary>
    Private Sub subXml_画面定義_Read()

        ' The startup path has no trailing separator and the relative path starts with a
        ' backslash, so plain concatenation gives a full path.
        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File

        If System.IO.File.Exists(mstrXml画面定義_File) = True Then

            Dim sr As New System.IO.StreamReader(mstrXml画面定義_File, Shift_JIS)

            ' The conversion runs inside the same Try as deserialization. A malformed number in
            ' any definition field therefore also ends in message 90 and closing the form.
            Try

                '逆シリアル化し、XML文書を読み込む
                mXml画面定義 = CType(serializer.Deserialize(sr), XmlData)

                'ファイルを閉じる
                sr.Close()

                'リスト定義格納
                subXml_to_項目Data()

            Catch ex As System.Exception
                ' Message 90 is shown only if FncGET_MSG finds it.
                With gobjCommDB
                    If .FncGET_MSG(90, 90) Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                ' The reader may already be closed when conversion failed, and closing a
                ' StreamReader twice is allowed.
                sr.Close()
                ' The form is closed while Load is still running, so the rest of Load still
                ' executes after this returns.
                Me.Close()
            End Try
        Else

            'XMLファイルが存在しない場合 デフォルト値書込処理
            subXML_NoFile()

            'リスト定義格納変数読込処理
            subXml_to_項目Data()

        End If

    End Sub
    ''' <summary>
    ''' Fills every field of mXml画面定義 with a default definition line and writes the structure to the
    ''' full path, creating or overwriting the file. The INI folder under the startup path must
    ''' exist for the write to succeed.
    ''' </summary>
    Private Sub subXML_NoFile()

        ' Xml名称 is only a column legend in the file and is never split. Its names give the field
        ' order that sub各項目定義変換処理 reads at indexes 1 to 18, with index 0 a placeholder.
        mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
        mXml画面定義.Xmlタイトル = "Dummy,           ,0001,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,単 品 ＡＢＣＺ 分  析                                      ,                  ,"
        ' Traced through the legend, the store line gives Flag 1, Key 3, position 220,110, range 0
        ' to 99999 and a maximum of 5 bytes. Leading zeros vanish in CInt and CLng.
        mXml画面定義.Xml店舗 = "Dummy,店舗コード*:   ,0001,003,0220,0110,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xml年月 = "Dummy,基準年月*:     ,0001,000,0220,0160,0002,0001,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"
        mXml画面定義.Xml日付 = "Dummy,対象日付*:     ,0001,001,0220,0185,0003,0001,0900,00000,0002,日付                  ,000000001,0000000000000,0000088888888,0000000007,00000000,基準日付を設定してください。                                   ,                  ,"
        mXml画面定義.Xml大分類 = "Dummy,大分類*:     ,0001,004,0220,0215,0004,0001,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = "Dummy,分類*:         ,0001,005,0220,0265,0005,0001,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml部門 = "Dummy,部門*:      　 ,0001,006,0220,0315,0006,0001,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml仕入先 = "Dummy,仕入先*:     ,0000,007,0220,0386,0000,0000,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        mXml画面定義.Xmlメーカー = "Dummy,メーカー*: ,0001,008,0220,0365,0007,0001,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xml商品 = "Dummy,商品*:         ,0001,010,0220,0415,0008,0000,0101,00001,0000,商品　　              ,000000001,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = "Dummy,得意先*:     ,0000,012,0220,0554,0000,0000,0022,00001,0000,得意先　              ,000000001,0000000000000,0000000999999,0000000005,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml担当者 = "Dummy,担当者*:   　,0000,011,0220,0234,0000,0000,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス = "Dummy,クラス*:   　,0000,009,0220,0498,0000,0000,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"

        ' Item 13 holds the rank percentages: InitFrom 70 and InitTo 90 after CLng. sub条件把握 reads
        ' the live A and B shares from txt委託From and txt委託To.
        mXml画面定義.Xml委託 = "Dummy,ランク設定 :   ,0001,019,0220,0480,0009,0001,0999,00001,0001,　　累積構成比(Ａランク)　　　　　累積構成比(Ｂランク)    ,000000001,0000000000070,0000000000090,0000000002,00000000,ＡＢランクの累積構成比を設定してください。　             　　　,                  ,"
        mXml画面定義.Xmlレポート = "Dummy,レポート : ,0000,015,0220,0520,0000,0000,0999,00001,0001,レポート　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レポート番号を設定してください。　０－９９９９  　　       ,                  ,"
        mXml画面定義.Xmlレジ = "Dummy,レジ番号 :     ,0000,020,0220,0430,0000,0000,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"

        ' Item 16 has a blank InitFrom and a letter InitTo, which CLng could not parse. That is
        ' why sub各項目定義変換処理 keeps both bounds of index 16 as strings.
        mXml画面定義.Xml品番 = "Dummy,品番*: 　　　　,0000,021,0220,0436,0000,0000,0030,00001,0000,品番番号　            ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。　　　　　　　　　　　　     　　  ,                  ,"
        mXml画面定義.Xmlカラー = "Dummy,カラー*: 　　,0000,021,0220,0436,0000,0000,1308,00001,0000,カラー　　            ,000000001,0000000000000,0000000000999,0000000003,00000001,カラー番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xmlサイズ = "Dummy,サイズ*: 　　,0000,021,0220,0486,0000,0000,1306,00001,0000,サイズ                ,000000001,0000000000000,0000000000099,0000000003,00000001,サイズ番号を設定してください。　　　　　　　　　　　　     ,                  ,"

        mXml画面定義.Xml季節 = "Dummy,シーズン*: 　　,0000,021,0220,0340,0000,0001,1303,00001,0000,シーズン              ,000000001,0000000000000,0000000000009,0000000001,00000001,シーズン番号を設定してください。　　　　　　　　　　　　   ,                  ,"

        mXml画面定義.Xml年月日 = "Dummy,  仕入期間*: ,0000,001,0220,0308,0000,0001,0900,00001,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,仕入期間を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日２ = "Dummy,年月日２*: ,0000,001,0220,0436,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日３ = "Dummy,年月日３*: ,0000,001,0220,0486,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日４ = "Dummy,年月日４*: ,0000,001,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"


        ' Checkbox lines are laid out as flag, group caption, X, Y, width and height, then eight
        ' groups of flag, X, Y and caption. This matches indexes 1 to 38 in subチェックボックス定義変換処理.
        mXml画面定義.Xmlチェック1 = "Dummy,0,プリント店舗,220,430,590,062,1,152,024,個別店舗,1,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6            ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlチェック2 = "Dummy,0,０を印字する,220,500,590,062,1,152,024,数量０を印字する,0,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,0,588,014,box7,0,588,014,box8,"

        ' The radio lines use the checkbox layout. The full-width space before Dummy sits in index
        ' 0, which the converter never reads.
        mXml画面定義.Xmlラジオ1 = "　Dummy,1,縦軸項目　　,820,100,180,250,1,040,030,売上数  ,1,040,055,売上額  ,1,040,080,仕入数  ,1,040,105,仕入額  ,1,040,130,在庫数　,1,040,155,在庫額　        ,1,040,180,粗利益率,1,040,205,粗利益額,"
        mXml画面定義.Xmlラジオ2 = "　Dummy,1,期間指定    ,010,100,200,300,1,040,040,日 次   ,1,040,080,週      ,1,040,120,月　次  ,1,040,160,４半期  ,1,040,200,年　次  ,1,040,240,期間指定        ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlラジオ3 = "　Dummy,1,横軸項目    ,820,360,180,250,1,040,030,売上数  ,1,040,055,売上額  ,1,040,080,仕入数  ,1,040,105,仕入額  ,1,040,130,在庫数　,1,040,155,在庫額　        ,1,040,180,粗利益率,1,040,205,粗利益額,"

        ' sub帳票ヘッダー項目定義変換処理 reads indexes 1 to 30, so each header line needs at least 31 comma
        ' fields. The trailing empty fields provide them.
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,縦ランク,横ランク,商品ｺｰﾄﾞ,商品名称,売単価,仕入数量,仕入金額,売上数量,売上金額,粗利益率,粗利益額,在庫数量,在庫金額,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,    ,        ,         ,        ,        ,      ,      ,        ,        ,      ,      ,        ,        ,      ,      ,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,部門,部門名称,売上点数,売上金額,構成比,前年比,売上点数,売上金額,構成比,前年比,売上点数,売上金額,構成比,前年比,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,ｱｲﾃﾑ,ｱｲﾃﾑ名称,ﾌﾞﾗﾝﾄﾞ,ﾌﾞﾗﾝﾄﾞ名称,分類小計,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        ' An empty printer name leaves header slot 11 unset in Shown.
        mXml画面定義.Xmlプリンター = ""


        ' Passing False as the append flag truncates any existing file, and the writer encodes
        ' with Shift_JIS like the reader.
        Dim sw As New System.IO.StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        'シリアル化し、XML定義ファイル出力
        serializer.Serialize(sw, mXml画面定義)
        'ファイルを閉じる
        sw.Close()

    End Sub

    ''' <summary>
    ''' Splits each definition line on commas and stores it in a fixed slot. Items use slots 0 to
    ''' 23, checkboxes 1 and 2, radio groups 1 to 3 and report headers 1 to 4, and the command line
    ''' is split last. These slot numbers are what the filter builder and the range dialog index by,
    ''' for example 1 store, 13 rank setting and 16 item number.
    ''' </summary>
    Private Sub subXml_to_項目Data()

        gudt項目Data(0).mintHome = 14

        Dim strRet As String()

        ' A field that is Nothing splits into a one-element array, so its converter fails at index
        ' 1. Every definition field needs a full line.
        strRet = Split(mXml画面定義.Xmlタイトル, ",")
        sub各項目定義変換処理(strRet, 0)

        strRet = Split(mXml画面定義.Xml店舗, ",")
        sub各項目定義変換処理(strRet, 1)

        strRet = Split(mXml画面定義.Xml年月, ",")
        sub各項目定義変換処理(strRet, 2)

        strRet = Split(mXml画面定義.Xml日付, ",")
        sub各項目定義変換処理(strRet, 3)

        strRet = Split(mXml画面定義.Xml大分類, ",")
        sub各項目定義変換処理(strRet, 4)
        strRet = Split(mXml画面定義.Xml分類, ",")
        sub各項目定義変換処理(strRet, 5)
        strRet = Split(mXml画面定義.Xml部門, ",")
        sub各項目定義変換処理(strRet, 6)
        strRet = Split(mXml画面定義.Xml仕入先, ",")
        sub各項目定義変換処理(strRet, 7)
        strRet = Split(mXml画面定義.Xmlメーカー, ",")
        sub各項目定義変換処理(strRet, 8)
        strRet = Split(mXml画面定義.Xml商品, ",")
        sub各項目定義変換処理(strRet, 9)
        strRet = Split(mXml画面定義.Xml得意先, ",")
        sub各項目定義変換処理(strRet, 10)
        strRet = Split(mXml画面定義.Xml担当者, ",")
        sub各項目定義変換処理(strRet, 11)
        strRet = Split(mXml画面定義.Xmlクラス, ",")
        sub各項目定義変換処理(strRet, 12)

        strRet = Split(mXml画面定義.Xml委託, ",")
        sub各項目定義変換処理(strRet, 13)

        strRet = Split(mXml画面定義.Xmlレポート, ",")
        sub各項目定義変換処理(strRet, 14)

        strRet = Split(mXml画面定義.Xmlレジ, ",")
        sub各項目定義変換処理(strRet, 15)

        strRet = Split(mXml画面定義.Xml品番, ",")
        sub各項目定義変換処理(strRet, 16)

        strRet = Split(mXml画面定義.Xmlカラー, ",")
        sub各項目定義変換処理(strRet, 17)

        strRet = Split(mXml画面定義.Xmlサイズ, ",")
        sub各項目定義変換処理(strRet, 18)

        strRet = Split(mXml画面定義.Xml季節, ",")
        sub各項目定義変換処理(strRet, 19)

        strRet = Split(mXml画面定義.Xml年月日, ",")
        sub各項目定義変換処理(strRet, 20)
        strRet = Split(mXml画面定義.Xml年月日２, ",")
        sub各項目定義変換処理(strRet, 21)
        strRet = Split(mXml画面定義.Xml年月日３, ",")
        sub各項目定義変換処理(strRet, 22)
        strRet = Split(mXml画面定義.Xml年月日４, ",")
        sub各項目定義変換処理(strRet, 23)

        strRet = Split(mXml画面定義.Xmlチェック1, ",")
        subチェックボックス定義変換処理(strRet, 1)

        strRet = Split(mXml画面定義.Xmlチェック2, ",")
        subチェックボックス定義変換処理(strRet, 2)


        strRet = Split(mXml画面定義.Xmlラジオ1, ",")
        subラジオボックス定義変換処理(strRet, 1)
        strRet = Split(mXml画面定義.Xmlラジオ2, ",")
        subラジオボックス定義変換処理(strRet, 2)
        strRet = Split(mXml画面定義.Xmlラジオ3, ",")
        subラジオボックス定義変換処理(strRet, 3)


        strRet = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        sub帳票ヘッダー項目定義変換処理(strRet, 1)
        strRet = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        sub帳票ヘッダー項目定義変換処理(strRet, 2)
        strRet = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        sub帳票ヘッダー項目定義変換処理(strRet, 3)
        strRet = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        sub帳票ヘッダー項目定義変換処理(strRet, 4)

        ' The printer name is kept in a global as well as in the structure.
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        ' Split on an empty command line returns one empty element, so gudtCommandData(1) gets ""
        ' and subCommand_処理 later sets type 0.
        strRet = Split(mstrCommand, ",")
        subＣｏｍｍａｎｄ項目定義変換処理(strRet)

    End Sub

    ''' <summary>
    ''' Copies one checkbox group's layout from the split line. Numbers go through CInt and flags
    ''' through CBool, so "1" becomes True and "0" becomes False.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData As String(), ByVal ii As Integer)

        gudtチェックボックス項目Data(ii).mintFlag = CInt(strData(1))
        gudtチェックボックス項目Data(ii).mstrGbxNm = strData(2)
        gudtチェックボックス項目Data(ii).mintLocationX = CInt(strData(3))
        gudtチェックボックス項目Data(ii).mintLocationY = CInt(strData(4))
        gudtチェックボックス項目Data(ii).mintSizeWidth = CInt(strData(5))
        gudtチェックボックス項目Data(ii).mintSizeHeight = CInt(strData(6))
        gudtチェックボックス項目Data(ii).mblnchkNm1Flag = CBool(strData(7))
        gudtチェックボックス項目Data(ii).mintchkNm1_X = CInt(strData(8))
        gudtチェックボックス項目Data(ii).mintchkNm1_Y = CInt(strData(9))
        ' Only the box captions are trimmed. The group caption at index 2 keeps its padding.
        gudtチェックボックス項目Data(ii).mstrchkNm1 = strData(10).Trim
        gudtチェックボックス項目Data(ii).mblnchkNm2Flag = CBool(strData(11))
        gudtチェックボックス項目Data(ii).mintchkNm2_X = CInt(strData(12))
        gudtチェックボックス項目Data(ii).mintchkNm2_Y = CInt(strData(13))
        gudtチェックボックス項目Data(ii).mstrchkNm2 = strData(14).Trim
        gudtチェックボックス項目Data(ii).mblnchkNm3Flag = CBool(strData(15))
        gudtチェックボックス項目Data(ii).mintchkNm3_X = CInt(strData(16))
        gudtチェックボックス項目Data(ii).mintchkNm3_Y = CInt(strData(17))
        gudtチェックボックス項目Data(ii).mstrchkNm3 = strData(18).Trim
        gudtチェックボックス項目Data(ii).mblnchkNm4Flag = CBool(strData(19))
        gudtチェックボックス項目Data(ii).mintchkNm4_X = CInt(strData(20))
        gudtチェックボックス項目Data(ii).mintchkNm4_Y = CInt(strData(21))
        gudtチェックボックス項目Data(ii).mstrchkNm4 = strData(22).Trim
        gudtチェックボックス項目Data(ii).mblnchkNm5Flag = CBool(strData(23))
        gudtチェックボックス項目Data(ii).mintchkNm5_X = CInt(strData(24))
        gudtチェックボックス項目Data(ii).mintchkNm5_Y = CInt(strData(25))
        gudtチェックボックス項目Data(ii).mstrchkNm5 = strData(26).Trim
        gudtチェックボックス項目Data(ii).mblnchkNm6Flag = CBool(strData(27))
        gudtチェックボックス項目Data(ii).mintchkNm6_X = CInt(strData(28))
        gudtチェックボックス項目Data(ii).mintchkNm6_Y = CInt(strData(29))
        gudtチェックボックス項目Data(ii).mstrchkNm6 = strData(30).Trim
        gudtチェックボックス項目Data(ii).mblnchkNm7Flag = CBool(strData(31))
        gudtチェックボックス項目Data(ii).mintchkNm7_X = CInt(strData(32))
        gudtチェックボックス項目Data(ii).mintchkNm7_Y = CInt(strData(33))
        gudtチェックボックス項目Data(ii).mstrchkNm7 = strData(34).Trim
        gudtチェックボックス項目Data(ii).mblnchkNm8Flag = CBool(strData(35))
        gudtチェックボックス項目Data(ii).mintchkNm8_X = CInt(strData(36))
        gudtチェックボックス項目Data(ii).mintchkNm8_Y = CInt(strData(37))
        gudtチェックボックス項目Data(ii).mstrchkNm8 = strData(38).Trim


    End Sub

    ''' <summary>
    ''' Same layout as the checkbox converter. The eight buttons per group correspond to the rbnN_1
    ''' to rbnN_8 controls that sub条件把握 reads.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData As String(), ByVal ii As Integer)

        gudtラジオボックス項目Data(ii).mintFlag = CInt(strData(1))
        gudtラジオボックス項目Data(ii).mstrGbxNm = strData(2)
        gudtラジオボックス項目Data(ii).mintLocationX = CInt(strData(3))
        gudtラジオボックス項目Data(ii).mintLocationY = CInt(strData(4))
        gudtラジオボックス項目Data(ii).mintSizeWidth = CInt(strData(5))
        gudtラジオボックス項目Data(ii).mintSizeHeight = CInt(strData(6))
        gudtラジオボックス項目Data(ii).mblnchkNm1Flag = CBool(strData(7))
        gudtラジオボックス項目Data(ii).mintchkNm1_X = CInt(strData(8))
        gudtラジオボックス項目Data(ii).mintchkNm1_Y = CInt(strData(9))
        gudtラジオボックス項目Data(ii).mstrchkNm1 = strData(10).Trim
        gudtラジオボックス項目Data(ii).mblnchkNm2Flag = CBool(strData(11))
        gudtラジオボックス項目Data(ii).mintchkNm2_X = CInt(strData(12))
        gudtラジオボックス項目Data(ii).mintchkNm2_Y = CInt(strData(13))
        gudtラジオボックス項目Data(ii).mstrchkNm2 = strData(14).Trim
        gudtラジオボックス項目Data(ii).mblnchkNm3Flag = CBool(strData(15))
        gudtラジオボックス項目Data(ii).mintchkNm3_X = CInt(strData(16))
        gudtラジオボックス項目Data(ii).mintchkNm3_Y = CInt(strData(17))
        gudtラジオボックス項目Data(ii).mstrchkNm3 = strData(18).Trim
        gudtラジオボックス項目Data(ii).mblnchkNm4Flag = CBool(strData(19))
        gudtラジオボックス項目Data(ii).mintchkNm4_X = CInt(strData(20))
        gudtラジオボックス項目Data(ii).mintchkNm4_Y = CInt(strData(21))
        gudtラジオボックス項目Data(ii).mstrchkNm4 = strData(22).Trim
        gudtラジオボックス項目Data(ii).mblnchkNm5Flag = CBool(strData(23))
        gudtラジオボックス項目Data(ii).mintchkNm5_X = CInt(strData(24))
        gudtラジオボックス項目Data(ii).mintchkNm5_Y = CInt(strData(25))
        gudtラジオボックス項目Data(ii).mstrchkNm5 = strData(26).Trim
        gudtラジオボックス項目Data(ii).mblnchkNm6Flag = CBool(strData(27))
        gudtラジオボックス項目Data(ii).mintchkNm6_X = CInt(strData(28))
        gudtラジオボックス項目Data(ii).mintchkNm6_Y = CInt(strData(29))
        gudtラジオボックス項目Data(ii).mstrchkNm6 = strData(30).Trim
        gudtラジオボックス項目Data(ii).mblnchkNm7Flag = CBool(strData(31))
        gudtラジオボックス項目Data(ii).mintchkNm7_X = CInt(strData(32))
        gudtラジオボックス項目Data(ii).mintchkNm7_Y = CInt(strData(33))
        gudtラジオボックス項目Data(ii).mstrchkNm7 = strData(34).Trim
        gudtラジオボックス項目Data(ii).mblnchkNm8Flag = CBool(strData(35))
        gudtラジオボックス項目Data(ii).mintchkNm8_X = CInt(strData(36))
        gudtラジオボックス項目Data(ii).mintchkNm8_Y = CInt(strData(37))
        gudtラジオボックス項目Data(ii).mstrchkNm8 = strData(38).Trim

    End Sub
    ''' <summary>
    ''' Maps indexes 1 to 18 of one item line onto the item table slot ii, converting the numeric
    ''' fields with CInt or CLng. Leading zeros disappear, so "0001" gives 1.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData As String(), ByVal ii As Integer)

        gudt項目Data(ii).mstrName = strData(1)
        gudt項目Data(ii).mintFlag = CInt(strData(2))
        gudt項目Data(ii).mintKey = CInt(strData(3))
        gudt項目Data(ii).mintPosX = CInt(strData(4))
        gudt項目Data(ii).mintPosY = CInt(strData(5))
        gudt項目Data(ii).mintIndex = CInt(strData(6))
        gudt項目Data(ii).mintTabStop = CInt(strData(7))
        gudt項目Data(ii).mintHome = CInt(strData(8))
        gudt項目Data(ii).mintOrder = CInt(strData(9))
        gudt項目Data(ii).mintNoteFlag = CInt(strData(10))
        gudt項目Data(ii).mstrNoteContents = strData(11)

        ' ToTxtFlag is kept only when Flag is 1. Any other flag forces 0, and sub集計明細_共通項目作成 then
        ' filters on the From value alone, for example 仕入先 with Flag 0 gets ToTxtFlag 0.
        If gudt項目Data(ii).mintFlag = 1 Then
            gudt項目Data(ii).mintToTxtFlag = CInt(strData(12))
        Else
            gudt項目Data(ii).mintToTxtFlag = 0
        End If

        ' Index 16 is the item-number entry, whose bounds are text. InitFrom keeps its spaces and
        ' only InitTo is trimmed.
        If ii = 16 Then
            gudt項目Data(ii).mstrInitFrom = strData(13)
            gudt項目Data(ii).mstrInitTo = strData(14).Trim
        Else
            ' CLng("0000000099999") gives 99999. A non-numeric bound raises an error, which the
            ' Try in subXml_画面定義_Read catches only when the file existed.
            gudt項目Data(ii).mlngInitFrom = CLng(strData(13))
            gudt項目Data(ii).mlngInitTo = CLng(strData(14))
        End If

        gudt項目Data(ii).mintNnsMaxByte = CInt(strData(15))
        gudt項目Data(ii).mintCopyFlag = CInt(strData(16))
        ' Memo1 and Memo2 are stored untrimmed; Shown trims the title when it uses Memo1 of item
        ' 0.
        gudt項目Data(ii).mstrMemo1 = strData(17)
        gudt項目Data(ii).mstrMemo2 = strData(18)

    End Sub

    ''' <summary>
    ''' Moves the first five command-line tokens into command slots 1 to 5 and ignores any further
    ''' tokens. Slots past the last token keep their previous contents.
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData As String())

        Dim ii As Integer

        For ii = 0 To strData.GetUpperBound(0)
            Select Case ii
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
    ''' Stores the 30 header captions of one report header line untrimmed, so padding in the
    ''' definition file reaches the report as written.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData As String(), ByVal ii As Integer)

        gudt帳票ヘッダー項目Data(ii).mstrHeaderNm1 = strData(1)
        gudt帳票ヘッダー項目Data(ii).mstrHeaderNm2 = strData(2)
        gudt帳票ヘッダー項目Data(ii).mstrHeaderNm3 = strData(3)
        gudt帳票ヘッダー項目Data(ii).mstrHeaderNm4 = strData(4)
        gudt帳票ヘッダー項目Data(ii).mstrHeaderNm5 = strData(5)
        gudt帳票ヘッダー項目Data(ii).mstrHeaderNm6 = strData(6)
        gudt帳票ヘッダー項目Data(ii).mstrHeaderNm7 = strData(7)
        gudt帳票ヘッダー項目Data(ii).mstrHeaderNm8 = strData(8)
        gudt帳票ヘッダー項目Data(ii).mstrHeaderNm9 = strData(9)
        gudt帳票ヘッダー項目Data(ii).mstrHeaderNm10 = strData(10)
        gudt帳票ヘッダー項目Data(ii).mstrHeaderNm11 = strData(11)
        gudt帳票ヘッダー項目Data(ii).mstrHeaderNm12 = strData(12)
        gudt帳票ヘッダー項目Data(ii).mstrHeaderNm13 = strData(13)
        gudt帳票ヘッダー項目Data(ii).mstrHeaderNm14 = strData(14)
        gudt帳票ヘッダー項目Data(ii).mstrHeaderNm15 = strData(15)
        gudt帳票ヘッダー項目Data(ii).mstrHeaderNm16 = strData(16)
        gudt帳票ヘッダー項目Data(ii).mstrHeaderNm17 = strData(17)
        gudt帳票ヘッダー項目Data(ii).mstrHeaderNm18 = strData(18)
        gudt帳票ヘッダー項目Data(ii).mstrHeaderNm19 = strData(19)
        gudt帳票ヘッダー項目Data(ii).mstrHeaderNm20 = strData(20)
        gudt帳票ヘッダー項目Data(ii).mstrHeaderNm21 = strData(21)
        gudt帳票ヘッダー項目Data(ii).mstrHeaderNm22 = strData(22)
        gudt帳票ヘッダー項目Data(ii).mstrHeaderNm23 = strData(23)
        gudt帳票ヘッダー項目Data(ii).mstrHeaderNm24 = strData(24)
        gudt帳票ヘッダー項目Data(ii).mstrHeaderNm25 = strData(25)
        gudt帳票ヘッダー項目Data(ii).mstrHeaderNm26 = strData(26)
        gudt帳票ヘッダー項目Data(ii).mstrHeaderNm27 = strData(27)
        gudt帳票ヘッダー項目Data(ii).mstrHeaderNm28 = strData(28)
        gudt帳票ヘッダー項目Data(ii).mstrHeaderNm29 = strData(29)
        gudt帳票ヘッダー項目Data(ii).mstrHeaderNm30 = strData(30)


    End Sub


    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)

        Select Case e

        End Select

    End Sub


    ''' <summary>
    ''' Each time the dialog reports it is shown, the header title is redrawn and the cursor goes to
    ''' the store From box.
    ''' </summary>
    Public Sub gFrmプリント範囲_ShownGo()

        With gFrmプリント範囲

            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_Disp()

            .txt店舗From.Focus()
        End With

    End Sub


    ''' <summary>
    ''' Chooses where input starts. With processing store 99999 the store From box gets focus when
    ''' the store item is enabled (Flag 1). Otherwise the date-range box gets focus and the store
    ''' free-selection list is opened. A fixed processing store skips straight to the date From box.
    ''' </summary>
    Public Sub gFrmプリント範囲_Disp_New_Go()

        With gFrmプリント範囲
            If gintIni処理店舗 = 99999 Then
                If .gudt項目Data(1).mintFlag = 1 Then
                    .txt店舗From.Focus()
                Else

                    .txt年月日From.Focus()
                    .Sub店舗自由選択()
                End If
            Else
                .txt日付From.Focus()
            End If

        End With

    End Sub

    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)

        With gFrmプリント範囲

            Select Case e


            End Select

        End With

    End Sub

    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)

        ' Returns quietly once the dialog reference has been released.
        If gFrmプリント範囲 Is Nothing Then
            Exit Sub
        End If

        With gFrmプリント範囲
            If .mblnChk_Cancel = False Then
                Select Case e
                    Case Else

                End Select
            End If
            ' The cancel flag is cleared after every lost-focus event, so it affects one event
            ' only.
            .mblnChk_Cancel = False
        End With
    End Sub


    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)

        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select
    End Sub
    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)

        Select Case e
            Case 1


            Case 2

            Case 3

            Case 4

            Case 5

        End Select
    End Sub
    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)

        Select Case e
            Case 1


            Case 2

            Case 3

            Case 4

            Case 5

        End Select
    End Sub
    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)

        Select Case e

            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select

    End Sub
    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)

        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select

    End Sub
    ''' <summary>
    ''' Loads a free-selection list the first time its control gains focus. The first check skips
    ''' repeats of the same code. The flags stop a reload when focus later comes back, so 102, 104
    ''' and 102 load the department list once.
    ''' </summary>
    Public Sub gFrmプリント範囲_Got(ByVal e As Integer)

        If Me.mintBakGot_e = e Then
            Exit Sub
        End If

        Me.mintBakGot_e = e


        With gFrmプリント範囲

            Select Case e

                Case 1000000 + (100 * 1) + 2


                Case 102

                    ' Code 102 opens the department list, 104 the maker list and 105 the season
                    ' list. The matching flag is set after the call returns.
                    If mblnBumonFree_Get = False Then
                        .Sub部門自由選択()
                        mblnBumonFree_Get = True
                    End If


                Case 1000000 + (100 * 4) + 2


                Case 104

                    If mblnMakerFree_Get = False Then
                        .Subメーカー自由選択()
                        mblnMakerFree_Get = True
                    End If

                Case 105

                    If mblnkisetFree_Get = False Then
                        .Sub季節自由選択()
                        mblnkisetFree_Get = True
                    End If
                Case 1000000 + (100 * 4) + 3


            End Select
        End With

    End Sub


    'Main 売上、仕入、在庫データ格納変数宣言
    'JAN, 店部門, ＪＡＮ名称, Ｄ小計, Ｕ小計, 
    'S, 仕入価格, S, 仕入数, S,仕入値引金額, S,仕入額
    'U, 仕入数, U,仕入額, U,粗利益額, U,売上数, U,売上額, U,粗利益額, 
    'Z, 仕入価格, Z, 仕入数, Z,仕入値引金額, Z,仕入額, Z, 売上数, Z, 売上額
    'A, 粗利益率, A, 粗利益額
    'ZONE, T_Rank, Y_Rank
    Private Sub subdtbData_To_dtbMain_Syori(ByVal Type As Integer)
        'type 0:商品マスタ  1:仕入データ 2:売上データ 3:在庫データ
        Dim ii As Integer
        ' Merges every row of gudtOutTable_1 from the last fetch into gdtbMain. The four cases
        ' differ only in the type passed on: 0 master, 1 purchase, 2 sales, 3 stock.
        Dim Max As Integer

        With gFrm集計明細
            Select Case Type
                Case 0
                    Max = .gudtOutTable_1.Rows.Count
                    For ii = 0 To Max - 1
                        subRowData_Syori(0, .gudtOutTable_1.Rows.Item(ii))
                    Next
                Case 1
                    Max = .gudtOutTable_1.Rows.Count
                    For ii = 0 To Max - 1
                        subRowData_Syori(1, .gudtOutTable_1.Rows.Item(ii))
                    Next
                Case 2
                    Max = .gudtOutTable_1.Rows.Count
                    For ii = 0 To Max - 1
                        subRowData_Syori(2, .gudtOutTable_1.Rows.Item(ii))
                    Next
                Case 3
                    Max = .gudtOutTable_1.Rows.Count
                    For ii = 0 To Max - 1
                        subRowData_Syori(3, .gudtOutTable_1.Rows.Item(ii))
                    Next
            End Select

        End With
    End Sub

    ''' <summary>
    ''' Looks up the row's product code in gdtbMain by primary key. A new code is inserted and an
    ''' existing one gets the fetched values added. Running the master fetch first lets most names
    ''' come from it rather than from per-row lookups.
    ''' </summary>
    Private Sub subRowData_Syori(ByVal intTYpe As Integer, ByVal dROW As DataRow)

        Dim KeyVal(0) As Object
        Dim rowFind As DataRow

        ' gItemData.lngJAN is how the code reaches subMain_Insert, so it must be set before either
        ' branch runs.
        gItemData.lngJAN = dROW.Item("GSYOHN")
        KeyVal(0) = gItemData.lngJAN

        ' Rows.Find needs the primary key set in subMainDataTable_Set. The sorted copies made by
        ' ranking still have it, because Clone copies the schema and its key.
        rowFind = gdtbMain.Rows.Find(KeyVal)
        If rowFind Is Nothing Then
            subMain_Insert(intTYpe, dROW)
        Else
            subMain_Update(intTYpe, rowFind, dROW)
        End If
    End Sub
    'Main 売上、仕入、在庫データ格納変数宣言
    'JAN, 店部門, ＪＡＮ名称, Ｄ小計, Ｕ小計, 
    'S, 仕入価格, S, 仕入数, S,仕入値引金額, S,仕入額
    'U, 仕入数, U,仕入額, U,粗利益額, U,売上数, U,売上額, U,粗利益額, 
    'Z, 仕入価格, Z, 仕入数, Z,仕入値引金額, Z,仕入額, Z, 売上数, Z, 売上額
    'A, 粗利益率, A, 粗利益額
    'ZONE, T_Rank, Y_Rank
    Private Sub subMain_Insert(ByVal intType As Integer, ByVal dRow As DataRow)
        ' Builds a row for a new product code. For type 0 the four descriptive columns come from
        ' the fetched row's SYOHN_ columns. For any other type they come from a product master
        ' lookup and keep their defaults (0 or "") when the lookup fails. The fetched measures are
        ' then added before the row joins the table.
        Dim dr As DataRow   '行

        dr = gdtbMain.NewRow
        dr.Item("JAN") = gItemData.lngJAN
        If intType = 0 Then
            ' CInt rounds to the nearest whole number with ties to even, so 123.5 gives 124 and
            ' 124.5 gives 124 in these columns.
            dr.Item("BUMON") = CInt(dRow.Item("SYOHN_KOSU"))
            dr.Item("NAME") = CStr(dRow.Item("SYOHN_NAME"))
            dr.Item("UKIN") = CInt(dRow.Item("SYOHN_DKEI"))
            dr.Item("UKINS") = CInt(dRow.Item("SYOHN_UKEI"))

        Else
            With gobjSyohn
                .sub商品_Clear_All()
                .mudtSYOHN(0).mintKAISYA = gintIni会社
                .mudtSYOHN(0).mlngCD = gItemData.lngJAN
                If .fnc商品_get() Then
                    dr.Item("BUMON") = .mudtSYOHN(0).mintBUMON
                    dr.Item("NAME") = .mudtSYOHN(0).mstrNM
                    dr.Item("UKIN") = .mudtSYOHN(0).mdecUKIN
                    dr.Item("UKINS") = .mudtSYOHN(0).mdecUKINS
                End If
            End With
            ' The update runs on the detached new row, whose measure columns already hold their
            ' default 0, so the sums start from zero.
            subMain_Update(intType, dr, dRow)

        End If
        ' JAN is the primary key, so adding a second row with the same code raises a constraint
        ' error. The Find in subRowData_Syori prevents that.
        gdtbMain.Rows.Add(dr)

    End Sub

    ''' <summary>
    ''' Adds one fetched row's measures into a gdtbMain row. Purchase and stock add three columns
    ''' each, sales adds three and then recomputes margin, and type 0 changes nothing.
    ''' </summary>
    Private Sub subMain_Update(ByVal intType As Integer, ByVal rowFind As DataRow, ByVal dRow As DataRow)
        Select Case intType
            Case 1'仕入
                ' A DBNull in a fetched measure column makes CDec throw. The gdtbMain side always
                ' has a value because of the column defaults.
                rowFind.Item("S_KOSU") = CDec(rowFind.Item("S_KOSU")) + CDec(dRow.Item("SIRALL_KOSU"))
                rowFind.Item("S_DKEI") = CDec(rowFind.Item("S_DKEI")) + CDec(dRow.Item("SIRALL_DKEI"))
                rowFind.Item("S_UKEI") = CDec(rowFind.Item("S_UKEI")) + CDec(dRow.Item("SIRALL_UKEI"))
            Case 2'売上
                rowFind.Item("U_KOSU") = CDec(rowFind.Item("U_KOSU")) + CDec(dRow.Item("URIALL_KOSU"))
                rowFind.Item("U_DKEI") = CDec(rowFind.Item("U_DKEI")) + CDec(dRow.Item("URIALL_DKEI"))
                rowFind.Item("U_URKEI") = CDec(rowFind.Item("U_URKEI")) + CDec(dRow.Item("URIALL_URKEI"))
                Dim U_DK, U_UR, AK, AB As Decimal
                U_DK = CDec(rowFind.Item("U_DKEI"))
                U_UR = CDec(rowFind.Item("U_URKEI"))

                AK = U_UR - U_DK
                rowFind.Item("A_KIN") = AK
                ' Margin is sales value minus sales cost, summed per product across every sales
                ' row merged so far. The rate is set only when both margin and sales are positive,
                ' else it is 0, so a loss line lands in class 0 for the margin-rate ranking even
                ' when an earlier row gave it a rate. Example: sales 1000 and cost 700 give A_KIN
                ' 300 and A_RITU 30.
                If AK > 0 And U_UR > 0 Then
                    ' The rate is not rounded. With sales 3 and margin 1, A_RITU keeps all the
                    ' Decimal digits of 33.33…
                    AB = (AK / U_UR) * 100
                    rowFind.Item("A_RITU") = AB
                Else
                    rowFind.Item("A_RITU") = 0
                End If

            Case 3'在庫
                ' Stock totals add whatever the stock fetch returned. The signs applied to its
                ' sources are set in Fncデータ取得実行.
                rowFind.Item("Z_KOSU") = CDec(rowFind.Item("Z_KOSU")) + CDec(dRow.Item("TOT1_KOSU"))
                rowFind.Item("Z_DKEI") = CDec(rowFind.Item("Z_DKEI")) + CDec(dRow.Item("TOT1_DKEI"))
                rowFind.Item("Z_UKEI") = CDec(rowFind.Item("Z_UKEI")) + CDec(dRow.Item("TOT1_UKEI"))
        End Select

    End Sub
    ''' <summary>
    ''' Sums each measure over all rows of gdtbMain into the grand totals that ranking uses as 100
    ''' percent. It must run after all fetches are merged and before either ranking pass.
    ''' </summary>
    Private Sub subTotal_Get_Syori()


        Dim ii As Integer
        Dim Max As Integer

        Dim dRow As DataRow

        ' Totals are reset first, so a second run does not add to the previous one.
        gdecTS_Kosu = 0
        gdecTS_Dkei = 0
        gdecTS_Ukei = 0
        gdecTU_Kosu = 0
        gdecTU_Dkei = 0
        gdecTU_URkei = 0
        gdecTZ_Kosu = 0
        gdecTZ_Dkei = 0
        gdecTZ_Ukei = 0
        gdecTA_kin = 0
        gdecTA_ritu = 0

        Max = gdtbMain.Rows.Count

        For ii = 0 To Max - 1
            dRow = gdtbMain.Rows(ii)
            gdecTS_Kosu = gdecTS_Kosu + CDec(dRow.Item("S_KOSU"))
            gdecTS_Dkei = gdecTS_Dkei + CDec(dRow.Item("S_DKEI"))
            gdecTS_Ukei = gdecTS_Ukei + CDec(dRow.Item("S_UKEI"))

            gdecTU_Kosu = gdecTU_Kosu + CDec(dRow.Item("U_KOSU"))
            gdecTU_Dkei = gdecTU_Dkei + CDec(dRow.Item("U_DKEI"))
            gdecTU_URkei = gdecTU_URkei + CDec(dRow.Item("U_URKEI"))

            gdecTZ_Kosu = gdecTZ_Kosu + CDec(dRow.Item("Z_KOSU"))
            gdecTZ_Dkei = gdecTZ_Dkei + CDec(dRow.Item("Z_DKEI"))
            gdecTZ_Ukei = gdecTZ_Ukei + CDec(dRow.Item("Z_UKEI"))

            gdecTA_kin = gdecTA_kin + CDec(dRow.Item("A_KIN"))
            ' For the rate, the total counts rows with a nonzero A_RITU. For example, rates 30, 0
            ' and 12.5 give 2.
            If CDec(dRow.Item("A_RITU")) <> 0 Then
                gdecTA_ritu = gdecTA_ritu + 1
            End If
        Next

    End Sub
    'Main 売上、仕入、在庫データ格納変数宣言
    'JAN, 店部門, ＪＡＮ名称, Ｄ小計, Ｕ小計, 
    'S, 仕入価格, S, 仕入数, S,仕入値引金額, S,仕入額
    'U, 仕入数, U,仕入額, U,粗利益額, U,売上数, U,売上額, U,粗利益額, 
    'Z, 仕入価格, Z, 仕入数, Z,仕入値引金額, Z,仕入額, Z, 売上数, Z, 売上額
    'A, 粗利益率, A, 粗利益額
    'ZONE, T_Rank, Y_Rank
    Private Sub subMainDataTable_Set()
        '印刷用データテーブル
        gdtbMain.Clear()

        '主キーが列の配列を定義します。
        Dim ary(0) As DataColumn

        'テーブルのスキーマを作成します。
        ary(0) = gdtbMain.Columns.Add("JAN", GetType(Long))
        ' gdtbMain.Clear keeps columns, so this runs once in Load. A second call would fail,
        ' because adding an existing column name raises an error.
        gdtbMain.Columns("JAN").DefaultValue = 0
        ' The key on JAN lets subRowData_Syori find a product in one lookup and rejects duplicate
        ' codes.
        gdtbMain.PrimaryKey = ary

        gdtbMain.Columns.Add("BUMON", GetType(Integer))
        gdtbMain.Columns("BUMON").DefaultValue = 0

        gdtbMain.Columns.Add("NAME", GetType(String))
        gdtbMain.Columns("NAME").DefaultValue = ""

        gdtbMain.Columns.Add("UKIN", GetType(Decimal))
        gdtbMain.Columns("UKIN").DefaultValue = 0

        gdtbMain.Columns.Add("UKINS", GetType(Decimal))
        gdtbMain.Columns("UKINS").DefaultValue = 0


        ' Every measure defaults to 0, so rows created in subMain_Insert can be added to and
        ' summed without meeting DBNull.
        gdtbMain.Columns.Add("S_KOSU", GetType(Decimal))
        gdtbMain.Columns("S_KOSU").DefaultValue = 0

        gdtbMain.Columns.Add("S_DKEI", GetType(Decimal))
        gdtbMain.Columns("S_DKEI").DefaultValue = 0

        gdtbMain.Columns.Add("S_UKEI", GetType(Decimal))
        gdtbMain.Columns("S_UKEI").DefaultValue = 0


        gdtbMain.Columns.Add("U_KOSU", GetType(Decimal))
        gdtbMain.Columns("U_KOSU").DefaultValue = 0

        gdtbMain.Columns.Add("U_DKEI", GetType(Decimal))
        gdtbMain.Columns("U_DKEI").DefaultValue = 0

        gdtbMain.Columns.Add("U_URKEI", GetType(Decimal))
        gdtbMain.Columns("U_URKEI").DefaultValue = 0


        gdtbMain.Columns.Add("Z_KOSU", GetType(Decimal))
        gdtbMain.Columns("Z_KOSU").DefaultValue = 0

        gdtbMain.Columns.Add("Z_DKEI", GetType(Decimal))
        gdtbMain.Columns("Z_DKEI").DefaultValue = 0

        gdtbMain.Columns.Add("Z_UKEI", GetType(Decimal))
        gdtbMain.Columns("Z_UKEI").DefaultValue = 0


        gdtbMain.Columns.Add("A_RITU", GetType(Decimal))
        gdtbMain.Columns("A_RITU").DefaultValue = 0

        gdtbMain.Columns.Add("A_KIN", GetType(Decimal))
        gdtbMain.Columns("A_KIN").DefaultValue = 0


        ' T_RANKU and Y_RANKU receive classes 0 to 3 from the two ranking passes. ZONE receives 1
        ' to 16 from subランクアイテム数 and stays 0 until then.
        gdtbMain.Columns.Add("T_RANKU", GetType(Integer))
        gdtbMain.Columns("T_RANKU").DefaultValue = 0


        gdtbMain.Columns.Add("Y_RANKU", GetType(Integer))
        gdtbMain.Columns("Y_RANKU").DefaultValue = 0

        gdtbMain.Columns.Add("ZONE", GetType(Integer))
        gdtbMain.Columns("ZONE").DefaultValue = 0
    End Sub

    ''' <summary>
    ''' Runs the action for the function key code sent by the dialog. 17 opens the settings dialog
    ''' and 1 closes both forms. 9 re-ranks the rows already fetched after confirmation, and 12
    ''' checks, fetches, ranks and displays.
    ''' </summary>
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)
        Dim rtn As DialogResult
        '選択された印刷範囲ファイル名を表示
        With gFrmプリント範囲
            ' Slot 0 gets 20, matching the last step value that subデータランク処理 writes to slot 1. The
            ' fetch and rank steps advance slot 1 from 2 up to 20.
            .CntFP.mcntFPintPbar(0) = 20
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)

            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            Select Case e

                ' The settings form is modal and disposed when it closes, and then the key bar is
                ' redrawn.
                Case 17 'F5-2 設定
                    Dim Frm2 As New FrmMT2501_設定

                    Frm2.ShowDialog()

                    Frm2.Dispose()
                    Frm2 = Nothing

                    .CntFP.cntsubFP_Disp(1)

                Case 1 'プリント範囲へ

                    ' The staff number entered in the dialog is copied back so FormClosed can
                    ' store it into the initial settings.
                    glngIni担当者 = .glngIni担当者

                    .Close()

                    Me.Close()

                Case 9 '再分析
                    ' Re-analysis needs rows from an earlier run. It re-reads only the radio and
                    ' rank inputs, re-sorts and re-ranks the held rows, and reuses the grand
                    ' totals already computed, which the merged measures still match.
                    If gdtbMain.Rows.Count > 0 Then
                        rtn = MessageBox.Show(Me, "再分析は、ランク設定・縦軸項目・横軸項目 の変更のみ対応します" & _
                                                    vbCrLf & vbCrLf & "他の項目を変更した場合は、実行にて処理をしてください。" _
                                                    , "", _
                                                    MessageBoxButtons.OKCancel)
                        ' Cancel in the confirmation leaves the held rows and their ranks
                        ' untouched.
                        If rtn = DialogResult.OK Then
                            sub条件把握()
                            subデータランク処理()
                            sub分析表示実行()
                        End If
                    End If


                Case 12 '実行
                    ' An error flagged by the dialog stops the run before any data is cleared.
                    If fnc実行条件チェック() = False Then
                        Exit Sub
                    End If
                    sub条件把握()
                    If Fncデータ取得実行() = False Then
                        ' A cancelled fetch leaves part of the rows, so F9 is off until a run ends.
                        .Fkey(9) = False
                        .subFkey_Function()
                        Exit Sub
                    End If

                    ' When the fetch finds no rows, F9 is left as it was. Case 9 still does
                    ' nothing because gdtbMain was cleared.
                    If mdecRec_Cnt <= 0 Then
                        Exit Sub
                    End If
                    .Fkey(9) = True
                    .subFkey_Function()

                    '
                    subデータランク処理()
                    '
                    sub分析表示実行()
            End Select

        End With

        e = 0

    End Sub

    ''' <summary>
    ''' Returns False when the dialog has flagged an input error, and shows message 17 in the key
    ''' bar if it is found.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean
        fnc実行条件チェック = True

        With gFrmプリント範囲
            If .mblnERR_On = True Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                fnc実行条件チェック = False
                Exit Function
            End If
        End With

    End Function
    ''' <summary>
    ''' Turns the dialog's current radio and rank inputs into globals for fetching and ranking:
    ''' vertical measure type, period type, horizontal measure type, their captions and the A and B
    ''' percentages.
    ''' </summary>
    Private Sub sub条件把握()
        ' Types reset to 0 first. If no button in a group is checked, that group's type stays 0,
        ' while gstrNameT and gstrNameY keep their earlier text.
        gintRbn1_Type = 0
        gintRbn2_Type = 0
        gintRbn3_Type = 0

        With gFrmプリント範囲
            If .rbn1_1.Checked = True Then
                gintRbn1_Type = 1
                gstrNameT = .rbn1_1.Text
            End If
            If .rbn1_2.Checked = True Then
                gintRbn1_Type = 2
                gstrNameT = .rbn1_2.Text
            End If
            If .rbn1_3.Checked = True Then
                gintRbn1_Type = 3
                gstrNameT = .rbn1_3.Text
            End If
            If .rbn1_4.Checked = True Then
                gintRbn1_Type = 4
                gstrNameT = .rbn1_4.Text
            End If
            If .rbn1_5.Checked = True Then
                gintRbn1_Type = 5
                gstrNameT = .rbn1_5.Text
            End If
            If .rbn1_6.Checked = True Then
                gintRbn1_Type = 6
                gstrNameT = .rbn1_6.Text
            End If
            If .rbn1_7.Checked = True Then
                gintRbn1_Type = 7
                gstrNameT = .rbn1_7.Text
            End If
            If .rbn1_8.Checked = True Then
                gintRbn1_Type = 8
                gstrNameT = .rbn1_8.Text
            End If

            ' The period type picks the date logic in Fncデータ取得実行: 6 uses the typed From and To,
            ' and 1 to 5 derive a range from the From date.
            If .rbn2_1.Checked = True Then gintRbn2_Type = 1
            If .rbn2_2.Checked = True Then gintRbn2_Type = 2
            If .rbn2_3.Checked = True Then gintRbn2_Type = 3
            If .rbn2_4.Checked = True Then gintRbn2_Type = 4
            If .rbn2_5.Checked = True Then gintRbn2_Type = 5
            If .rbn2_6.Checked = True Then gintRbn2_Type = 6
            If .rbn2_7.Checked = True Then gintRbn2_Type = 7
            If .rbn2_8.Checked = True Then gintRbn2_Type = 8

            If .rbn3_1.Checked = True Then
                gintRbn3_Type = 1
                gstrNameY = .rbn3_1.Text
            End If
            If .rbn3_2.Checked = True Then
                gintRbn3_Type = 2
                gstrNameY = .rbn3_2.Text
            End If
            If .rbn3_3.Checked = True Then
                gintRbn3_Type = 3
                gstrNameY = .rbn3_3.Text
            End If
            If .rbn3_4.Checked = True Then
                gintRbn3_Type = 4
                gstrNameY = .rbn3_4.Text
            End If
            If .rbn3_5.Checked = True Then
                gintRbn3_Type = 5
                gstrNameY = .rbn3_5.Text
            End If
            If .rbn3_6.Checked = True Then
                gintRbn3_Type = 6
                gstrNameY = .rbn3_6.Text
            End If
            If .rbn3_7.Checked = True Then
                gintRbn3_Type = 7
                gstrNameY = .rbn3_7.Text
            End If
            If .rbn3_8.Checked = True Then
                gintRbn3_Type = 8
                gstrNameY = .rbn3_8.Text
            End If
            '
            gintRank_A = .txt委託From.Text
            ' A and B are assigned straight from text by implicit conversion, so "70" becomes 70.
            ' Text that is not a number raises a conversion error here.
            gintRank_B = .txt委託To.Text

        End With

    End Sub

    ''' <summary>
    ''' Sorts gdtbMain descending by the chosen vertical measure into a new table that replaces it.
    ''' It then walks the rows adding each value to a running total. A row gets class 3 while that
    ''' total is under the A line and class 2 while under the B line, otherwise class 1. For
    ''' example, total 1000, A 70, B 90 and values 500, 300, 150, 50 give running totals 500, 800,
    ''' 950, 1000 and classes 3, 2, 1, 1.
    ''' </summary>
    Private Sub subたてランク処理()

        Dim decTotal As Decimal
        Dim decLineA As Decimal
        Dim decValue As Decimal
        Dim decLineB As Decimal
        Dim span As Decimal
        Dim rank_a As Integer
        Dim rank_b As Integer
        Dim ii As Integer
        Dim Max As Integer
        Dim strSort As String = ""
        Dim dtbSort As DataTable
        Dim dRow As DataRow

        Dim View As DataView
        Dim drv As DataRowView

        ' The percentages are copied into locals here and applied on every row.
        rank_a = gintRank_A
        rank_b = gintRank_B

        ' Sort order and grand total per vertical measure, in the radio order of the default
        ' labels: sales quantity, sales value, purchase quantity, purchase value, stock quantity,
        ' stock value, margin rate, margin amount. The second sort key only breaks ties. With type
        ' 0, strSort stays empty and decTotal stays 0, so every positive row gets class 1.
        Select Case gintRbn1_Type
            Case 1
                strSort = " U_KOSU DESC , U_URKEI DESC　"
                decTotal = gdecTU_Kosu
            Case 2
                strSort = " U_URKEI DESC , U_KOSU DESC "
                decTotal = gdecTU_URkei
            Case 3
                strSort = " S_KOSU DESC , S_UKEI DESC "
                decTotal = gdecTS_Kosu
            Case 4
                strSort = " S_UKEI DESC , S_KOSU DESC "
                decTotal = gdecTS_Ukei
            Case 5
                strSort = " Z_KOSU DESC , Z_UKEI DESC "
                decTotal = gdecTZ_Kosu
            Case 6
                strSort = " Z_UKEI DESC , Z_KOSU DESC "
                decTotal = gdecTZ_Ukei
            Case 7
                strSort = " A_RITU DESC , A_KIN  DESC "
                decTotal = gdecTA_ritu
            Case 8
                strSort = " A_KIN  DESC　, A_RITU DESC "
                decTotal = gdecTA_kin

        End Select

        ' The view sorts gdtbMain, Clone copies the schema including the key, and ImportRow copies
        ' each row's values in view order.
        View = gdtbMain.DefaultView
        dtbSort = gdtbMain.Clone

        ' An empty sort string for type 0 keeps insertion order.
        View.Sort = strSort  '並び替える列

        For Each drv In View
            'gdtbMain=コピーする元のDataTable
            'dtbSort=コピー先のDataTable
            dtbSort.ImportRow(drv.Row)
        Next

        ' After these lines gdtbMain refers to the sorted copy and the old table is emptied. Index
        ' order in the loop below now follows the sort.
        gdtbMain.Clear()
        gdtbMain = dtbSort

        decValue = 0
        span = 0

        ' The lines are recomputed on every positive row from the same total, so they are constant
        ' for a pass.
        Max = gdtbMain.Rows.Count
        For ii = 0 To Max - 1
            dRow = gdtbMain.Rows(ii)
            Select Case gintRbn1_Type
                Case 1
                    ' Each column value is converted to Decimal on assignment.
                    decValue = dRow.Item("U_KOSU")
                Case 2
                    decValue = dRow.Item("U_URKEI")

                Case 3
                    decValue = dRow.Item("S_KOSU")
                Case 4
                    decValue = dRow.Item("S_UKEI")
                Case 5
                    decValue = dRow.Item("Z_KOSU")
                Case 6
                    decValue = dRow.Item("Z_UKEI")

                Case 7
                    decValue = dRow.Item("A_RITU")
                Case 8
                    decValue = dRow.Item("A_KIN")

            End Select


            ' Rows whose measure is zero or negative get class 0 and add nothing to span. For the
            ' summed measures the grand total in decTotal still includes those rows, so negative
            ' values pull both lines below the sum of the positive rows.
            If decValue <= 0 Then
                dRow.Item("T_RANKU") = 0
            Else
                ' For gross margin rate the classes go by row count, not by summed rate. decTotal is
                ' the number of rows with a nonzero rate (see subTotal_Get_Syori) and span adds 1
                ' per row. The A line is taken as 100 - rank_a percent of that count. Example: 10
                ' rated rows with A 70 and B 90 give decLineA = 3 and decLineB = 9. Rows 1-2 then
                ' get 3, rows 3-8 get 2 and rows 9-10 get 1.
                If gintRbn1_Type = 7 Then
                    decLineA = (decTotal * (100 - rank_a)) / 100
                    decLineB = (decTotal * (rank_b)) / 100
                    span = span + 1
                Else
                    decLineA = (decTotal * (rank_a)) / 100
                    decLineB = (decTotal * (rank_b)) / 100
                    span = span + decValue
                End If

                dRow.Item("T_RANKU") = 1
                ' The running total includes the current row, and the test is strict. A row that
                ' reaches the line exactly drops a class, for example a running total of 700
                ' against an A line of 700 gives class 2.
                If span < decLineB Then
                    dRow.Item("T_RANKU") = 2
                End If
                ' Checked after the B test, so a row under both lines ends with class 3.
                If span < decLineA Then
                    dRow.Item("T_RANKU") = 3
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same procedure as subたてランク処理, but driven by the horizontal radio group and writing Y_RANKU.
    ''' It sorts gdtbMain again, so the final row order follows the horizontal measure. ImportRow
    ''' still carries T_RANKU across.
    ''' </summary>
    Private Sub subよこランク処理()

        Dim decTotal As Decimal
        Dim decLineA As Decimal
        Dim decValue As Decimal
        Dim decLineB As Decimal
        Dim span As Decimal
        Dim rank_a As Integer
        Dim rank_b As Integer
        Dim ii As Integer
        Dim Max As Integer
        Dim strSort As String = ""
        Dim dtbSort As DataTable
        Dim dRow As DataRow

        Dim View As DataView
        Dim drv As DataRowView

        rank_a = gintRank_A
        rank_b = gintRank_B

        ' Same measure, sort and total table as the vertical pass, indexed by the horizontal type.
        Select Case gintRbn3_Type
            Case 1
                strSort = " U_KOSU DESC , U_URKEI DESC　"
                decTotal = gdecTU_Kosu
            Case 2
                strSort = " U_URKEI DESC , U_KOSU DESC "
                decTotal = gdecTU_URkei
            Case 3
                strSort = " S_KOSU DESC , S_UKEI DESC "
                decTotal = gdecTS_Kosu
            Case 4
                strSort = " S_UKEI DESC , S_KOSU DESC "
                decTotal = gdecTS_Ukei
            Case 5
                strSort = " Z_KOSU DESC , Z_UKEI DESC "
                decTotal = gdecTZ_Kosu
            Case 6
                strSort = " Z_UKEI DESC , Z_KOSU DESC "
                decTotal = gdecTZ_Ukei
            Case 7
                strSort = " A_RITU DESC , A_KIN DESC  "
                decTotal = gdecTA_ritu
            Case 8
                strSort = " A_KIN  DESC　, A_RITU DESC "
                decTotal = gdecTA_kin
        End Select

        ' The vertical pass already replaced gdtbMain, so this sorts the table that holds T_RANKU.
        View = gdtbMain.DefaultView
        dtbSort = gdtbMain.Clone

        View.Sort = strSort  '並び替える列

        For Each drv In View
            'gdtbMain=コピーする元のDataTable
            'dtbSort=コピー先のDataTable
            dtbSort.ImportRow(drv.Row)
        Next

        ' The table emptied here is the one made by the vertical pass, which gdtbMain no longer
        ' needs.
        gdtbMain.Clear()

        gdtbMain = dtbSort

        decValue = 0
        span = 0

        Max = gdtbMain.Rows.Count
        For ii = 0 To Max - 1
            dRow = gdtbMain.Rows(ii)
            Select Case gintRbn3_Type
                Case 1
                    decValue = dRow.Item("U_KOSU")
                Case 2
                    decValue = dRow.Item("U_URKEI")
                Case 3
                    decValue = dRow.Item("S_KOSU")
                Case 4
                    decValue = dRow.Item("S_UKEI")
                Case 5
                    decValue = dRow.Item("Z_KOSU")
                Case 6
                    decValue = dRow.Item("Z_UKEI")
                Case 7
                    decValue = dRow.Item("A_RITU")
                Case 8
                    decValue = dRow.Item("A_KIN")

            End Select
            '
            If decValue <= 0 Then
                ' Zero or negative values get class 0 and do not add to the running total.
                dRow.Item("Y_RANKU") = 0
            Else
                ' For the rate the running total counts rated rows, with the A line at 100 - A
                ' percent of that count, as in the vertical pass.
                If gintRbn3_Type = 7 Then
                    decLineA = (decTotal * (100 - rank_a)) / 100
                    decLineB = (decTotal * (rank_b)) / 100
                    span = span + 1
                Else
                    decLineA = (decTotal * (rank_a)) / 100
                    decLineB = (decTotal * (rank_b)) / 100
                    span = span + decValue
                End If

                ' Lines and strict tests match the vertical pass, so equal inputs give equal
                ' classes on both axes.
                dRow.Item("Y_RANKU") = 1
                If span < decLineB Then
                    dRow.Item("Y_RANKU") = 2
                End If
                If span < decLineA Then
                    dRow.Item("Y_RANKU") = 3
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Combines each row's two classes into a zone and counts rows per zone. The mapping is (3 -
    ''' vertical) * 4 + (3 - horizontal) + 1, so vertical 3 with horizontal 3 gives zone 1, vertical
    ''' 2 with horizontal 1 gives 7, and 0 with 0 gives 16.
    ''' </summary>
    Private Sub subランクアイテム数()


        Dim TanaU As Integer
        Dim YokoU As Integer
        Dim ii As Integer
        Dim Max As Integer
        Dim dRow As DataRow

        ' Counts 1 to 16 are reset before counting. Index 0 is not used.
        For ii = 1 To 16
            gintZone_Count(ii) = 0
        Next

        ' Both ranking passes write only classes 0 to 3, so every row matches one case and is
        ' counted once.
        Max = gdtbMain.Rows.Count
        For ii = 0 To Max - 1
            dRow = gdtbMain.Rows(ii)
            TanaU = dRow.Item("T_RANKU")
            YokoU = dRow.Item("Y_RANKU")
            Select Case TanaU
                Case 3
                    Select Case YokoU
                        Case 3
                            dRow.Item("ZONE") = 1
                            gintZone_Count(1) = gintZone_Count(1) + 1
                        Case 2
                            dRow.Item("ZONE") = 2
                            gintZone_Count(2) = gintZone_Count(2) + 1
                        Case 1
                            dRow.Item("ZONE") = 3
                            gintZone_Count(3) = gintZone_Count(3) + 1
                        Case 0
                            dRow.Item("ZONE") = 4
                            gintZone_Count(4) = gintZone_Count(4) + 1
                    End Select
                Case 2
                    Select Case YokoU
                        Case 3
                            dRow.Item("ZONE") = 5
                            gintZone_Count(5) = gintZone_Count(5) + 1
                        Case 2
                            dRow.Item("ZONE") = 6
                            gintZone_Count(6) = gintZone_Count(6) + 1
                        Case 1
                            dRow.Item("ZONE") = 7
                            gintZone_Count(7) = gintZone_Count(7) + 1
                        Case 0
                            dRow.Item("ZONE") = 8
                            gintZone_Count(8) = gintZone_Count(8) + 1
                    End Select
                Case 1
                    Select Case YokoU
                        Case 3
                            dRow.Item("ZONE") = 9
                            gintZone_Count(9) = gintZone_Count(9) + 1
                        Case 2
                            dRow.Item("ZONE") = 10
                            gintZone_Count(10) = gintZone_Count(10) + 1
                        Case 1
                            dRow.Item("ZONE") = 11
                            gintZone_Count(11) = gintZone_Count(11) + 1
                        Case 0
                            dRow.Item("ZONE") = 12
                            gintZone_Count(12) = gintZone_Count(12) + 1
                    End Select
                Case 0
                    Select Case YokoU
                        Case 3
                            dRow.Item("ZONE") = 13
                            gintZone_Count(13) = gintZone_Count(13) + 1
                        Case 2
                            dRow.Item("ZONE") = 14
                            gintZone_Count(14) = gintZone_Count(14) + 1
                        Case 1
                            dRow.Item("ZONE") = 15
                            gintZone_Count(15) = gintZone_Count(15) + 1
                        Case 0
                            dRow.Item("ZONE") = 16
                            gintZone_Count(16) = gintZone_Count(16) + 1
                    End Select
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Translates the dialog's filter boxes into the query parameters of gFrm集計明細. A filter is left
    ''' off when From is 0 and To reaches the field's maximum. Otherwise it is set with From and To,
    ''' or with From only (To equal to From) when ToTxtFlag is not 1. Flags 10 and 11 use a
    ''' free-selection list instead, and it is called again before each fetch after subPara_new.
    ''' </summary>
    Private Sub sub集計明細_共通項目作成()

        With gFrm集計明細

            'プリント店舗
            If gudt項目Data(1).mintFlag <> 0 Then 'プリント店舗
                ' Processing store 99999 lets the dialog's store range or list apply. Any other
                ' value pins the filter to that one store.
                If gintIni処理店舗 = 99999 Then
                    If gudt項目Data(1).mintFlag = 10 Or gudt項目Data(1).mintFlag = 11 Then
                        Call sub店舗_範囲_To_集計()
                    Else
                        ' CLng needs numbers in both boxes; an empty box raises a conversion error
                        ' here.
                        If CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                            .gPara基本(3).blnWhereFlag = False
                        Else
                            .gPara基本(3).blnWhereFlag = True
                            .gPara基本(3).lngFrom = gFrmプリント範囲.txt店舗From.Text
                            .gPara基本(3).lngTo = gFrmプリント範囲.txt店舗To.Text '
                        End If
                    End If
                Else

                    ' For example, processing store 12 gives the filter 12 to 12 whatever the
                    ' dialog shows.
                    .gPara基本(3).blnWhereFlag = True
                    .gPara基本(3).lngFrom = gintIni処理店舗
                    .gPara基本(3).lngTo = gintIni処理店舗

                End If
            End If

            '大分類
            If gudt項目Data(4).mintFlag = 1 Then ' 
                ' For example, 大分類 0 to 9999 leaves the filter off, while 0 to 50 sets it. With
                ' ToTxtFlag 0 that filter becomes 0 to 0, taken from the From box.
                If CLng(gFrmプリント範囲.txt大分類From.Text) = 0 And CLng(gFrmプリント範囲.txt大分類To.Text) >= 9999 Then
                Else
                    .gPara基本(4).blnWhereFlag = True
                    If gudt項目Data(4).mintToTxtFlag = 1 Then
                        .gPara基本(4).lngFrom = gFrmプリント範囲.txt大分類From.Text
                        .gPara基本(4).lngTo = gFrmプリント範囲.txt大分類To.Text

                    Else
                        .gPara基本(4).lngFrom = gFrmプリント範囲.txt大分類From.Text
                        .gPara基本(4).lngTo = gFrmプリント範囲.txt大分類From.Text

                    End If
                End If
            End If

            '分類
            If gudt項目Data(5).mintFlag = 1 Then '
                If CLng(gFrmプリント範囲.txt分類From.Text) = 0 And CLng(gFrmプリント範囲.txt分類To.Text) >= 9999 Then
                Else
                    .gPara基本(5).blnWhereFlag = True
                    If gudt項目Data(5).mintToTxtFlag = 1 Then
                        .gPara基本(5).lngFrom = gFrmプリント範囲.txt分類From.Text
                        .gPara基本(5).lngTo = gFrmプリント範囲.txt分類To.Text
                    Else
                        .gPara基本(5).lngFrom = gFrmプリント範囲.txt分類From.Text
                        .gPara基本(5).lngTo = gFrmプリント範囲.txt分類From.Text

                    End If
                End If
            End If

            '部門
            If gudt項目Data(6).mintFlag <> 0 Then ' 
                ' Flag 10 or 11 switches department filtering to the checked list; any other
                ' nonzero flag uses the typed range.
                If gudt項目Data(6).mintFlag = 10 Or gudt項目Data(6).mintFlag = 11 Then
                    sub部門_範囲_To_集計()
                Else
                    If CLng(gFrmプリント範囲.txt部門From.Text) = 0 And CLng(gFrmプリント範囲.txt部門To.Text) >= 9999 Then
                    Else
                        .gPara基本(6).blnWhereFlag = True
                        If gudt項目Data(6).mintToTxtFlag = 1 Then
                            .gPara基本(6).lngFrom = gFrmプリント範囲.txt部門From.Text
                            .gPara基本(6).lngTo = gFrmプリント範囲.txt部門To.Text
                        Else
                            .gPara基本(6).lngFrom = gFrmプリント範囲.txt部門From.Text
                            .gPara基本(6).lngTo = gFrmプリント範囲.txt部門From.Text

                        End If
                    End If
                End If
            End If
            '仕入先
            If gudt項目Data(7).mintFlag <> 0 Then ' 
                If gudt項目Data(7).mintFlag = 10 Or gudt項目Data(7).mintFlag = 11 Then
                    sub仕入先_範囲_To_集計()
                Else
                    ' Each item compares against its own upper bound, here six digits for
                    ' suppliers and nine for makers below.
                    If CLng(gFrmプリント範囲.txt仕入先From.Text) = 0 And CLng(gFrmプリント範囲.txt仕入先To.Text) >= 999999 Then
                    Else
                        .gPara基本(7).blnWhereFlag = True
                        If gudt項目Data(7).mintToTxtFlag = 1 Then
                            .gPara基本(7).lngFrom = gFrmプリント範囲.txt仕入先From.Text
                            .gPara基本(7).lngTo = gFrmプリント範囲.txt仕入先To.Text
                        Else
                            .gPara基本(7).lngFrom = gFrmプリント範囲.txt仕入先From.Text
                            .gPara基本(7).lngTo = gFrmプリント範囲.txt仕入先From.Text

                        End If

                    End If

                End If
            End If
            'メーカー
            If gudt項目Data(8).mintFlag <> 0 Then ' 
                If gudt項目Data(8).mintFlag = 10 Or gudt項目Data(8).mintFlag = 11 Then
                    Call subメーカー_範囲_To_集計()
                Else

                    If CLng(gFrmプリント範囲.txtメーカーFrom.Text) = 0 And CLng(gFrmプリント範囲.txtメーカーTo.Text) >= 999999999 Then
                    Else
                        .gPara基本(8).blnWhereFlag = True
                        If gudt項目Data(8).mintToTxtFlag = 1 Then
                            .gPara基本(8).lngFrom = gFrmプリント範囲.txtメーカーFrom.Text
                            .gPara基本(8).lngTo = gFrmプリント範囲.txtメーカーTo.Text
                        Else
                            .gPara基本(8).lngFrom = gFrmプリント範囲.txtメーカーFrom.Text
                            .gPara基本(8).lngTo = gFrmプリント範囲.txtメーカーFrom.Text

                        End If
                    End If
                End If
            End If
            'クラス
            If gudt項目Data(12).mintFlag = 1 Then ' 
                ' The class item is item 12 but fills parameter slot 9. Item numbers and parameter
                ' slots differ from here on, for example goods use slot 10 and registers slot 20.
                If CLng(gFrmプリント範囲.txtクラスFrom.Text) = 0 And CLng(gFrmプリント範囲.txtクラスTo.Text) >= 9999 Then
                Else
                    .gPara基本(9).blnWhereFlag = True
                    If gudt項目Data(12).mintToTxtFlag = 1 Then
                        .gPara基本(9).lngFrom = gFrmプリント範囲.txtクラスFrom.Text
                        .gPara基本(9).lngTo = gFrmプリント範囲.txtクラスTo.Text
                    Else
                        .gPara基本(9).lngFrom = gFrmプリント範囲.txtクラスFrom.Text
                        .gPara基本(9).lngTo = gFrmプリント範囲.txtクラスFrom.Text

                    End If

                End If
            End If
            '商品
            If gudt項目Data(9).mintFlag <> 0 Then ' 
                ' The 13-digit upper bound fits in a Long. Staff and customer use the same bound.
                If CLng(gFrmプリント範囲.txt商品From.Text) = 0 And CLng(gFrmプリント範囲.txt商品To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(10).blnWhereFlag = True
                    If gudt項目Data(9).mintToTxtFlag = 1 Then
                        .gPara基本(10).lngFrom = gFrmプリント範囲.txt商品From.Text
                        .gPara基本(10).lngTo = gFrmプリント範囲.txt商品To.Text
                    Else
                        .gPara基本(10).lngFrom = gFrmプリント範囲.txt商品From.Text
                        .gPara基本(10).lngTo = gFrmプリント範囲.txt商品From.Text

                    End If

                End If
            End If
            '担当者
            If gudt項目Data(11).mintFlag = 1 Then ' 
                If CLng(gFrmプリント範囲.txt担当者From.Text) = 0 And CLng(gFrmプリント範囲.txt担当者To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(11).blnWhereFlag = True
                    If gudt項目Data(11).mintToTxtFlag = 1 Then
                        .gPara基本(11).lngFrom = gFrmプリント範囲.txt担当者From.Text
                        .gPara基本(11).lngTo = gFrmプリント範囲.txt担当者To.Text
                    Else
                        .gPara基本(11).lngFrom = gFrmプリント範囲.txt担当者From.Text
                        .gPara基本(11).lngTo = gFrmプリント範囲.txt担当者From.Text

                    End If

                End If
            End If
            '得意先
            If gudt項目Data(10).mintFlag = 1 Then ' 
                If CLng(gFrmプリント範囲.txt得意先From.Text) = 0 And CLng(gFrmプリント範囲.txt得意先To.Text) >= 9999999999999 Then
                Else
                    .gPara基本(12).blnWhereFlag = True
                    If gudt項目Data(10).mintToTxtFlag = 1 Then
                        .gPara基本(12).lngFrom = gFrmプリント範囲.txt得意先From.Text
                        .gPara基本(12).lngTo = gFrmプリント範囲.txt得意先To.Text
                    Else
                        .gPara基本(12).lngFrom = gFrmプリント範囲.txt得意先From.Text
                        .gPara基本(12).lngTo = gFrmプリント範囲.txt得意先From.Text

                    End If

                End If
            End If
            'レポート
            If gudt項目Data(14).mintFlag = 1 Then ' 
                If CLng(gFrmプリント範囲.txtレポートFrom.Text) = 0 And CLng(gFrmプリント範囲.txtレポートTo.Text) >= 9999 Then
                Else
                    .gPara基本(15).blnWhereFlag = True
                    If gudt項目Data(14).mintToTxtFlag = 1 Then
                        .gPara基本(15).lngFrom = gFrmプリント範囲.txtレポートFrom.Text
                        .gPara基本(15).lngTo = gFrmプリント範囲.txtレポートTo.Text
                    Else
                        .gPara基本(15).lngFrom = gFrmプリント範囲.txtレポートFrom.Text
                        .gPara基本(15).lngTo = gFrmプリント範囲.txtレポートFrom.Text
                    End If
                End If
            End If
            'レジ
            If gudt項目Data(15).mintFlag = 1 Then ' 
                If CLng(gFrmプリント範囲.txtレジFrom.Text) = 0 And CLng(gFrmプリント範囲.txtレジTo.Text) >= 9999 Then
                Else
                    .gPara基本(20).blnWhereFlag = True
                    If gudt項目Data(15).mintToTxtFlag = 1 Then
                        .gPara基本(20).lngFrom = gFrmプリント範囲.txtレジFrom.Text
                        .gPara基本(20).lngTo = gFrmプリント範囲.txtレジTo.Text
                    Else
                        .gPara基本(20).lngFrom = gFrmプリント範囲.txtレジFrom.Text
                        .gPara基本(20).lngTo = gFrmプリント範囲.txtレジFrom.Text
                    End If
                End If
            End If

            '品番
            If gudt項目Data(16).mintFlag = 1 Then ' 
                ' Item numbers are compared as strings. The filter is off only when From is blank
                ' and To sorts at or after the string of fifteen z's, and the bounds go to
                ' gstrHINBANFrom and gstrHINBANTo, not to lngFrom and lngTo.
                If gFrmプリント範囲.txt品番From.Text.Trim = "" And gFrmプリント範囲.txt品番to.Text >= "zzzzzzzzzzzzzzz" Then
                Else
                    .gPara基本(26).blnWhereFlag = True
                    If gudt項目Data(16).mintToTxtFlag = 1 Then
                        .gstrHINBANFrom = gFrmプリント範囲.txt品番From.Text
                        .gstrHINBANTo = gFrmプリント範囲.txt品番to.Text
                    Else
                        .gstrHINBANFrom = gFrmプリント範囲.txt品番From.Text
                        .gstrHINBANTo = gFrmプリント範囲.txt品番From.Text
                    End If
                End If
            End If

            'カラー
            If gudt項目Data(17).mintFlag = 1 Then ' 
                ' Colour, size and season use 999 as their upper bound.
                If CLng(gFrmプリント範囲.txtカラーFrom.Text) = 0 And CLng(gFrmプリント範囲.txtカラーTo.Text) >= 999 Then
                Else
                    .gPara基本(27).blnWhereFlag = True
                    If gudt項目Data(17).mintToTxtFlag = 1 Then
                        .gPara基本(27).lngFrom = gFrmプリント範囲.txtカラーFrom.Text
                        .gPara基本(27).lngTo = gFrmプリント範囲.txtカラーTo.Text
                    Else
                        .gPara基本(27).lngFrom = gFrmプリント範囲.txtカラーFrom.Text
                        .gPara基本(27).lngTo = gFrmプリント範囲.txtカラーFrom.Text
                    End If

                End If
            End If
            'サイズ
            If gudt項目Data(18).mintFlag = 1 Then ' 
                If CLng(gFrmプリント範囲.txtサイズFrom.Text) = 0 And CLng(gFrmプリント範囲.txtサイズTo.Text) >= 999 Then
                Else
                    .gPara基本(28).blnWhereFlag = True
                    If gudt項目Data(18).mintToTxtFlag = 1 Then
                        .gPara基本(28).lngFrom = gFrmプリント範囲.txtサイズFrom.Text
                        .gPara基本(28).lngTo = gFrmプリント範囲.txtサイズTo.Text
                    Else
                        .gPara基本(28).lngFrom = gFrmプリント範囲.txtサイズFrom.Text
                        .gPara基本(28).lngTo = gFrmプリント範囲.txtサイズFrom.Text
                    End If

                End If
            End If

            '季節
            If gudt項目Data(19).mintFlag <> 0 Then ' 
                ' Season follows the department pattern: flags 10 and 11 use the checked season
                ' list.
                If gudt項目Data(19).mintFlag = 10 Or gudt項目Data(19).mintFlag = 11 Then
                    Call sub季節_範囲_To_集計()
                Else
                    If CLng(gFrmプリント範囲.txt季節From.Text) = 0 And CLng(gFrmプリント範囲.txt季節To.Text) >= 999 Then
                    Else
                        .gPara基本(29).blnWhereFlag = True
                        If gudt項目Data(19).mintToTxtFlag = 1 Then
                            .gPara基本(29).lngFrom = gFrmプリント範囲.txt季節From.Text
                            .gPara基本(29).lngTo = gFrmプリント範囲.txt季節To.Text
                        Else
                            .gPara基本(29).lngFrom = gFrmプリント範囲.txt季節From.Text
                            .gPara基本(29).lngTo = gFrmプリント範囲.txt季節From.Text
                        End If
                    End If
                End If
            End If

        End With

    End Sub
    ''' <summary>
    ''' Copies the codes of the checked stores into gFrm集計明細 as a packed list and turns the store
    ''' filter and free-selection mode on. For example, five stores with the second and fourth
    ''' checked give a list of two codes and a count of 2. With none checked the list is empty and
    ''' the count 0, but the filter is still on.
    ''' </summary>
    Private Sub sub店舗_範囲_To_集計()
        '店舗　
        Dim Max As Integer
        Dim ii As Integer, jj As Integer

        With gFrmプリント範囲

            Max = .gFrm店舗選択.mintTenpo_Max

            With gFrm集計明細
                jj = -1

                .gPara基本(3).blnWhereFlag = True
                ' ReDim to -1 gives an empty array, so no codes from an earlier run remain.
                ReDim .mudtTENPO_SET(-1)

                .mintTENPO_Free_MAX = 0

                .mblnTenpoFree = True

                ' jj tracks the last filled index, so the count stored is always jj + 1 and the
                ' array grows by one per checked entry.
                For ii = 0 To Max - 1
                    If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(ii).blnTSEL = True Then
                        jj = jj + 1
                        .mintTENPO_Free_MAX = jj + 1
                        ReDim Preserve .mudtTENPO_SET(jj)
                        .mudtTENPO_SET(jj) = gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(ii).intCd
                    End If
                Next
            End With
        End With
    End Sub
    ''' <summary>
    ''' Same packing as the store list, for the departments checked in the department selection
    ''' form.
    ''' </summary>
    Private Sub sub部門_範囲_To_集計()
        '部門
        Dim Max As Integer
        Dim ii As Integer, jj As Integer

        With gFrmプリント範囲
            Max = .gFrm部門選択.mintBumon_Max
            With gFrm集計明細
                jj = -1

                .gPara基本(6).blnWhereFlag = True
                ReDim .mudtBUMON_SET(-1)

                .mintBUMON_Free_MAX = 0

                .mblnBumonFree = True

                For ii = 0 To Max - 1
                    If gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(ii).blnBSEL = True Then
                        jj = jj + 1
                        .mintBUMON_Free_MAX = jj + 1
                        ReDim Preserve .mudtBUMON_SET(jj)
                        .mudtBUMON_SET(jj) = gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(ii).intCd
                    End If
                Next
            End With
        End With
    End Sub
    ''' <summary>
    ''' Same packing for the checked suppliers.
    ''' </summary>
    Private Sub sub仕入先_範囲_To_集計()
        '仕入先
        Dim Max As Integer
        Dim ii As Integer, jj As Integer

        With gFrmプリント範囲
            Max = .gFrm仕入選択.mintSiire_Max
            With gFrm集計明細
                jj = -1

                .gPara基本(7).blnWhereFlag = True
                ReDim .mudtSIIRE_SET(-1)

                .mintSIIRE_Free_MAX = 0

                .mblnSiireFree = True

                For ii = 0 To Max - 1
                    If gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(ii).blnSEL = True Then
                        jj = jj + 1
                        .mintSIIRE_Free_MAX = jj + 1
                        ReDim Preserve .mudtSIIRE_SET(jj)
                        .mudtSIIRE_SET(jj) = gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(ii).intCd
                    End If
                Next
            End With
        End With
    End Sub

    ''' <summary>
    ''' Same packing for the checked makers.
    ''' </summary>
    Private Sub subメーカー_範囲_To_集計()
        'メーカー
        Dim Max As Integer
        Dim ii As Integer, jj As Integer

        With gFrmプリント範囲
            Max = .gFrmメーカー選択.mintmaker_Max
            With gFrm集計明細
                jj = -1

                .gPara基本(8).blnWhereFlag = True
                ReDim .mudtMAKER_SET(-1)

                .mintMAKER_Free_MAX = 0

                .mblnMakerFree = True

                For ii = 0 To Max - 1
                    If gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(ii).blnSEL = True Then
                        jj = jj + 1
                        .mintMAKER_Free_MAX = jj + 1
                        ReDim Preserve .mudtMAKER_SET(jj)
                        .mudtMAKER_SET(jj) = gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(ii).intCd
                    End If
                Next
            End With
        End With
    End Sub

    ''' <summary>
    ''' Same packing for the checked seasons.
    ''' </summary>
    Private Sub sub季節_範囲_To_集計()
        '季節
        Dim Max As Integer
        Dim ii As Integer, jj As Integer

        With gFrmプリント範囲
            Max = .gFrm季節選択.mintKisetu_Max
            With gFrm集計明細
                jj = -1

                .gPara基本(29).blnWhereFlag = True
                ReDim .mudtKISETU_SET(-1)

                .mintKISETU_Free_MAX = 0

                .mblnKisetuFree = True

                For ii = 0 To Max - 1
                    If gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(ii).blnSEL = True Then
                        jj = jj + 1
                        .mintKISETU_Free_MAX = jj + 1
                        ReDim Preserve .mudtKISETU_SET(jj)
                        .mudtKISETU_SET(jj) = gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(ii).intCd
                    End If
                Next
            End With
        End With
    End Sub

    ''' <summary>
    ''' Works out the date range from the period type, then runs the fetches in order through the
    ''' modal gFrm集計明細 dialog. The product master fetch runs only when item 0's flag is 1, followed
    ''' by purchase, sales and stock. Each fetch starts from subPara_new, and the first cancel stops
    ''' the rest and returns False. A complete run ends with gdtbMain holding one row per product
    ''' and the grand totals computed.
    ''' </summary>
    Private Function Fncデータ取得実行() As Boolean

        Dim intToDate As Integer
        Dim intFromDate As Integer

        Fncデータ取得実行 = True

        With gFrmプリント範囲

            ' Type 6 takes the typed From and To dates, with slashes removed, as integers.
            If gintRbn2_Type = 6 Then
                intFromDate = Replace(.txt日付From.Text, "/", "")
                intToDate = Replace(.txt日付To.Text, "/", "")

            Else

                ' Other types hand the From date, week start day, fiscal start and closing day to
                ' the date manager. It derives the start of the day, week, month, quarter or year
                ' that contains the date. Types 7 and 8 leave both dates 0.
                gobj日付管理.mint週開始 = gintIni週開始曜日
                gobj日付管理.mint期首 = gint期首
                gobj日付管理.mint締日 = gint締日

                gobj日付管理.mintStartDate = Replace(.txt日付From.Text, "/", "")
                gobj日付管理.mintEndDate = Replace(.txt日付From.Text, "/", "")

                ' Both range calls run before the Select, which reads their results.
                Call gobj日付管理.Fnc日付範囲取得()
                Call gobj日付管理.Fnc年月範囲取得()

                Select Case gintRbn2_Type

                    Case 1
                        intFromDate = gobj日付管理.mintStartDate
                        intToDate = gobj日付管理.mintStartDate
                    Case 2
                        intFromDate = gobj日付管理.mintStart週日付
                        intToDate = gobj日付管理.mintEndDate

                    Case 3
                        intFromDate = gobj日付管理.mintStart月日付
                        intToDate = gobj日付管理.mintEndDate
                    Case 4
                        intFromDate = gobj日付管理.mintStart４半日付
                        intToDate = gobj日付管理.mintEndDate
                    Case 5
                        intFromDate = gobj日付管理.mintStart年日付
                        intToDate = gobj日付管理.mintEndDate

                End Select
            End If

        End With

        With gobjCommDB
            ' Message 37 appears in the key bar if found, and it is cleared at the end of the
            ' function.
            If .FncGET_MSG(37, 37) Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If

            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End With


        ' The row count and rows are reset here, so a cancelled run leaves only the rows merged
        ' before the cancel.
        mdecRec_Cnt = 0
        gdtbMain.Clear()

        '
        If gudt項目Data(0).mintFlag = 1 Then

            ' The master fetch has no date filter and asks for the parameter-70 data with details
            ' 1, 2, 3 and 20. The default title line has Flag 1, so it runs unless the definition
            ' file changes that.
            With gFrm集計明細
                .subPara_new()
                .gintDataTableNo = 1
                .gintBaraType = 0
                .gintTanaDate = 0
                ' These optimizer hint strings are handed to gFrm集計明細 unchanged for its queries.
                ' All four fetches set the same three.
                .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_3) */ "
                .gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_3) */ "

                .gParaヒント(8).strHinto = " /*+ INDEX(idotz idotz_idx_3) */ "

                Call sub集計明細_共通項目作成()

                ' With the product-store lock at 1, only the master fetch gets the store filter
                ' forced to 0-0 with the free store list off. The later fetches rebuild their
                ' filters.
                If gintSyohnTenpoLock = 1 Then
                    .mblnTenpoFree = False
                    .gPara基本(3).blnWhereFlag = True
                    .gPara基本(3).lngFrom = 0
                    .gPara基本(3).lngTo = 0
                End If

                ' Product grouping is set to 0 in every fetch.
                .gPara基本(10).intGroup = 0
                .gPara取得(70).blnGetFlag = True
                .gPara明細(1).blnGetFlag = True
                .gPara明細(2).blnGetFlag = True
                .gPara明細(3).blnGetFlag = True
                .gPara明細(20).blnGetFlag = True

                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 2
                gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

                ' The modal dialog runs the query. gblnCancel tells whether the user cancelled,
                ' and gudtOutTable_1 holds the rows when it did not.
                .ShowDialog()

                ' A cancel sets the result to False, which also skips every later fetch.
                If .gblnCancel = False Then
                    mdecRec_Cnt = mdecRec_Cnt + .gudtOutTable_1.Rows.Count

                    gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 3
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
                    Call subdtbData_To_dtbMain_Syori(0)

                    gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 4
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
                Else
                    Fncデータ取得実行 = False
                End If

            End With

        End If

        ' The purchase fetch adds the date filter and asks for parameter-53 data, and its rows are
        ' merged as type 1.
        If Fncデータ取得実行 = True Then
            With gFrm集計明細
                .subPara_new()
                .gintDataTableNo = 1
                .gintBaraType = 0
                .gintTanaDate = 0
                .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_3) */ "
                .gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_3) */ "
                .gParaヒント(8).strHinto = " /*+ INDEX(idotz idotz_idx_3) */ "
                Call sub集計明細_共通項目作成()
                ' Slot 1 is the date filter, set from the range worked out at the top.
                .gPara基本(1).blnWhereFlag = True
                .gPara基本(1).lngFrom = intFromDate
                .gPara基本(1).lngTo = intToDate

                .gPara基本(10).intGroup = 0
                .gPara取得(53).blnGetFlag = True
                .gPara明細(1).blnGetFlag = True
                .gPara明細(2).blnGetFlag = True
                .gPara明細(3).blnGetFlag = True

                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 5
                gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
                .ShowDialog()

                If .gblnCancel = False Then
                    gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 6
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
                    Call subdtbData_To_dtbMain_Syori(1)

                    gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 7
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

                Else
                    Fncデータ取得実行 = False
                End If
            End With
        End If

        ' The sales fetch uses the same dates with parameter-51 data and details 1, 2 and 4, and
        ' its rows are merged as type 2. Margins are recomputed on every sales row merged.
        If Fncデータ取得実行 = True Then
            With gFrm集計明細
                .subPara_new()
                .gintDataTableNo = 1
                .gintBaraType = 0
                .gintTanaDate = 0
                .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_3) */ "
                .gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_3) */ "
                .gParaヒント(8).strHinto = " /*+ INDEX(idotz idotz_idx_3) */ "
                Call sub集計明細_共通項目作成()
                .gPara基本(1).blnWhereFlag = True
                .gPara基本(1).lngFrom = intFromDate
                .gPara基本(1).lngTo = intToDate
                .gPara基本(10).intGroup = 0
                .gPara取得(51).blnGetFlag = True
                .gPara明細(1).blnGetFlag = True
                .gPara明細(2).blnGetFlag = True
                .gPara明細(4).blnGetFlag = True
                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 8
                gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

                .ShowDialog()

                If .gblnCancel = False Then
                    mdecRec_Cnt = mdecRec_Cnt + .gudtOutTable_1.Rows.Count

                    gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 9
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
                    Call subdtbData_To_dtbMain_Syori(2)

                    gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 10
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

                Else
                    Fncデータ取得実行 = False
                End If
            End With
        End If
        ' The stock fetch switches gintBaraType to 1. Its rows are merged as type 3.
        If Fncデータ取得実行 = True Then
            With gFrm集計明細
                .subPara_new()
                .gintDataTableNo = 1
                .gintBaraType = 1
                .gintTanaDate = 0
                .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_3) */ "
                .gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_3) */ "
                .gParaヒント(8).strHinto = " /*+ INDEX(idotz idotz_idx_3) */ "


                Call sub集計明細_共通項目作成()

                ' The date filter is off, but both bounds are still set to the end date for
                ' gFrm集計明細 to use.
                .gPara基本(1).blnWhereFlag = False
                .gPara基本(1).lngFrom = intToDate
                .gPara基本(1).lngTo = intToDate

                .gPara基本(10).intGroup = 0
                .gPara取得(41).blnGetFlag = True

                ' The intTotal41 values give +1 to slots 1 and 7 to 10 and -1 to slots 11 and 12.
                ' gFrm集計明細 decides how they combine.
                .gPara取得(1).blnGetFlag = True
                .gPara取得(1).intTotal41 = 1

                .gPara取得(7).blnGetFlag = True
                .gPara取得(7).intTotal41 = 1

                .gPara取得(8).blnGetFlag = True
                .gPara取得(8).intTotal41 = 1
                .gPara取得(9).blnGetFlag = True
                .gPara取得(9).intTotal41 = 1
                .gPara取得(10).blnGetFlag = True
                .gPara取得(10).intTotal41 = 1
                .gPara取得(11).blnGetFlag = True
                .gPara取得(11).intTotal41 = -1
                .gPara取得(12).blnGetFlag = True
                .gPara取得(12).intTotal41 = -1

                .gPara明細(1).blnGetFlag = True
                .gPara明細(2).blnGetFlag = True
                .gPara明細(3).blnGetFlag = True

                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 11
                gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
                .ShowDialog()

                If .gblnCancel = False Then
                    mdecRec_Cnt = mdecRec_Cnt + .gudtOutTable_1.Rows.Count

                    gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 12
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
                    Call subdtbData_To_dtbMain_Syori(3)

                    gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 13
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

                Else
                    Fncデータ取得実行 = False
                End If
            End With
        End If

        If Fncデータ取得実行 = True Then
            ' The count now becomes the number of distinct products in gdtbMain, replacing the
            ' tally of fetched rows.
            mdecRec_Cnt = gdtbMain.Rows.Count

            ' With no rows, message 15 is shown, focus returns to the first filter box and the
            ' progress bar is reset. The function still returns True, and the caller stops on the
            ' zero count.
            If mdecRec_Cnt = 0 Then
                With gobjCommDB
                    If .FncGET_MSG(15, 15) Then
                        MsgBox(.mstrMsg_1)
                        With gFrmプリント範囲
                            If .txt店舗From.Enabled = True Then
                                .txt店舗From.Focus()
                            Else
                                .txt日付From.Focus()
                            End If
                            .CntFP.mcntFPintPbar(1) = 0
                            .CntFP.cntsubFP_Disp(6)
                        End With

                    End If

                End With

            Else

                ' Totals are computed only when rows exist, and they must be ready before ranking.
                gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 15
                gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

                subTotal_Get_Syori()
            End If

        End If

        ' The key-bar message is cleared whether the run finished, found nothing or was cancelled.
        With gFrmプリント範囲

            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            .CntFP.Refresh()

        End With

    End Function
    ''' <summary>
    ''' Runs the three ranking steps in the only order that works: vertical classes, then horizontal
    ''' classes, then zones, which read both. Grand totals must already exist, and progress moves
    ''' from 16 to 20 along the way.
    ''' </summary>
    Private Sub subデータランク処理()
        gFrmプリント範囲.CntFP.mcntFPstrMsg = "データ分析中です。"
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        gFrmプリント範囲.CntFP.Refresh()

        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 16
        gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

        ' The vertical pass replaces gdtbMain, and the horizontal pass then sorts that
        ' replacement.
        Call subたてランク処理()

        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 17
        gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

        Call subよこランク処理()

        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 18
        gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

        ' Zones are built only after both classes are on every row.
        Call subランクアイテム数()

        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 20
        gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

        gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        gFrmプリント範囲.CntFP.Refresh()

    End Sub

    ''' <summary>
    ''' Shows the analysis display modally and returns when it closes.
    ''' </summary>
    Private Sub sub分析表示実行()

        With gFrm分析表示

            .ShowDialog()

        End With

    End Sub
    ''' <summary>
    ''' XML XmlDataクラスのXmlSerializerクラス
    ''' </summary>
    ''' <remarks>
    ''' XMLシリアライズ化するためのXML定義クラス
    ''' </remarks>
    Public Structure XmlData

        ''' <summary>
        ''' XmlSerializer writes each public field as an element named after the field, in
        ''' declaration order. Renaming a field means an existing file no longer fills it, and a
        ''' missing element leaves the field Nothing. Each item field holds a comma line in the
        ''' layout read by sub各項目定義変換処理.
        ''' </summary>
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
        Public Xml品番 As String
        Public Xmlカラー As String
        Public Xmlサイズ As String
        Public Xml季節 As String
        Public Xml年月日 As String
        Public Xml年月日２ As String
        Public Xml年月日３ As String
        Public Xml年月日４ As String

        ''' <summary>
        ''' Checkbox and radio fields use the 38-index group layout, and the report header fields
        ''' hold up to 30 captions after a placeholder.
        ''' </summary>
        Public Xmlチェック1 As String
        Public Xmlチェック2 As String
        Public Xmlラジオ1 As String
        Public Xmlラジオ2 As String
        Public Xmlラジオ3 As String
        Public Xml帳票ヘッダーA As String
        Public Xml帳票ヘッダーB As String
        Public Xml帳票ヘッダーC As String
        Public Xml帳票ヘッダーD As String

        ''' <summary>
        ''' May be empty, but it must be present for the Trim call in Shown.
        ''' </summary>
        Public Xmlプリンター As String


    End Structure


End Class
