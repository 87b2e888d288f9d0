''' <summary>F12 実行 and F9 再分析 through the range form's keys, on tests/data.sql, and the merge of fetched rows.</summary>
Public Class RunTests
    ''' <summary>
    ''' Joins the Text of btn01 to btn16, found by name among the form's direct controls, into one
    ''' comma list; Format(i, "00") gives the two-digit names.
    ''' </summary>
    Private Shared Function Zones(ByVal frm As FrmMT2501_分析表示) As String
        Return String.Join(",", Enumerable.Range(1, 16).Select(Function(i) frm.Controls("btn" & Format(i, "00")).Text))
    End Function

    ''' <summary>
    ''' Checks the zones, closes the analysis form with F1 and waits until it is gone, so the next
    ''' step finds the range form alone.
    ''' </summary>
    Private Shared Sub ExpectZones(ByVal drv As ProgramDriver, ByVal strZones As String)
        drv.OnForm(Of FrmMT2501_分析表示)(Sub(frm)
                                         Assert.Equal(strZones, Zones(frm))
                                         ProgramDriver.Press(frm, Keys.F1)
                                     End Sub)
        drv.WaitFor(Function() ProgramDriver.Shown(Of FrmMT2501_分析表示)() Is Nothing)
    End Sub

    <Fact>
    Public Sub Run_RanksMonthlySalesIntoZones_AndADepartmentRangeNarrowsThem()
        Dim drv As New ProgramDriver
        drv.OnForm(Of Frmプリント範囲)(Sub(frm)
                                        ' F9 re-analysis stays off until a run has fetched rows,
                                        ' and is on after it.
                                        Assert.False(frm.Fkey(9))
                                        frm.txt日付From.Text = "2026/06/15"
                                        ProgramDriver.Press(frm, Keys.F12)
                                    End Sub)
        ' Quantity 40,25,15,10,6,4 of 100 and value 2000,5000,1500,1000,300,200 of 10000 at 70/90 %.
        ExpectZones(drv, "1,1,0,0,0,1,0,0,0,0,3,0,0,0,0,2")
        drv.OnForm(Of Frmプリント範囲)(Sub(frm)
                                        Assert.True(frm.Fkey(9))
                                        ' Limiting the department to 10 makes F12 fetch again, and
                                        ' the zone counts fall from 8 items in all to 4.
                                        frm.txt部門From.Text = "10"
                                        frm.txt部門To.Text = "10"
                                        ProgramDriver.Press(frm, Keys.F12)
                                    End Sub)
        ExpectZones(drv, "0,0,1,0,0,0,0,0,1,0,1,0,0,0,0,1")
        drv.OnForm(Of Frmプリント範囲)(Sub(frm) ProgramDriver.Press(frm, Keys.F1))
        drv.RunProgram()
    End Sub

    <Fact>
    Public Sub Reanalyse_ReranksWithNewPercentagesWithoutFetching()
        Dim drv As New ProgramDriver
        drv.OnForm(Of Frmプリント範囲)(Sub(frm)
                                        frm.txt日付From.Text = "2026/06/15"
                                        ProgramDriver.Press(frm, Keys.F12)
                                    End Sub)
        ExpectZones(drv, "1,1,0,0,0,1,0,0,0,0,3,0,0,0,0,2")
        drv.OnForm(Of Frmプリント範囲)(Sub(frm)
                                        ' The database changes after the fetch; F9 re-ranks the
                                        ' rows already held, so this extra 1000 must not reach the
                                        ' zones, and only the percentage change does.
                                        Exec("UPDATE urtzm SET kosu = kosu + 1000 WHERE syohn = 1006")
                                        frm.txt委託From.Text = "50"
                                        ProgramDriver.Press(frm, Keys.F9)
                                    End Sub)
        ' F9 first shows this notice, which must be answered before the analysis form appears.
        drv.AnswerMessage("再分析は、ランク設定・縦軸項目・横軸項目 の変更のみ対応します" & vbCrLf & vbCrLf & "他の項目を変更した場合は、実行にて処理をしてください。")
        ' Against the first run, zone 1 drops from 1 to 0, zone 2 stays at 1 and zone 6 rises from
        ' 1 to 2 as From goes from 70 to 50.
        ExpectZones(drv, "0,1,0,0,0,2,0,0,0,0,3,0,0,0,0,2")
        drv.OnForm(Of Frmプリント範囲)(Sub(frm) ProgramDriver.Press(frm, Keys.F1))
        Try
            drv.RunProgram()
        Finally
            ' Restored in Finally so the quantities of data.sql hold for the other tests even when
            ' the run fails.
            Exec("UPDATE urtzm SET kosu = kosu - 1000 WHERE syohn = 1006")
        End Try
    End Sub

    <Fact>
    Public Sub Merge_ZeroesTheMarginRateWhenLaterSalesTurnTheMarginNegative()
        ' The form is built but never shown or run; its private methods are called directly on the
        ' test thread.
        Dim frm As New mFrmMT2501
        Dim CallPrivate = Sub(strMethod As String, args As Object()) GetType(mFrmMT2501).GetMethod(strMethod, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, args)
        gdtbMain = New DataTable
        CallPrivate("subMainDataTable_Set", {})
        Dim dtb As New DataTable
        For Each strCol In {"GSYOHN", "SYOHN_KOSU", "SYOHN_DKEI", "SYOHN_UKEI", "URIALL_KOSU", "URIALL_DKEI", "URIALL_URKEI"}
            dtb.Columns.Add(strCol, GetType(Long))
        Next
        dtb.Columns.Add("SYOHN_NAME")
        ' A master row, then sales of 1000 at cost 700 (margin 300) and 500 at cost 900 (margin -100 in all).
        CallPrivate("subRowData_Syori", {0, dtb.Rows.Add(1001, 10, 50, 35, 0, 0, 0, "りんご")})
        CallPrivate("subRowData_Syori", {2, dtb.Rows.Add(1001, 0, 0, 0, 10, 700, 1000)})
        CallPrivate("subRowData_Syori", {2, dtb.Rows.Add(1001, 0, 0, 0, 5, 900, 500)})
        ' 300 from the first sale plus 500 - 900 = -400 from the second gives -100.
        Assert.Equal(-100D, CDec(gdtbMain.Rows(0)("A_KIN")))
        ' A negative margin leaves the rate at 0 rather than a negative share of sales.
        Assert.Equal(0D, CDec(gdtbMain.Rows(0)("A_RITU")))
    End Sub
End Class
