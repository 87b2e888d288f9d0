' Prints the rows of the shared table gdtbMain as an ActiveReports list, one detail record per
' table row, using a layout loaded from an embedded .rpx resource. DataInitialize runs first: it
' fills the header labels from the from/to values on gFrmプリント範囲, the radio-box settings and the
' header caption data, registers the report fields, and sets the title, program ID, version,
' sequence and print time once. FetchData is then called once per record and reads gdtbMain in
' order. It hides rows whose zone is switched off in gblnZone_Flag, formats the other rows into
' fields, and advances a progress bar on gFrm分析表示. Detail_Format adds a bookmark for each row and
' alternates the background colour, and GrpFSUB_Format restarts that alternation. The row count is
' read when the report is constructed, so gdtbMain must already be filled before New is called.
Option Strict Off
Option Explicit On

Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document

''' <summary>
''' The report keeps its own cursor into gdtbMain and its own stripe counter as fields, so one
''' instance is meant to drive one run of the engine through DataInitialize, FetchData and the
''' format events.
''' </summary>
Public Class RptMT2501_Out
    Inherits DataDynamics.ActiveReports.ActiveReport
    ''' <summary>
    ''' Index of the next gdtbMain row that FetchData will read. It starts at 0 and grows by one per
    ''' FetchData call, and DataInitialize does not reset it.
    ''' </summary>
    Dim mintI As Integer = 0
    ''' <summary>
    ''' Stripe counter read by Detail_Format, where even values give a grey row. DataInitialize and
    ''' GrpFSUB_Format set it back to 0, so the initial value of 1 is replaced before any detail is
    ''' formatted.
    ''' </summary>
    Dim i As Integer = 1
    Dim mintGyo As Integer
    Dim mintDataMax As Integer
    ''' <summary>
    ''' Captured once from gdtbMain as this field initializer runs during construction, before
    ''' InitializeReport. Rows added to gdtbMain afterwards are not counted, and FetchData stops at
    ''' this count.
    ''' </summary>
    Dim mintDetailMax As Integer = gdtbMain.Rows.Count
    Dim mintMaxPage As Integer
    Dim mintPage As Integer
    Dim mbln1LinePrint As Boolean
    Dim mintSeq As Integer
    Dim mintTenpo As Integer
    Dim mintInitFlag As Integer
    Dim mdecSsir_Ukei_Sub As Decimal
    Dim mdecSsir_Dkei_Sub As Decimal
    Dim mdecSsir_Ukei_Tenpo As Decimal
    Dim mdecSsir_Dkei_Tenpo As Decimal
    ''' <summary>
    ''' The gdtbMain row being turned into fields by the current FetchData call.
    ''' </summary>
    Dim Row_M As DataRow

    ''' <summary>
    ''' Loads the layout and binds the section and control fields, so a report is ready for Run as
    ''' soon as it is constructed.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeReport()
    End Sub

    ''' <summary>
    ''' WithEvents sections start as Nothing and are assigned in InitializeReport. The Handles
    ''' clauses on Detail.Format and GrpFSUB.Format attach only at that assignment, so the format
    ''' handlers depend on InitializeReport having run.
    ''' </summary>
    Private WithEvents ReportHeader As DataDynamics.ActiveReports.ReportHeader = Nothing
    Public WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader = Nothing
    Private WithEvents GrpHead As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents GrpHSUB As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing
    Private WithEvents GrpFSUB As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter = Nothing
    Private WithEvents ReportFooter As DataDynamics.ActiveReports.ReportFooter = Nothing
    ''' <summary>
    ''' Controls of the loaded layout, filled by position in InitializeReport. The lblN, lblNFrom,
    ''' lblNKara and lblNTo groups for N = 1 to 10 are the ten header slots that Sub検索条件設定 fills in
    ''' order, and lbl11 to lbl13 take the radio-box captions.
    ''' </summary>
    Private txtHead As DataDynamics.ActiveReports.TextBox
    Private lblDATE As DataDynamics.ActiveReports.Label
    Private Label1 As DataDynamics.ActiveReports.Label
    Private Label3 As DataDynamics.ActiveReports.Label
    Private Label4 As DataDynamics.ActiveReports.Label
    Private txtPGMID As DataDynamics.ActiveReports.TextBox
    Private txtVer As DataDynamics.ActiveReports.TextBox
    Private txtSEQ As DataDynamics.ActiveReports.TextBox
    Private txtPage As DataDynamics.ActiveReports.TextBox
    Private txtTotalPage As DataDynamics.ActiveReports.TextBox
    Private Label5 As DataDynamics.ActiveReports.Label
    Private Label6 As DataDynamics.ActiveReports.Label
    Private Line1 As DataDynamics.ActiveReports.Line
    Private Label19 As DataDynamics.ActiveReports.Label
    Private lblTENPOCD As DataDynamics.ActiveReports.Label
    Private lblTENPONM As DataDynamics.ActiveReports.Label
    Private lbl1 As DataDynamics.ActiveReports.Label
    Private lbl2 As DataDynamics.ActiveReports.Label
    Private lbl3 As DataDynamics.ActiveReports.Label
    Private lbl4 As DataDynamics.ActiveReports.Label
    Private lbl5 As DataDynamics.ActiveReports.Label
    Private lbl6 As DataDynamics.ActiveReports.Label
    Private lbl1Kara As DataDynamics.ActiveReports.Label
    Private lbl2Kara As DataDynamics.ActiveReports.Label
    Private lbl4Kara As DataDynamics.ActiveReports.Label
    Private lbl3Kara As DataDynamics.ActiveReports.Label
    Private lbl1From As DataDynamics.ActiveReports.Label
    Private lbl1To As DataDynamics.ActiveReports.Label
    Private lbl2From As DataDynamics.ActiveReports.Label
    Private lbl2To As DataDynamics.ActiveReports.Label
    Private lbl3From As DataDynamics.ActiveReports.Label
    Private lbl4From As DataDynamics.ActiveReports.Label
    Private lbl3To As DataDynamics.ActiveReports.Label
    Private lbl4To As DataDynamics.ActiveReports.Label
    Private lbl5Kara As DataDynamics.ActiveReports.Label
    Private lbl6Kara As DataDynamics.ActiveReports.Label
    Private lbl5From As DataDynamics.ActiveReports.Label
    Private lbl6From As DataDynamics.ActiveReports.Label
    Private lbl5To As DataDynamics.ActiveReports.Label
    Private lbl6To As DataDynamics.ActiveReports.Label
    Private lbl7 As DataDynamics.ActiveReports.Label
    Private lbl8 As DataDynamics.ActiveReports.Label
    Private lbl7Kara As DataDynamics.ActiveReports.Label
    Private lbl8Kara As DataDynamics.ActiveReports.Label
    Private lbl7From As DataDynamics.ActiveReports.Label
    Private lbl8From As DataDynamics.ActiveReports.Label
    Private lbl7To As DataDynamics.ActiveReports.Label
    Private lbl8To As DataDynamics.ActiveReports.Label
    Private lbl9 As DataDynamics.ActiveReports.Label
    Private lbl10 As DataDynamics.ActiveReports.Label
    Private lbl9Kara As DataDynamics.ActiveReports.Label
    Private lbl9From As DataDynamics.ActiveReports.Label
    Private lbl10From As DataDynamics.ActiveReports.Label
    Private lbl9To As DataDynamics.ActiveReports.Label
    Private lbl10To As DataDynamics.ActiveReports.Label
    Private lbl10Kara As DataDynamics.ActiveReports.Label
    Private LineHead As DataDynamics.ActiveReports.Line
    Private lbl12 As DataDynamics.ActiveReports.Label
    Private lbl11 As DataDynamics.ActiveReports.Label
    Private lbl13 As DataDynamics.ActiveReports.Label
    Private lblH13 As DataDynamics.ActiveReports.Label
    Private lblH12 As DataDynamics.ActiveReports.Label
    Private lblH11 As DataDynamics.ActiveReports.Label
    Private lblH10 As DataDynamics.ActiveReports.Label
    Private lblH9 As DataDynamics.ActiveReports.Label
    Private lblH8 As DataDynamics.ActiveReports.Label
    Private lblH7 As DataDynamics.ActiveReports.Label
    Private lblH6 As DataDynamics.ActiveReports.Label
    Private lblH5 As DataDynamics.ActiveReports.Label
    Private lblH1 As DataDynamics.ActiveReports.Label
    Private lblH2 As DataDynamics.ActiveReports.Label
    Private lblH3 As DataDynamics.ActiveReports.Label
    Private lblH4 As DataDynamics.ActiveReports.Label
    Private lblH01 As DataDynamics.ActiveReports.Label
    Private lblH02 As DataDynamics.ActiveReports.Label
    Private lblZ_UKEI As DataDynamics.ActiveReports.Label
    Private lblZ_KOSU As DataDynamics.ActiveReports.Label
    Private lblA_KIN As DataDynamics.ActiveReports.Label
    Private lblA_RITU As DataDynamics.ActiveReports.Label
    Private lblU_URKEI As DataDynamics.ActiveReports.Label
    Private lblU_KOSU As DataDynamics.ActiveReports.Label
    Private lblS_UKEI As DataDynamics.ActiveReports.Label
    Private lblS_KOSU As DataDynamics.ActiveReports.Label
    Private lblUKIN As DataDynamics.ActiveReports.Label
    Private lblT_Ranku As DataDynamics.ActiveReports.Label
    Private lblY_Ranku As DataDynamics.ActiveReports.Label
    Private lblJAN As DataDynamics.ActiveReports.Label
    Private lblNAME As DataDynamics.ActiveReports.Label
    Private lblZONE As DataDynamics.ActiveReports.Label
    Private Line2 As DataDynamics.ActiveReports.Line
    ''' <summary>
    ''' Binds each field to the section or control created by LoadLayout. Sections are found by
    ''' name, but controls are found by their position in each section's Controls collection. A
    ''' control added, removed or reordered in the layout therefore shifts every later index, which
    ''' either throws on the CType cast or silently binds a field to the wrong control.
    ''' </summary>
    Public Sub InitializeReport()
        ' Reads the layout from the assembly's embedded resource by its full name, so the resource
        ' name must keep matching the namespace and file name.
        LoadLayout(Me.GetType(), "MT2501.RptMT2501_Out.rpx")
        ' Section names must match the names used in the .rpx file. CType of a missing section
        ' yields Nothing, and the matching WithEvents field then stays unhooked.
        Me.ReportHeader = CType(Sections("ReportHeader"), DataDynamics.ActiveReports.ReportHeader)
        Me.PageHeader = CType(Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.GrpHead = CType(Sections("GrpHead"), DataDynamics.ActiveReports.GroupHeader)
        Me.GrpHSUB = CType(Sections("GrpHSUB"), DataDynamics.ActiveReports.GroupHeader)
        Me.Detail = CType(Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.GrpFSUB = CType(Sections("GrpFSUB"), DataDynamics.ActiveReports.GroupFooter)
        Me.GroupFooter1 = CType(Sections("GroupFooter1"), DataDynamics.ActiveReports.GroupFooter)
        Me.PageFooter = CType(Sections("PageFooter"), DataDynamics.ActiveReports.PageFooter)
        Me.ReportFooter = CType(Sections("ReportFooter"), DataDynamics.ActiveReports.ReportFooter)
        ' Indices 0 to 74 of GrpHead follow the control order in the layout file. Indices 16 to 55
        ' hold the ten condition slots, 57 to 59 the radio-box captions, and 60 to 74 the column
        ' headings.
        Me.txtHead = CType(GrpHead.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.lblDATE = CType(GrpHead.Controls(1), DataDynamics.ActiveReports.Label)
        Me.Label1 = CType(GrpHead.Controls(2), DataDynamics.ActiveReports.Label)
        Me.Label3 = CType(GrpHead.Controls(3), DataDynamics.ActiveReports.Label)
        Me.Label4 = CType(GrpHead.Controls(4), DataDynamics.ActiveReports.Label)
        Me.txtPGMID = CType(GrpHead.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtVer = CType(GrpHead.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtSEQ = CType(GrpHead.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txtPage = CType(GrpHead.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.txtTotalPage = CType(GrpHead.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.Label5 = CType(GrpHead.Controls(10), DataDynamics.ActiveReports.Label)
        Me.Label6 = CType(GrpHead.Controls(11), DataDynamics.ActiveReports.Label)
        Me.Line1 = CType(GrpHead.Controls(12), DataDynamics.ActiveReports.Line)
        Me.Label19 = CType(GrpHead.Controls(13), DataDynamics.ActiveReports.Label)
        Me.lblTENPOCD = CType(GrpHead.Controls(14), DataDynamics.ActiveReports.Label)
        Me.lblTENPONM = CType(GrpHead.Controls(15), DataDynamics.ActiveReports.Label)
        Me.lbl1 = CType(GrpHead.Controls(16), DataDynamics.ActiveReports.Label)
        Me.lbl2 = CType(GrpHead.Controls(17), DataDynamics.ActiveReports.Label)
        Me.lbl3 = CType(GrpHead.Controls(18), DataDynamics.ActiveReports.Label)
        Me.lbl4 = CType(GrpHead.Controls(19), DataDynamics.ActiveReports.Label)
        Me.lbl5 = CType(GrpHead.Controls(20), DataDynamics.ActiveReports.Label)
        Me.lbl6 = CType(GrpHead.Controls(21), DataDynamics.ActiveReports.Label)
        Me.lbl1Kara = CType(GrpHead.Controls(22), DataDynamics.ActiveReports.Label)
        Me.lbl2Kara = CType(GrpHead.Controls(23), DataDynamics.ActiveReports.Label)
        Me.lbl4Kara = CType(GrpHead.Controls(24), DataDynamics.ActiveReports.Label)
        Me.lbl3Kara = CType(GrpHead.Controls(25), DataDynamics.ActiveReports.Label)
        Me.lbl1From = CType(GrpHead.Controls(26), DataDynamics.ActiveReports.Label)
        Me.lbl1To = CType(GrpHead.Controls(27), DataDynamics.ActiveReports.Label)
        Me.lbl2From = CType(GrpHead.Controls(28), DataDynamics.ActiveReports.Label)
        Me.lbl2To = CType(GrpHead.Controls(29), DataDynamics.ActiveReports.Label)
        Me.lbl3From = CType(GrpHead.Controls(30), DataDynamics.ActiveReports.Label)
        Me.lbl4From = CType(GrpHead.Controls(31), DataDynamics.ActiveReports.Label)
        Me.lbl3To = CType(GrpHead.Controls(32), DataDynamics.ActiveReports.Label)
        Me.lbl4To = CType(GrpHead.Controls(33), DataDynamics.ActiveReports.Label)
        Me.lbl5Kara = CType(GrpHead.Controls(34), DataDynamics.ActiveReports.Label)
        Me.lbl6Kara = CType(GrpHead.Controls(35), DataDynamics.ActiveReports.Label)
        Me.lbl5From = CType(GrpHead.Controls(36), DataDynamics.ActiveReports.Label)
        Me.lbl6From = CType(GrpHead.Controls(37), DataDynamics.ActiveReports.Label)
        Me.lbl5To = CType(GrpHead.Controls(38), DataDynamics.ActiveReports.Label)
        Me.lbl6To = CType(GrpHead.Controls(39), DataDynamics.ActiveReports.Label)
        Me.lbl7 = CType(GrpHead.Controls(40), DataDynamics.ActiveReports.Label)
        Me.lbl8 = CType(GrpHead.Controls(41), DataDynamics.ActiveReports.Label)
        Me.lbl7Kara = CType(GrpHead.Controls(42), DataDynamics.ActiveReports.Label)
        Me.lbl8Kara = CType(GrpHead.Controls(43), DataDynamics.ActiveReports.Label)
        Me.lbl7From = CType(GrpHead.Controls(44), DataDynamics.ActiveReports.Label)
        Me.lbl8From = CType(GrpHead.Controls(45), DataDynamics.ActiveReports.Label)
        Me.lbl7To = CType(GrpHead.Controls(46), DataDynamics.ActiveReports.Label)
        Me.lbl8To = CType(GrpHead.Controls(47), DataDynamics.ActiveReports.Label)
        Me.lbl9 = CType(GrpHead.Controls(48), DataDynamics.ActiveReports.Label)
        Me.lbl10 = CType(GrpHead.Controls(49), DataDynamics.ActiveReports.Label)
        Me.lbl9Kara = CType(GrpHead.Controls(50), DataDynamics.ActiveReports.Label)
        Me.lbl9From = CType(GrpHead.Controls(51), DataDynamics.ActiveReports.Label)
        Me.lbl10From = CType(GrpHead.Controls(52), DataDynamics.ActiveReports.Label)
        Me.lbl9To = CType(GrpHead.Controls(53), DataDynamics.ActiveReports.Label)
        Me.lbl10To = CType(GrpHead.Controls(54), DataDynamics.ActiveReports.Label)
        Me.lbl10Kara = CType(GrpHead.Controls(55), DataDynamics.ActiveReports.Label)
        Me.LineHead = CType(GrpHead.Controls(56), DataDynamics.ActiveReports.Line)
        Me.lbl12 = CType(GrpHead.Controls(57), DataDynamics.ActiveReports.Label)
        Me.lbl11 = CType(GrpHead.Controls(58), DataDynamics.ActiveReports.Label)
        Me.lbl13 = CType(GrpHead.Controls(59), DataDynamics.ActiveReports.Label)
        Me.lblH13 = CType(GrpHead.Controls(60), DataDynamics.ActiveReports.Label)
        Me.lblH12 = CType(GrpHead.Controls(61), DataDynamics.ActiveReports.Label)
        Me.lblH11 = CType(GrpHead.Controls(62), DataDynamics.ActiveReports.Label)
        Me.lblH10 = CType(GrpHead.Controls(63), DataDynamics.ActiveReports.Label)
        Me.lblH9 = CType(GrpHead.Controls(64), DataDynamics.ActiveReports.Label)
        Me.lblH8 = CType(GrpHead.Controls(65), DataDynamics.ActiveReports.Label)
        Me.lblH7 = CType(GrpHead.Controls(66), DataDynamics.ActiveReports.Label)
        Me.lblH6 = CType(GrpHead.Controls(67), DataDynamics.ActiveReports.Label)
        Me.lblH5 = CType(GrpHead.Controls(68), DataDynamics.ActiveReports.Label)
        Me.lblH1 = CType(GrpHead.Controls(69), DataDynamics.ActiveReports.Label)
        Me.lblH2 = CType(GrpHead.Controls(70), DataDynamics.ActiveReports.Label)
        Me.lblH3 = CType(GrpHead.Controls(71), DataDynamics.ActiveReports.Label)
        Me.lblH4 = CType(GrpHead.Controls(72), DataDynamics.ActiveReports.Label)
        Me.lblH01 = CType(GrpHead.Controls(73), DataDynamics.ActiveReports.Label)
        Me.lblH02 = CType(GrpHead.Controls(74), DataDynamics.ActiveReports.Label)
        ' The fourteen detail labels in layout order. Detail_Format reads the text of lblT_Ranku,
        ' lblY_Ranku, lblJAN and lblNAME when it builds the bookmark.
        Me.lblZ_UKEI = CType(Detail.Controls(0), DataDynamics.ActiveReports.Label)
        Me.lblZ_KOSU = CType(Detail.Controls(1), DataDynamics.ActiveReports.Label)
        Me.lblA_KIN = CType(Detail.Controls(2), DataDynamics.ActiveReports.Label)
        Me.lblA_RITU = CType(Detail.Controls(3), DataDynamics.ActiveReports.Label)
        Me.lblU_URKEI = CType(Detail.Controls(4), DataDynamics.ActiveReports.Label)
        Me.lblU_KOSU = CType(Detail.Controls(5), DataDynamics.ActiveReports.Label)
        Me.lblS_UKEI = CType(Detail.Controls(6), DataDynamics.ActiveReports.Label)
        Me.lblS_KOSU = CType(Detail.Controls(7), DataDynamics.ActiveReports.Label)
        Me.lblUKIN = CType(Detail.Controls(8), DataDynamics.ActiveReports.Label)
        Me.lblT_Ranku = CType(Detail.Controls(9), DataDynamics.ActiveReports.Label)
        Me.lblY_Ranku = CType(Detail.Controls(10), DataDynamics.ActiveReports.Label)
        Me.lblJAN = CType(Detail.Controls(11), DataDynamics.ActiveReports.Label)
        Me.lblNAME = CType(Detail.Controls(12), DataDynamics.ActiveReports.Label)
        Me.lblZONE = CType(Detail.Controls(13), DataDynamics.ActiveReports.Label)
        ' GrpFSUB holds a single line control at index 0.
        Me.Line2 = CType(GrpFSUB.Controls(0), DataDynamics.ActiveReports.Line)
    End Sub

    ''' <summary>
    ''' First event of a run, raised before any FetchData call. Everything that must exist before
    ''' the first record is prepared here: the header labels, the progress-bar maximum, the field
    ''' list and the run-wide header values.
    ''' </summary>
    Private Sub RptMT2501_Out_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DataInitialize
        ' When gintIniTotalPage is 1, the running page number and its label are hidden and Label6
        ' is moved. txtTotalPage then becomes a summary over the whole report.
        If gintIniTotalPage = 1 Then
            Label6.Left = 9.66
            ' With SummaryRunning.All, the text box accumulates across the whole report instead of
            ' resetting per group or page.
            txtTotalPage.SummaryRunning = DataDynamics.ActiveReports.SummaryRunning.All
            txtPage.Visible = False
            Label5.Visible = False
        End If
        ' The header labels are filled before any record is fetched, so the first GrpHead render
        ' already shows the chosen conditions and captions.
        Call sub検索条件設定処理()
        ' Sets slot 0 of the progress control to the full gdtbMain row count. FetchData later
        ' writes the number of rows consumed into slot 1.
        gFrm分析表示.CntFP1.mcntFPintPbar(0) = mintDetailMax
        ' Unbound fields must be added before any Fields("...").Value access. The TITLE to DATE
        ' values below and every per-row value in FetchData rely on these twenty names existing.
        Me.Fields.Add("PGMID")
        Me.Fields.Add("VER")
        Me.Fields.Add("SEQ")
        Me.Fields.Add("DATE")
        Me.Fields.Add("TITLE")
        Me.Fields.Add("TENPO")
        Me.Fields.Add("T_RANK")
        Me.Fields.Add("Y_RANK")
        Me.Fields.Add("ZONE")
        Me.Fields.Add("JAN")
        Me.Fields.Add("NAME")
        Me.Fields.Add("UKIN")
        Me.Fields.Add("S_KOSU")
        Me.Fields.Add("S_UKEI")
        Me.Fields.Add("U_KOSU")
        Me.Fields.Add("U_URKEI")
        Me.Fields.Add("A_RITU")
        Me.Fields.Add("A_KIN")
        Me.Fields.Add("Z_KOSU")
        Me.Fields.Add("Z_UKEI")
        ' Resets the stripe counter, so the first detail row after header setup gets the grey
        ' band.
        i = 0
        mintPage = 0
        mintGyo = 0
        mbln1LinePrint = True
        ' These five values are set once and stay unchanged for every record, because FetchData
        ' never touches them.
        Me.Fields("TITLE").Value = gHeaderTitle
        Me.Fields("PGMID").Value = gstrPGMID
        Me.Fields("VER").Value = gstrVER
        ' The format ends in 0 and has no separator, so a sequence of 0 prints as "0" and 12345
        ' prints as "12345".
        Me.Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        ' The Japanese characters in the pattern are not format specifiers and are copied as
        ' literal text in front of the formatted date and time of the moment DataInitialize runs.
        Me.Fields("DATE").Value = Format(Now(), "印字日時 : yyyy年MM月dd日 HH:mm:ss")
    End Sub

    ''' <summary>
    ''' Called by the engine once per record until EOF is set. Each call consumes exactly one
    ''' gdtbMain row, whether it is printed or hidden, so the record count always equals the row
    ''' count.
    ''' </summary>
    Private Sub RptMT2501_Out_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles Me.FetchData
        ' With 7 rows, indices 0 to 6 are read, and the call that sees mintI = 7 (greater than 6)
        ' ends the data. With an empty table, 0 > -1 ends the data on the first call, so no detail
        ' is printed.
        If mintI > mintDetailMax - 1 Then
            eArgs.EOF = True
            Exit Sub
        End If
        ' Rows are taken in the order they sit in gdtbMain, and no sorting or grouping is applied
        ' here.
        Row_M = gdtbMain.Rows(mintI)

        ' The ZONE value is used directly as an index into gblnZone_Flag, so every ZONE in
        ' gdtbMain must be a valid index of that array or the lookup throws.
        If gblnZone_Flag(Row_M("ZONE")) = True Then

            ' Both rank columns are converted with CInt and mapped to single letters: uppercase
            ' for type 1 and lowercase for type 2. A DBNull in either column makes CInt throw.
            Me.Fields("T_RANK").Value = Me.FncRANK_Name(1, CInt(Row_M("T_RANKU")))
            Me.Fields("Y_RANK").Value = Me.FncRANK_Name(2, CInt(Row_M("Y_RANKU")))
            ' ZONE is stored as an Integer here, while the other row values are stored as
            ' formatted strings.
            Me.Fields("ZONE").Value = CInt(Row_M("ZONE"))
            ' JAN goes through CLng because its values can exceed the Integer range. The pattern
            ' "#0" prints it without group separators, so 4901234567890 stays "4901234567890".
            Me.Fields("JAN").Value = Format(CLng(Row_M("JAN")), "#0")
            Me.Fields("NAME").Value = CStr(Row_M("NAME"))
            ' Each amount and quantity is converted with CInt and printed with thousands
            ' separators, so 1234567 becomes "1,234,567" and 0 becomes "0". A value outside the
            ' Integer range, or a DBNull, makes the conversion throw.
            Me.Fields("UKIN").Value = Format(CInt(Row_M("UKIN")), "#,##0")
            Me.Fields("S_KOSU").Value = Format(CInt(Row_M("S_KOSU")), "#,##0")
            Me.Fields("S_UKEI").Value = Format(CInt(Row_M("S_UKEI")), "#,##0")
            Me.Fields("U_KOSU").Value = Format(CInt(Row_M("U_KOSU")), "#,##0")
            Me.Fields("U_URKEI").Value = Format(CInt(Row_M("U_URKEI")), "#,##0")
            ' The rate is kept as Decimal so fractions survive, then printed with two decimals and
            ' a percent sign: 12.5 becomes "12.50%" and 0 becomes "0.00%".
            Me.Fields("A_RITU").Value = Format(CDec(Row_M("A_RITU")), "###0.00") & "%"
            Me.Fields("A_KIN").Value = Format(CInt(Row_M("A_KIN")), "#,##0")
            Me.Fields("Z_KOSU").Value = Format(CInt(Row_M("Z_KOSU")), "#,##0")
            Me.Fields("Z_UKEI").Value = Format(CInt(Row_M("Z_UKEI")), "#,##0")
            ' Visibility is set on every call because it persists from one record to the next.
            ' Without this line, a shown row after a hidden one would stay invisible.
            Me.Detail.Visible = True
        Else
            ' A row whose zone is switched off still counts as a record, but its detail section is
            ' hidden. Its fields keep the previous row's values.
            Me.Detail.Visible = False
        End If

        ' The index is advanced before progress is reported, so the bar shows rows consumed: 1
        ' after the first row, mintDetailMax at the end.
        mintI = mintI + 1
        gFrm分析表示.CntFP1.mcntFPintPbar(1) = mintI
        ' The display refresh runs once for every row consumed, including rows whose detail is
        ' hidden, so the bar reaches its maximum exactly when the data ends.
        gFrm分析表示.CntFP1.cntsubFP_Disp(6)

        ' Tells the engine that another record was supplied, so it formats this one and calls
        ' FetchData again.
        eArgs.EOF = False
    End Sub

    ''' <summary>
    ''' Turns a numeric rank 0 to 3 into a letter, with 3 as the highest (A or a) and 0 as Z or z.
    ''' Any other rank number returns an empty string.
    ''' </summary>
    Private Function FncRANK_Name(ByVal intType As Integer, ByVal intRanku As Integer) As String
        Dim stRANK As String = ""
        ' Only intType 1 selects the uppercase letters. Every other value, not just 2, falls into
        ' the lowercase branch.
        If intType = 1 Then
            ' 縦ランク名称設定
            Select Case intRanku
                Case 3
                    stRANK = "A"
                Case 2
                    stRANK = "B"
                Case 1
                    stRANK = "C"
                Case 0
                    stRANK = "Z"
            End Select
        Else
            ' 横ランク名称設定
            Select Case intRanku
                ' Same order as the uppercase branch: 3 gives "a", 2 gives "b", 1 gives "c" and 0
                ' gives "z". For example, FncRANK_Name(2, 3) returns "a".
                Case 3
                    stRANK = "a"
                Case 2
                    stRANK = "b"
                Case 1
                    stRANK = "c"
                Case 0
                    stRANK = "z"
            End Select
        End If
        ' stRANK starts as "", so a rank of 4 or -1 returns "" and prints an empty rank cell.
        Return stRANK
    End Function

    ''' <summary>
    ''' Runs for each detail record, after its values are in place. It adds a bookmark for
    ''' navigation and applies alternating row shading driven by the field i.
    ''' </summary>
    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        ' bc is never assigned, so it holds the default Color value, Color.Empty, which is what
        ' the odd rows receive.
        Dim bc As System.Drawing.Color

        ' The backslashes split the bookmark into levels, so entries nest under vertical rank,
        ' then horizontal rank, then product. lblJAN.Text is passed through CLng, so empty or
        ' non-numeric text in that label makes this line throw.
        Me.Detail.AddBookmark("縦ランク：" & lblT_Ranku.Text & "\横ランク：" & lblY_Ranku.Text & "\商品:" & Format(CLng(lblJAN.Text), "#0") & " " & lblNAME.Text)

        ' With i reset to 0, the rows alternate grey, plain, grey and so on. The counter is shared
        ' with GrpFSUB_Format, which resets it.
        If i Mod 2 = 0 Then
            Me.Detail.BackColor = System.Drawing.Color.Gainsboro '２行でクロス配色
        Else
            Me.Detail.BackColor = bc
        End If

        ' Advancing after the colour choice makes the first row after a reset (i = 0) the grey
        ' one.
        i = i + 1
    End Sub

    ''' <summary>
    ''' Resetting the counter when the sub-group footer formats makes the next group's first detail
    ''' row start grey again, whatever the previous group's row count was.
    ''' </summary>
    Private Sub GrpFSUB_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpFSUB.Format
        i = 0
    End Sub

    ''' <summary>
    ''' Fills the GrpHead labels before printing. It collects each active from/to condition from
    ''' gFrmプリント範囲 into a table, orders them by their POSY value, and writes them into up to ten
    ''' label slots. It then sets the three radio-box captions and the column headings.
    ''' </summary>
    Private Sub sub検索条件設定処理()
        Dim stQUERY_ORDER As String
        Dim dtbTitle As DataTable
        Dim dtbTitle_New As DataTable
        Dim dviTitle As DataView

        ' A fresh table is needed because subdtbTitle_New_Set adds columns, and adding the same
        ' column names to a table twice would throw.
        dtbTitle_New = New DataTable
        ' Conditions are ordered by their POSY value, which decides which label slot each
        ' condition lands in.
        stQUERY_ORDER = " POSY "

        Call subdtbTitle_New_Set(dtbTitle_New)

        ' Starts at -1 and is raised once for each row that Sub検索条件格納 adds, so it ends as the
        ' index of the last row, or -1 when there is none. For example, three rows leave it at 2.
        Dim intMAX As Integer = -1
        Call Sub検索条件格納(dtbTitle_New, intMAX)

        ' DefaultView sorting does not reorder the table's rows, so the rows are copied through
        ' the sorted view into a second table to make row index match POSY order.
        dviTitle = dtbTitle_New.DefaultView
        ' Clone copies only the columns and their defaults, not the rows, so dtbTitle starts empty
        ' with the same schema.
        dtbTitle = dtbTitle_New.Clone

        ' The DataView sort is ascending by default. For example, conditions with POSY 3, 1, 2
        ' come out in the order 1, 2, 3.
        dviTitle.Sort = stQUERY_ORDER

        ' ImportRow copies each row into dtbTitle in the view's order, so dtbTitle.Rows(0) is the
        ' condition with the smallest POSY.
        For Each drvTitle As DataRowView In dviTitle
            dtbTitle.ImportRow(drvTitle.Row)
        Next

        ' The unsorted table is emptied and the variable is pointed at the sorted copy, so
        ' Sub検索条件設定 reads rows in POSY order by plain index.
        dtbTitle_New.Clear()
        dtbTitle_New = dtbTitle

        ' intMAX is still the last row index counted during filling, and it matches the sorted
        ' copy because importing keeps the row count.
        Sub検索条件設定(dtbTitle_New, intMAX)
        dtbTitle_New = Nothing

        ' Radio-box entry 2 feeds lbl11, entry 1 feeds lbl12 and entry 3 feeds lbl13. Each caption
        ' is the group name, two spaces, then the caption of the chosen option.
        Dim intP As Integer = 2
        If gudtラジオボックス項目Data(intP).mintFlag = 1 Then
            lbl11.Visible = True
            ' gintRbn2_Type picks which of the eight option captions to print. A value outside 1
            ' to 8 leaves lbl11 visible but with the text it had in the layout.
            Select Case gintRbn2_Type
                Case 1
                    lbl11.Text = gudtラジオボックス項目Data(intP).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intP).mstrchkNm1
                Case 2
                    lbl11.Text = gudtラジオボックス項目Data(intP).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intP).mstrchkNm2
                Case 3
                    lbl11.Text = gudtラジオボックス項目Data(intP).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intP).mstrchkNm3
                Case 4
                    lbl11.Text = gudtラジオボックス項目Data(intP).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intP).mstrchkNm4
                Case 5
                    lbl11.Text = gudtラジオボックス項目Data(intP).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intP).mstrchkNm5
                Case 6
                    lbl11.Text = gudtラジオボックス項目Data(intP).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intP).mstrchkNm6
                Case 7
                    lbl11.Text = gudtラジオボックス項目Data(intP).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intP).mstrchkNm7
                Case 8
                    lbl11.Text = gudtラジオボックス項目Data(intP).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intP).mstrchkNm8

            End Select
        End If

        ' Entry 1 goes to lbl12, not lbl11, and uses gintRbn1_Type as its selector.
        intP = 1
        If gudtラジオボックス項目Data(intP).mintFlag = 1 Then
            lbl12.Visible = True
            Select Case gintRbn1_Type
                Case 1
                    lbl12.Text = gudtラジオボックス項目Data(intP).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intP).mstrchkNm1
                Case 2
                    lbl12.Text = gudtラジオボックス項目Data(intP).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intP).mstrchkNm2
                Case 3
                    lbl12.Text = gudtラジオボックス項目Data(intP).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intP).mstrchkNm3
                Case 4
                    lbl12.Text = gudtラジオボックス項目Data(intP).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intP).mstrchkNm4
                Case 5
                    lbl12.Text = gudtラジオボックス項目Data(intP).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intP).mstrchkNm5
                Case 6
                    lbl12.Text = gudtラジオボックス項目Data(intP).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intP).mstrchkNm6
                Case 7
                    lbl12.Text = gudtラジオボックス項目Data(intP).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intP).mstrchkNm7
                Case 8
                    lbl12.Text = gudtラジオボックス項目Data(intP).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intP).mstrchkNm8

            End Select
        End If

        ' Entry 3 uses gintRbn3_Type and feeds lbl13. An entry whose mintFlag is not 1 leaves its
        ' label as the layout defines it.
        intP = 3
        If gudtラジオボックス項目Data(intP).mintFlag = 1 Then
            lbl13.Visible = True
            Select Case gintRbn3_Type
                Case 1
                    lbl13.Text = gudtラジオボックス項目Data(intP).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intP).mstrchkNm1
                Case 2
                    lbl13.Text = gudtラジオボックス項目Data(intP).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intP).mstrchkNm2
                Case 3
                    lbl13.Text = gudtラジオボックス項目Data(intP).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intP).mstrchkNm3
                Case 4
                    lbl13.Text = gudtラジオボックス項目Data(intP).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intP).mstrchkNm4
                Case 5
                    lbl13.Text = gudtラジオボックス項目Data(intP).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intP).mstrchkNm5
                Case 6
                    lbl13.Text = gudtラジオボックス項目Data(intP).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intP).mstrchkNm6
                Case 7
                    lbl13.Text = gudtラジオボックス項目Data(intP).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intP).mstrchkNm7
                Case 8
                    lbl13.Text = gudtラジオボックス項目Data(intP).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(intP).mstrchkNm8

            End Select
        End If


        ' The column headings all come from header entry 1, except lblH1 and lblH2.
        intP = 1
        lblH01.Text = gudt帳票ヘッダー項目Data(intP).mstrHeaderNm1
        lblH02.Text = gudt帳票ヘッダー項目Data(intP).mstrHeaderNm2
        ' The first two rank headings come from gstrNameT and gstrNameY instead of the header
        ' data.
        lblH1.Text = gstrNameT
        lblH2.Text = gstrNameY
        lblH3.Text = gudt帳票ヘッダー項目Data(intP).mstrHeaderNm3
        lblH4.Text = gudt帳票ヘッダー項目Data(intP).mstrHeaderNm4
        lblH5.Text = gudt帳票ヘッダー項目Data(intP).mstrHeaderNm5
        lblH6.Text = gudt帳票ヘッダー項目Data(intP).mstrHeaderNm6
        lblH7.Text = gudt帳票ヘッダー項目Data(intP).mstrHeaderNm7
        lblH8.Text = gudt帳票ヘッダー項目Data(intP).mstrHeaderNm8
        lblH9.Text = gudt帳票ヘッダー項目Data(intP).mstrHeaderNm9
        lblH10.Text = gudt帳票ヘッダー項目Data(intP).mstrHeaderNm10
        lblH11.Text = gudt帳票ヘッダー項目Data(intP).mstrHeaderNm11
        lblH12.Text = gudt帳票ヘッダー項目Data(intP).mstrHeaderNm12
        lblH13.Text = gudt帳票ヘッダー項目Data(intP).mstrHeaderNm13
    End Sub

    ''' <summary>
    ''' Defines the five columns of a condition row. The defaults matter because a row may be added
    ''' without TO or TOFLAG being set: such a row reads "" and 0, and 0 keeps the range tail
    ''' hidden.
    ''' </summary>
    Private Sub subdtbTitle_New_Set(ByRef dtbtitle As DataTable)

        ' On the new, empty table passed from sub検索条件設定処理 this removes nothing. The following
        ' Columns.Add calls still require that the table has no columns yet, or they throw on the
        ' duplicate names.
        dtbtitle.Clear()
        dtbtitle.Columns.Add("NAME", GetType(String))
        dtbtitle.Columns.Add("POSY", GetType(Integer))
        dtbtitle.Columns.Add("FROM", GetType(String))
        ' The callers write to "TO", and DataColumnCollection resolves names case-insensitively
        ' when only one column matches, so those writes land in this "To" column.
        dtbtitle.Columns.Add("To", GetType(String))
        dtbtitle.Columns.Add("TOFLAG", GetType(Integer))

        ' NewRow applies these defaults, so an unset FROM or TO prints as an empty string and an
        ' unset TOFLAG counts as 0.
        dtbtitle.Columns("NAME").DefaultValue = ""
        dtbtitle.Columns("POSY").DefaultValue = 0
        dtbtitle.Columns("FROM").DefaultValue = ""
        dtbtitle.Columns("To").DefaultValue = ""
        dtbtitle.Columns("TOFLAG").DefaultValue = 0

    End Sub

    ''' <summary>
    ''' Turns each active condition on gFrmプリント範囲 into a title row. It walks the item numbers of the
    ''' loop, checks the item's flag or visibility, and appends a row with the item's POSY, its name
    ''' with every "*" removed, and the From/To text box values. intJ is passed ByRef and is raised
    ''' by one for each row added.
    ''' </summary>
    Private Sub Sub検索条件格納(ByRef dtbTitle As DataTable, ByRef intJ As Integer)

        ' This local loop variable i shadows the report field i, so filling the header does not
        ' disturb the detail stripe counter.
        For i As Integer = 1 To 20
            Dim drwTitle_New As DataRow
            With gFrmプリント範囲
                Select Case i
                    Case 1 '店舗
                        ' The first item produces a row when its flag is 1 or when gintIni処理店舗 is
                        ' anything other than 99999. In the second case the row shows only the
                        ' From value.
                        If .gudt項目Data(i).mintFlag = 1 Or gintIni処理店舗 <> 99999 Then
                            intJ = intJ + 1
                            drwTitle_New = dtbTitle.NewRow
                            drwTitle_New("POSY") = .gudt項目Data(i).mintPosY
                            drwTitle_New("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drwTitle_New("FROM") = gFrmプリント範囲.txt店舗From.Text
                            ' The To value and TOFLAG are copied only when gintIni処理店舗 is 99999.
                            ' Otherwise TOFLAG stays at its default of 0, so Sub検索条件設定 prints no
                            ' range tail for this row.
                            If gintIni処理店舗 = 99999 Then
                                drwTitle_New("TO") = gFrmプリント範囲.txt店舗To.Text
                                drwTitle_New("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            End If
                            ' Rows.Add makes the row part of the table, and intJ was already
                            ' raised to match.
                            dtbTitle.Rows.Add(drwTitle_New)
                        End If

                        ' A flag of 10 or 11 adds a separate row whose From is the fixed text
                        ' 自由選択, with no To and TOFLAG 0. When gintIni処理店舗 is not 99999 and the
                        ' flag is 10 or 11, the first item adds two rows, both with the same POSY.
                        If .gudt項目Data(i).mintFlag = 10 Or .gudt項目Data(i).mintFlag = 11 Then
                            intJ = intJ + 1
                            drwTitle_New = dtbTitle.NewRow
                            drwTitle_New("POSY") = .gudt項目Data(i).mintPosY
                            drwTitle_New("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drwTitle_New("FROM") = "自由選択"
                            drwTitle_New("TO") = ""
                            drwTitle_New("TOFLAG") = 0
                            dtbTitle.Rows.Add(drwTitle_New)
                        End If

                    ' The second item produces a row based on whether lbl年月 is visible on the
                    ' form, not on its mintFlag value.
                    Case 2 ' 年月
                        ' Visible reports False for a control whose parent form is not shown, so
                        ' this branch depends on the form still being displayed when the report
                        ' initializes.
                        If gFrmプリント範囲.lbl年月.Visible = True Then
                            intJ = intJ + 1
                            drwTitle_New = dtbTitle.NewRow
                            drwTitle_New("POSY") = .gudt項目Data(i).mintPosY
                            drwTitle_New("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drwTitle_New("FROM") = gFrmプリント範囲.txt年月From.Text
                            drwTitle_New("TO") = gFrmプリント範囲.txt年月To.Text
                            drwTitle_New("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle_New)
                        End If

                    Case 3 ' 日付
                        ' For this item the To text and TOFLAG are copied only when txt日付To is
                        ' visible. Otherwise the row keeps TOFLAG 0 and shows just the From date.
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle_New = dtbTitle.NewRow
                            drwTitle_New("POSY") = .gudt項目Data(i).mintPosY
                            drwTitle_New("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drwTitle_New("FROM") = gFrmプリント範囲.txt日付From.Text
                            If gFrmプリント範囲.txt日付To.Visible = True Then
                                drwTitle_New("TO") = gFrmプリント範囲.txt日付To.Text
                                drwTitle_New("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            End If
                            dtbTitle.Rows.Add(drwTitle_New)
                        End If

                    Case 4 ' 大分類
                        ' From this item onward the pattern is the same: flag 1 copies the From
                        ' and To texts and the item's mintToTxtFlag. Any other flag value adds
                        ' nothing, unless that item also has a 自由選択 branch.
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle_New = dtbTitle.NewRow
                            drwTitle_New("POSY") = .gudt項目Data(i).mintPosY
                            drwTitle_New("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drwTitle_New("FROM") = gFrmプリント範囲.txt大分類From.Text
                            drwTitle_New("TO") = gFrmプリント範囲.txt大分類To.Text
                            drwTitle_New("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle_New)
                        End If

                    Case 5 ' 分類
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle_New = dtbTitle.NewRow
                            drwTitle_New("POSY") = .gudt項目Data(i).mintPosY
                            drwTitle_New("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drwTitle_New("FROM") = gFrmプリント範囲.txt分類From.Text
                            drwTitle_New("TO") = gFrmプリント範囲.txt分類To.Text
                            drwTitle_New("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle_New)
                        End If

                    Case 6 ' 部門
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle_New = dtbTitle.NewRow
                            drwTitle_New("POSY") = .gudt項目Data(i).mintPosY
                            drwTitle_New("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drwTitle_New("FROM") = gFrmプリント範囲.txt部門From.Text
                            drwTitle_New("TO") = gFrmプリント範囲.txt部門To.Text
                            drwTitle_New("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle_New)
                        End If
                        ' This item, like the first and the one for 仕入先, メーカー and シーズン, can also
                        ' add a 自由選択 row for flags 10 and 11. Because each test is separate, the
                        ' value of mintFlag decides which of the two rows is added.
                        If .gudt項目Data(i).mintFlag = 10 Or .gudt項目Data(i).mintFlag = 11 Then
                            intJ = intJ + 1
                            drwTitle_New = dtbTitle.NewRow
                            drwTitle_New("POSY") = .gudt項目Data(i).mintPosY
                            drwTitle_New("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drwTitle_New("FROM") = "自由選択"
                            drwTitle_New("TO") = ""
                            drwTitle_New("TOFLAG") = 0
                            dtbTitle.Rows.Add(drwTitle_New)
                        End If
                    Case 7  '仕入先
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle_New = dtbTitle.NewRow
                            drwTitle_New("POSY") = .gudt項目Data(i).mintPosY
                            drwTitle_New("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drwTitle_New("FROM") = gFrmプリント範囲.txt仕入先From.Text
                            drwTitle_New("TO") = gFrmプリント範囲.txt仕入先To.Text
                            drwTitle_New("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle_New)
                        End If
                        If .gudt項目Data(i).mintFlag = 10 Or .gudt項目Data(i).mintFlag = 11 Then
                            intJ = intJ + 1
                            drwTitle_New = dtbTitle.NewRow
                            drwTitle_New("POSY") = .gudt項目Data(i).mintPosY
                            drwTitle_New("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drwTitle_New("FROM") = "自由選択"
                            drwTitle_New("TO") = ""
                            drwTitle_New("TOFLAG") = 0
                            dtbTitle.Rows.Add(drwTitle_New)
                        End If
                    Case 8  'メーカー
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle_New = dtbTitle.NewRow
                            drwTitle_New("POSY") = .gudt項目Data(i).mintPosY
                            drwTitle_New("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drwTitle_New("FROM") = gFrmプリント範囲.txtメーカーFrom.Text
                            drwTitle_New("TO") = gFrmプリント範囲.txtメーカーTo.Text
                            drwTitle_New("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle_New)
                        End If
                        If .gudt項目Data(i).mintFlag = 10 Or .gudt項目Data(i).mintFlag = 11 Then
                            intJ = intJ + 1
                            drwTitle_New = dtbTitle.NewRow
                            drwTitle_New("POSY") = .gudt項目Data(i).mintPosY
                            drwTitle_New("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drwTitle_New("FROM") = "自由選択"
                            drwTitle_New("TO") = ""
                            drwTitle_New("TOFLAG") = 0
                            dtbTitle.Rows.Add(drwTitle_New)
                        End If
                    Case 9 '商品
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle_New = dtbTitle.NewRow
                            drwTitle_New("POSY") = .gudt項目Data(i).mintPosY
                            drwTitle_New("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drwTitle_New("FROM") = gFrmプリント範囲.txt商品From.Text
                            drwTitle_New("TO") = gFrmプリント範囲.txt商品To.Text
                            drwTitle_New("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle_New)
                        End If
                    Case 10 ' 得意先
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle_New = dtbTitle.NewRow
                            drwTitle_New("POSY") = .gudt項目Data(i).mintPosY
                            drwTitle_New("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drwTitle_New("FROM") = gFrmプリント範囲.txt得意先From.Text
                            drwTitle_New("TO") = gFrmプリント範囲.txt得意先To.Text
                            drwTitle_New("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle_New)
                        End If
                    Case 11 ' 担当者
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle_New = dtbTitle.NewRow
                            drwTitle_New("POSY") = .gudt項目Data(i).mintPosY
                            drwTitle_New("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drwTitle_New("FROM") = gFrmプリント範囲.txt担当者From.Text
                            drwTitle_New("TO") = gFrmプリント範囲.txt担当者To.Text
                            drwTitle_New("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle_New)
                        End If
                    Case 12 ' クラス
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle_New = dtbTitle.NewRow
                            drwTitle_New("POSY") = .gudt項目Data(i).mintPosY
                            drwTitle_New("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drwTitle_New("FROM") = gFrmプリント範囲.txtクラスFrom.Text
                            drwTitle_New("TO") = gFrmプリント範囲.txtクラスTo.Text
                            drwTitle_New("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle_New)
                        End If
                    Case 13 '委託
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle_New = dtbTitle.NewRow
                            drwTitle_New("POSY") = .gudt項目Data(i).mintPosY
                            drwTitle_New("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drwTitle_New("FROM") = gFrmプリント範囲.txt委託From.Text
                            drwTitle_New("TO") = gFrmプリント範囲.txt委託To.Text
                            drwTitle_New("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle_New)
                        End If
                    Case 14 'レポート
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle_New = dtbTitle.NewRow
                            drwTitle_New("POSY") = .gudt項目Data(i).mintPosY
                            drwTitle_New("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drwTitle_New("FROM") = gFrmプリント範囲.txtレポートFrom.Text
                            drwTitle_New("TO") = gFrmプリント範囲.txtレポートTo.Text
                            drwTitle_New("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle_New)
                        End If
                    Case 15 ' レジ
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle_New = dtbTitle.NewRow
                            drwTitle_New("POSY") = .gudt項目Data(i).mintPosY
                            drwTitle_New("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drwTitle_New("FROM") = gFrmプリント範囲.txtレジFrom.Text
                            drwTitle_New("TO") = gFrmプリント範囲.txtレジTo.Text
                            drwTitle_New("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle_New)
                        End If
                    Case 16 ' 品番
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle_New = dtbTitle.NewRow
                            drwTitle_New("POSY") = .gudt項目Data(i).mintPosY
                            drwTitle_New("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drwTitle_New("FROM") = gFrmプリント範囲.txt品番From.Text
                            drwTitle_New("TO") = gFrmプリント範囲.txt品番to.Text
                            drwTitle_New("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle_New)
                        End If
                    Case 17 ' カラー
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle_New = dtbTitle.NewRow
                            drwTitle_New("POSY") = .gudt項目Data(i).mintPosY
                            drwTitle_New("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drwTitle_New("FROM") = gFrmプリント範囲.txtカラーFrom.Text
                            drwTitle_New("TO") = gFrmプリント範囲.txtカラーTo.Text
                            drwTitle_New("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle_New)
                        End If
                    Case 18 ' サイズ
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle_New = dtbTitle.NewRow
                            drwTitle_New("POSY") = .gudt項目Data(i).mintPosY
                            drwTitle_New("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drwTitle_New("FROM") = gFrmプリント範囲.txtサイズFrom.Text
                            drwTitle_New("TO") = gFrmプリント範囲.txtサイズTo.Text
                            drwTitle_New("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle_New)
                        End If
                    Case 19 'シーズン
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle_New = dtbTitle.NewRow
                            drwTitle_New("POSY") = .gudt項目Data(i).mintPosY
                            drwTitle_New("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drwTitle_New("FROM") = gFrmプリント範囲.txt季節From.Text
                            drwTitle_New("TO") = gFrmプリント範囲.txt季節To.Text
                            drwTitle_New("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle_New)
                        End If
                        If .gudt項目Data(i).mintFlag = 10 Or .gudt項目Data(i).mintFlag = 11 Then
                            intJ = intJ + 1
                            drwTitle_New = dtbTitle.NewRow
                            drwTitle_New("POSY") = .gudt項目Data(i).mintPosY
                            drwTitle_New("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drwTitle_New("FROM") = "自由選択"
                            drwTitle_New("TO") = ""
                            drwTitle_New("TOFLAG") = 0
                            dtbTitle.Rows.Add(drwTitle_New)
                        End If
                    Case 20
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle_New = dtbTitle.NewRow
                            drwTitle_New("POSY") = .gudt項目Data(i).mintPosY
                            drwTitle_New("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drwTitle_New("FROM") = gFrmプリント範囲.txt年月日From.Text
                            drwTitle_New("TO") = gFrmプリント範囲.txt年月日To.Text
                            drwTitle_New("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle_New)
                        End If
                    Case 21
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle_New = dtbTitle.NewRow
                            drwTitle_New("POSY") = .gudt項目Data(i).mintPosY
                            drwTitle_New("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drwTitle_New("FROM") = gFrmプリント範囲.txt年月日２From.Text
                            drwTitle_New("TO") = gFrmプリント範囲.txt年月日２To.Text
                            drwTitle_New("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle_New)
                        End If
                    Case 22
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle_New = dtbTitle.NewRow
                            drwTitle_New("POSY") = .gudt項目Data(i).mintPosY
                            drwTitle_New("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drwTitle_New("FROM") = gFrmプリント範囲.txt年月日３From.Text
                            drwTitle_New("TO") = gFrmプリント範囲.txt年月日３To.Text
                            drwTitle_New("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle_New)
                        End If
                    Case 23
                        If .gudt項目Data(i).mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle_New = dtbTitle.NewRow
                            drwTitle_New("POSY") = .gudt項目Data(i).mintPosY
                            drwTitle_New("NAME") = Replace(.gudt項目Data(i).mstrName, "*", "")
                            drwTitle_New("FROM") = gFrmプリント範囲.txt年月日４From.Text
                            drwTitle_New("TO") = gFrmプリント範囲.txt年月日４To.Text
                            drwTitle_New("TOFLAG") = .gudt項目Data(i).mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle_New)
                        End If

                End Select
            End With
        Next i
    End Sub

    ''' <summary>
    ''' Copies the POSY-ordered condition rows into the ten header slots: row 0 to lbl1, row 1 to
    ''' lbl2 and so on up to row 9 to lbl10. It only makes controls visible and never hides them, so
    ''' slots with no row keep the visibility set in the layout.
    ''' </summary>
    Private Sub Sub検索条件設定(ByVal dtbTitle As DataTable, ByVal intmax As Integer)
        ' intmax must not exceed the last row index, or Rows(i) throws. An intmax of -1 runs no
        ' iterations, and rows after index 9 match no Case and are not printed.
        For i As Integer = 0 To intmax
            Select Case i
                Case 0
                    With dtbTitle.Rows(i)
                        ' A TOFLAG of 1 reveals the separator label and the To label for the slot.
                        ' A TOFLAG of 0, including the column default, prints the condition as a
                        ' single From value.
                        If CInt(.Item("TOFLAG")) = 1 Then
                            lbl1Kara.Visible = True
                            lbl1To.Visible = True
                            lbl1To.Text = .Item("TO")

                        End If
                        ' The name and From value are shown for every row that has a slot,
                        ' whatever its TOFLAG. For example, a row with NAME "X", FROM "1", TO "9"
                        ' and TOFLAG 1 fills lbl1, lbl1From, lbl1Kara and lbl1To.
                        lbl1.Visible = True
                        lbl1From.Visible = True
                        lbl1.Text = .Item("NAME")
                        lbl1From.Text = .Item("FROM")
                    End With
                Case 1
                    With dtbTitle.Rows(i)
                        If CInt(.Item("TOFLAG")) = 1 Then
                            lbl2Kara.Visible = True
                            lbl2To.Visible = True
                            lbl2To.Text = .Item("TO")

                        End If
                        lbl2.Visible = True
                        lbl2From.Visible = True
                        lbl2.Text = .Item("NAME")
                        lbl2From.Text = .Item("FROM")
                    End With
                Case 2
                    With dtbTitle.Rows(i)
                        If CInt(.Item("TOFLAG")) = 1 Then
                            lbl3Kara.Visible = True
                            lbl3To.Visible = True
                            lbl3To.Text = .Item("TO")
                        End If
                        lbl3.Visible = True
                        lbl3From.Visible = True
                        lbl3.Text = .Item("NAME")
                        lbl3From.Text = .Item("FROM")
                    End With
                Case 3
                    With dtbTitle.Rows(i)
                        If CInt(.Item("TOFLAG")) = 1 Then
                            lbl4Kara.Visible = True
                            lbl4To.Visible = True
                            lbl4To.Text = .Item("TO")
                        End If
                        lbl4.Visible = True
                        lbl4From.Visible = True
                        lbl4.Text = .Item("NAME")
                        lbl4From.Text = .Item("FROM")
                    End With
                Case 4
                    With dtbTitle.Rows(i)
                        If CInt(.Item("TOFLAG")) = 1 Then
                            lbl5Kara.Visible = True
                            lbl5To.Visible = True
                            lbl5To.Text = .Item("TO")
                        End If
                        lbl5.Visible = True
                        lbl5From.Visible = True
                        lbl5.Text = .Item("NAME")
                        lbl5From.Text = .Item("FROM")
                    End With
                Case 5
                    With dtbTitle.Rows(i)
                        If CInt(.Item("TOFLAG")) = 1 Then
                            lbl6Kara.Visible = True
                            lbl6To.Visible = True
                            lbl6To.Text = .Item("TO")
                        End If
                        lbl6.Visible = True
                        lbl6From.Visible = True
                        lbl6.Text = .Item("NAME")
                        lbl6From.Text = .Item("FROM")
                    End With
                Case 6
                    With dtbTitle.Rows(i)
                        If CInt(.Item("TOFLAG")) = 1 Then
                            lbl7Kara.Visible = True
                            lbl7To.Visible = True
                            lbl7To.Text = .Item("TO")
                        End If
                        lbl7.Visible = True
                        lbl7From.Visible = True
                        lbl7.Text = .Item("NAME")
                        lbl7From.Text = .Item("FROM")
                    End With
                Case 7
                    With dtbTitle.Rows(i)
                        If CInt(.Item("TOFLAG")) = 1 Then
                            lbl8Kara.Visible = True
                            lbl8To.Visible = True
                            lbl8To.Text = .Item("TO")
                        End If
                        lbl8.Visible = True
                        lbl8From.Visible = True
                        lbl8.Text = .Item("NAME")
                        lbl8From.Text = .Item("FROM")
                    End With
                Case 8
                    With dtbTitle.Rows(i)
                        If CInt(.Item("TOFLAG")) = 1 Then
                            lbl9Kara.Visible = True
                            lbl9To.Visible = True
                            lbl9To.Text = .Item("TO")
                        End If
                        lbl9.Visible = True
                        lbl9From.Visible = True
                        lbl9.Text = .Item("NAME")
                        lbl9From.Text = .Item("FROM")
                    End With
                Case 9
                    With dtbTitle.Rows(i)
                        If CInt(.Item("TOFLAG")) = 1 Then
                            lbl10Kara.Visible = True
                            lbl10To.Visible = True
                            lbl10To.Text = .Item("TO")
                        End If
                        lbl10.Visible = True
                        lbl10From.Visible = True
                        lbl10.Text = .Item("NAME")
                        lbl10From.Text = .Item("FROM")
                    End With
            End Select
        Next
    End Sub

End Class
