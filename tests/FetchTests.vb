''' <summary>The aggregation form's fetches, the period starts, and the run's empty and cancelled ends.</summary>
Public Class FetchTests
    ''' <summary>
    ''' Runs the aggregation form on the driver's thread over an open connection to the test
    ''' database. The caller sets parameters after subPara_new has set them up, and the first output
    ''' table comes back keyed by GSYOHN. ToDictionary throws on a repeated code, so each fetch also
    ''' has to give one row per product.
    ''' </summary>
    Private Shared Function Fetch(ByVal setPara As Action(Of Frm集計明細)) As Dictionary(Of Long, DataRow)
        Dim dtb As DataTable = Nothing
        Dim drv As New ProgramDriver
        drv.RunThread(Sub()
                          gintIni会社 = 1
                          Using cnn As New Npgsql.NpgsqlConnection(ConnectionString())
                              cnn.Open()
                              Dim frm As New Frm集計明細 With {.gcnnMate = cnn}
                              frm.subPara_new()
                              setPara(frm)
                              ' Nothing here closes the form, so the test relies on it closing
                              ' itself after the fetch; gblnCancel must be False, so the table
                              ' comes from a finished run.
                              frm.ShowDialog()
                              Assert.False(frm.gblnCancel)
                              dtb = frm.gudtOutTable_1
                          End Using
                      End Sub)
        Return dtb.Rows.Cast(Of DataRow).ToDictionary(Function(r) CLng(r("GSYOHN")))
    End Function

    ''' <summary>
    ''' Shared setup: the fetch flags 取得(51), 明細(1) and 明細(4), and 基本(1) limited to the yyyyMMdd
    ''' range 20260601 to 20260615, the first half of June 2026.
    ''' </summary>
    Private Shared Sub SalesOfJune(ByVal frm As Frm集計明細)
        frm.gPara取得(51).blnGetFlag = True
        frm.gPara明細(1).blnGetFlag = True
        frm.gPara明細(4).blnGetFlag = True
        frm.gPara基本(1) = New Frm集計明細.udtPara基本 With {.blnWhereFlag = True, .lngFrom = 20260601, .lngTo = 20260615}
    End Sub

    <Fact>
    Public Sub Fetch_FiltersByStoreByProductAttributesAndByFreeSets()
        Dim dic = Fetch(Sub(frm)
                            SalesOfJune(frm)
                            ' With 基本(3) set to the single value 2, only product 1002 remains,
                            ' with 5 sold in that half-month.
                            frm.gPara基本(3) = New Frm集計明細.udtPara基本 With {.blnWhereFlag = True, .lngFrom = 2, .lngTo = 2}
                        End Sub)
        Assert.Equal({1002L}, dic.Keys)
        Assert.Equal(5D, CDec(dic(1002)("URIALL_KOSU")))
        dic = Fetch(Sub(frm)
                        SalesOfJune(frm)
                        ' 基本(8) set to 100 leaves 1001, 1003 and 1005. Assert.Equal compares
                        ' sequences in order, so the rows must also come in this order.
                        frm.gPara基本(8) = New Frm集計明細.udtPara基本 With {.blnWhereFlag = True, .lngFrom = 100, .lngTo = 100}
                    End Sub)
        Assert.Equal({1001L, 1003L, 1005L}, dic.Keys)
        dic = Fetch(Sub(frm)
                        SalesOfJune(frm)
                        ' Here 基本(6) gets only its where-flag and no range; the free set {20}
                        ' given through mblnBumonFree picks 1003, 1004 and 1006, with 1003
                        ' expected at 1500 in sales.
                        frm.gPara基本(6).blnWhereFlag = True
                        frm.mblnBumonFree = True
                        frm.mudtBUMON_SET = {20}
                    End Sub)
        Assert.Equal({1003L, 1004L, 1006L}, dic.Keys)
        Assert.Equal(1500D, CDec(dic(1003)("URIALL_URKEI")))
    End Sub

    <Fact>
    Public Sub Fetch_SumsStockMovementsWithTheSignOfTheirKind()
        Dim dic = Fetch(Sub(frm)
                            ' Movement kinds 1 and 7 count with intTotal41 = +1 and kind 11 with
                            ' -1, so 1001's TOT1_KOSU of 90 and TOT1_UKEI of 4500 are sums with
                            ' kind 11 subtracted; 基本(1) sets no date range here.
                            frm.gPara取得(41).blnGetFlag = True
                            For Each k In {1, 7, 11}
                                frm.gPara取得(k) = New Frm集計明細.udtPara取得 With {.blnGetFlag = True, .intTotal41 = If(k = 11, -1, 1)}
                            Next
                            frm.gPara明細(1).blnGetFlag = True
                            frm.gPara明細(3).blnGetFlag = True
                        End Sub)
        Assert.Equal(90D, CDec(dic(1001)("TOT1_KOSU")))
        Assert.Equal(4500D, CDec(dic(1001)("TOT1_UKEI")))
    End Sub

    <Fact>
    Public Sub PeriodStarts_FollowWeekStartClosingDayAndFiscalStart()
        ' The lambda reuses obj, so changing mint締日 later affects later calls. With mint週開始 = 1
        ' the expected week starts are Mondays: 2026-06-15 is itself a Monday, and Sunday
        ' 2026-02-15 goes back to 02-09. With mint期首 = 4 and no closing day, quarters begin in
        ' April, July, October and January, so February gives 20260101 for the quarter and
        ' 20250401 for the year.
        Dim obj As New cls日付管理 With {.mint週開始 = 1, .mint期首 = 4, .mint締日 = 0}
        Dim Starts As Func(Of Integer, Integer()) = Function(intDate)
                                                       obj.mintStartDate = intDate
                                                       obj.Fnc日付範囲取得()
                                                       obj.Fnc年月範囲取得()
                                                       Return {obj.mintStart週日付, obj.mintStart月日付, obj.mintStart４半日付, obj.mintStart年日付}
                                                   End Function
        Assert.Equal({20260615, 20260601, 20260401, 20260401}, Starts(20260615))
        Assert.Equal({20260209, 20260201, 20260101, 20250401}, Starts(20260215))
        ' With closing day 20, periods start on the 21st. June 15 falls in the month from 05-21
        ' and the quarter and year from 03-21, while June 25 starts a new month and quarter on
        ' 06-21 but stays in the year from 03-21.
        obj.mint締日 = 20
        Assert.Equal({20260615, 20260521, 20260321, 20260321}, Starts(20260615))
        Assert.Equal({20260622, 20260621, 20260621, 20260321}, Starts(20260625))
    End Sub

    ''' <summary>
    ''' Two runs. Stores 3 to 3 find no data and must show message 15. Then a second connection
    ''' locks syohn so that the fetch for stores 0 to 99999 stays open long enough for F3 to cancel
    ''' it. After that, no analysis display may appear and Fkey(9) stays False.
    ''' </summary>
    <Fact>
    Public Sub Run_ShowsMessage15ForNoData_AndStopsWhenAFetchIsCancelled()
        Dim drv As New ProgramDriver
        Dim cnnLock As New Npgsql.NpgsqlConnection(ConnectionString())
        drv.OnForm(Of Frmプリント範囲)(Sub(frm)
                                        frm.txt店舗From.Text = "3"
                                        frm.txt店舗To.Text = "3"
                                        ProgramDriver.Press(frm, Keys.F12)
                                    End Sub)
        drv.AnswerMessage("該当するデータがありません。")
        drv.OnForm(Of Frmプリント範囲)(Sub(frm)
                                        Assert.False(frm.Fkey(9))
                                        cnnLock.Open()
                                        ' The BEGIN is never committed, and ACCESS EXCLUSIVE
                                        ' conflicts with every other lock mode in PostgreSQL, so
                                        ' any query on syohn from the program's connection has to
                                        ' wait while this transaction is open.
                                        Using cmd As New Npgsql.NpgsqlCommand("BEGIN; LOCK TABLE syohn IN ACCESS EXCLUSIVE MODE", cnnLock)
                                            cmd.ExecuteNonQuery()
                                        End Using
                                        frm.txt店舗From.Text = "0"
                                        frm.txt店舗To.Text = "99999"
                                        ProgramDriver.Press(frm, Keys.F12)
                                    End Sub)
        drv.OnForm(Of Frm集計明細)(Sub(frm) ProgramDriver.Press(frm, Keys.F3))
        drv.WaitFor(Function() ProgramDriver.Shown(Of Frm集計明細)() Is Nothing)
        drv.OnForm(Of Frmプリント範囲)(Sub(frm)
                                        Assert.True(gFrm集計明細.gblnCancel)
                                        Assert.False(frm.Fkey(9))
                                        Assert.Null(ProgramDriver.Shown(Of FrmMT2501_分析表示)())
                                        ProgramDriver.Press(frm, Keys.F1)
                                    End Sub)
        ' cnnLock is opened inside a handler but disposed here, in Finally, whether RunProgram
        ' returns or throws.
        Try
            drv.RunProgram()
        Finally
            cnnLock.Dispose()
        End Try
    End Sub
End Class
