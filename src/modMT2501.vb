''' <summary>
''' The program's shared objects, forms, definitions and run values.
''' </summary>
Public Module modMT2501

    ''' <summary>
    ''' Element type of gudt項目Data. As a Structure, each array element is stored in place and starts
    ''' with every number 0 and every string Nothing, so the strings must be assigned before their
    ''' string members are called.
    ''' </summary>
    Public Structure udt項目Data
        Public mstrName As String
        Public mintFlag As Integer
        Public mintKey As Integer
        Public mintPosX As Integer
        Public mintPosY As Integer
        Public mintIndex As Integer
        Public mintTabStop As Integer
        Public mintHome As Integer
        Public mintOrder As Integer
        Public mintNoteFlag As Integer
        Public mstrNoteContents As String
        Public mintToTxtFlag As Integer
        Public mstrInitFrom As String
        Public mstrInitTo As String
        Public mlngInitFrom As Long
        Public mlngInitTo As Long
        Public mintNnsMaxByte As Integer
        Public mintCopyFlag As Integer
        Public mstrMemo1 As String
        Public mstrMemo2 As String
    End Structure

    ''' <summary>A check-box or radio group: its box, then eight buttons of flag, place, label and check.</summary>
    Public Structure udtボックス項目Data
        Public mintFlag As Integer
        Public mstrGbxNm As String
        Public mintLocationX As Integer
        Public mintLocationY As Integer
        Public mintSizeWidth As Integer
        Public mintSizeHeight As Integer
        ''' <summary>
        ''' The eight buttons are numbered in the field names rather than held in an array, so code
        ''' that walks a group has to name each numbered field in turn.
        ''' </summary>
        Public mblnchkNm1Flag, mblnchkNm2Flag, mblnchkNm3Flag, mblnchkNm4Flag As Boolean
        Public mblnchkNm5Flag, mblnchkNm6Flag, mblnchkNm7Flag, mblnchkNm8Flag As Boolean
        Public mintchkNm1_X, mintchkNm2_X, mintchkNm3_X, mintchkNm4_X As Integer
        Public mintchkNm5_X, mintchkNm6_X, mintchkNm7_X, mintchkNm8_X As Integer
        Public mintchkNm1_Y, mintchkNm2_Y, mintchkNm3_Y, mintchkNm4_Y As Integer
        Public mintchkNm5_Y, mintchkNm6_Y, mintchkNm7_Y, mintchkNm8_Y As Integer
        Public mstrchkNm1, mstrchkNm2, mstrchkNm3, mstrchkNm4 As String
        Public mstrchkNm5, mstrchkNm6, mstrchkNm7, mstrchkNm8 As String
        Public mblnchkNm1_Chk, mblnchkNm2_Chk, mblnchkNm3_Chk, mblnchkNm4_Chk As Boolean
        Public mblnchkNm5_Chk, mblnchkNm6_Chk, mblnchkNm7_Chk, mblnchkNm8_Chk As Boolean
    End Structure

    ''' <summary>
    ''' Thirty header names per entry as separate fields; gudt帳票ヘッダー項目Data holds five such entries.
    ''' </summary>
    Public Structure udt帳票ヘッダー項目Data
        Public mstrHeaderNm1, mstrHeaderNm2, mstrHeaderNm3, mstrHeaderNm4, mstrHeaderNm5 As String
        Public mstrHeaderNm6, mstrHeaderNm7, mstrHeaderNm8, mstrHeaderNm9, mstrHeaderNm10 As String
        Public mstrHeaderNm11, mstrHeaderNm12, mstrHeaderNm13, mstrHeaderNm14, mstrHeaderNm15 As String
        Public mstrHeaderNm16, mstrHeaderNm17, mstrHeaderNm18, mstrHeaderNm19, mstrHeaderNm20 As String
        Public mstrHeaderNm21, mstrHeaderNm22, mstrHeaderNm23, mstrHeaderNm24, mstrHeaderNm25 As String
        Public mstrHeaderNm26, mstrHeaderNm27, mstrHeaderNm28, mstrHeaderNm29, mstrHeaderNm30 As String
    End Structure

    Public Structure udtCommandData
        Public mstrCommand As String
    End Structure

    Public Structure udtItemData
        Public lngJAN As Long
    End Structure

    Public gstrPGMID As String = "MT2501"
    Public gstrName As String = "MT2501"
    Public gstrVER As String
    Public gstrAPL_PATH As String
    Public gHeaderTitle As String = ""

    ''' <summary>
    ''' The one clsCommDB for the run: mFrmRptPrint exports PDF to its mstrCSV_Write_File_Name, and
    ''' gfncScreenImage_File reads its gintSYS_TYPE and gstrUSER_ID.
    ''' </summary>
    Public gobjCommDB As New clsCommDB
    ''' <summary>
    ''' Each of these ten is a plain clsMaster, whose only reading method, fncRow_Get, is Protected,
    ''' so code in this module can use them only through their mcnnMate and mobjcommDB fields.
    ''' </summary>
    Public gobjTenpo As New clsMaster
    Public gobjDbnri As New clsMaster
    Public gobjBunri As New clsMaster
    Public gobjBumon As New clsMaster
    Public gobjTanto As New clsMaster
    Public gobjSiire As New clsMaster
    Public gobjMaker As New clsMaster
    Public gobjKmf As New clsMaster
    Public gobjClass As New clsMaster
    Public gobjRegmf As New clsMaster
    ''' <summary>
    ''' These readers take their key in element 0 of their udt array and fill the other fields of
    ''' that same element; each runs fncRow_Get on its own mcnnMate, which stays Nothing until
    ''' assigned.
    ''' </summary>
    Public gobjSNAME As New clsSNAME
    Public gobjSystm As New clsSystm
    Public gobjSyohn As New clsSyohn
    ''' <summary>
    ''' Its mint週開始, mint期首 and mint締日 start at 0: weeks from Sunday, calendar months, and 期首 0
    ''' giving the same months as 12, since (month - 0 + 24) Mod 12 equals (month - 12 + 24) Mod 12.
    ''' </summary>
    Public gobj日付管理 As New cls日付管理

    ''' <summary>
    ''' Each form is created once with the module, and all code that shows one uses this same
    ''' instance.
    ''' </summary>
    Public gFrmMs_Get As New FrmMs_Get
    Public gFrm集計明細 As New Frm集計明細
    Public gFrmプリント範囲 As New Frmプリント範囲
    Public gFrm分析表示 As New FrmMT2501_分析表示

    ''' <summary>
    ''' A different object from gobjCommDB.mcnnMate, which pfcDBOpen replaces with a new opened
    ''' connection; this one is created without a connection string.
    ''' </summary>
    Public mcnnMate As New Npgsql.NpgsqlConnection
    Public gdtbMain As New DataTable
    Public gItemData As udtItemData

    ''' <summary>
    ''' VB bounds are upper indices: 24 items (0 to 23), 3 check-box groups, 4 radio groups, 5
    ''' header entries and 6 commands.
    ''' </summary>
    Public gudt項目Data(23) As udt項目Data
    Public gudtチェックボックス項目Data(2) As udtボックス項目Data
    Public gudtラジオボックス項目Data(3) As udtボックス項目Data
    Public gudt帳票ヘッダー項目Data(4) As udt帳票ヘッダー項目Data
    Public gudtCommandData(5) As udtCommandData

    ''' <summary>
    ''' Both arrays have 17 entries, 0 to 16.
    ''' </summary>
    Public gintZone_Count(16) As Integer
    Public gblnZone_Flag(16) As Boolean

    Public gdecTS_Kosu, gdecTS_Dkei, gdecTS_Ukei As Decimal
    Public gdecTU_Kosu, gdecTU_Dkei, gdecTU_URkei As Decimal
    Public gdecTZ_Kosu, gdecTZ_Dkei, gdecTZ_Ukei As Decimal
    Public gdecTA_kin, gdecTA_ritu As Decimal

    Public gintRbn1_Type, gintRbn2_Type, gintRbn3_Type As Integer
    Public gintRank_A, gintRank_B As Integer
    Public gstrNameT, gstrNameY As String

    ''' <summary>
    ''' When this is empty, mFrmRptPrint prints to gstrIniプリンター instead.
    ''' </summary>
    Public gstrPrinterNm As String = ""
    ''' <summary>
    ''' mFrmRptPrint acts on 1 to 4; any other value still runs RptMT2501_Out but gives the viewer
    ''' no document and leaves the form open.
    ''' </summary>
    Public gintPrintType As Integer
    Public gint処理タイプ As Integer
    Public gint期首 As Integer
    Public gint締日 As Integer
    Public gintSyohnTenpoLock As Integer
    Public gint画像作成 As Integer
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer

    Public gintIni会社, gintIni店舗, gintIni端末, gintIni複数起動 As Integer
    Public gstrIni名称, gstrIni端末名称, gstrIniオラクル As String
    Public glngIni担当者 As Long
    Public gstrIniCSV_READ_PATH, gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH, gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH, gstrIniPDF_PATH, gstrIniLOG_PATH, gstrIniLOG As String
    Public gintIni端末Level, gintIni担当Level, gintIniメンテMode, gintIniSuperPassWord As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniPrintNo, gintIni検索, gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日, gintIni下代表示, gintIniTotalPage As Integer

    Public gcolB表示 As Color = Color.LightSkyBlue
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.Plum
    Public gcolFＣＳＶ As Color = Color.Black

    ''' <summary>The file that the analysis display saves its screen image to and F12 プリント prints.</summary>
    Public Function gfncScreenImage_File() As String
        Return If(gobjCommDB.gintSYS_TYPE = 0, "ScreenImage.bmp", "LOCALUSER\" & gobjCommDB.gstrUSER_ID & "\ScreenImage.bmp")
    End Function

End Module
