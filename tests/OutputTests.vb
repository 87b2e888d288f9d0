Imports System.IO

''' <summary>The analysis display's outputs after F12 on tests/data.sql, with zones 1 and 6 chosen.</summary>
Public Class OutputTests
    ''' <summary>
    ''' A new folder name for each test instance, made unique by a GUID.
    ''' </summary>
    Private ReadOnly mstrDir As String = Path.Combine(Path.GetTempPath(), "mt2501-out-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly sjis As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")

    ''' <summary>Starts the program, runs June 2026, and on the display ticks zones 1 and 6 (unless none) and presses a key.</summary>
    Private Function fncDriver(ByVal key As Keys, Optional ByVal blnTick As Boolean = True) As ProgramDriver
        ' The driver's steps: enter 2026/06/15 and press F12 on the range form, then on the
        ' display click btn01 and btn06 unless blnTick is False, and press the given key. Callers
        ' add their own steps before EndProgram.
        Directory.CreateDirectory(mstrDir)
        Dim drv As New ProgramDriver
        drv.OnForm(Of Frmプリント範囲)(Sub(frm)
                                        frm.txt日付From.Text = "2026/06/15"
                                        ProgramDriver.Press(frm, Keys.F12)
                                    End Sub)
        drv.OnForm(Of FrmMT2501_分析表示)(Sub(frm)
                                         If blnTick Then
                                             frm.btn01.PerformClick()
                                             frm.btn06.PerformClick()
                                         End If
                                         ProgramDriver.Press(frm, key)
                                     End Sub)
        Return drv
    End Function

    Private Shared Sub EndProgram(ByVal drv As ProgramDriver)
        ' Waits until neither the print form nor a message is showing, then closes the display and
        ' the range form with F1, in that order, before RunProgram.
        drv.WaitFor(Function() ProgramDriver.Shown(Of mFrmRptPrint)() Is Nothing And ProgramDriver.MessageForm() Is Nothing)
        drv.OnForm(Of FrmMT2501_分析表示)(Sub(frm) ProgramDriver.Press(frm, Keys.F1))
        drv.WaitFor(Function() ProgramDriver.Shown(Of FrmMT2501_分析表示)() Is Nothing)
        drv.OnForm(Of Frmプリント範囲)(Sub(frm) ProgramDriver.Press(frm, Keys.F1))
        drv.RunProgram()
    End Sub

    Private Shared Function PdfText(ByVal strFile As String) As String
        ' Runs pdftotext with -layout and "-" so the text goes to standard output. The output is
        ' read to its end before WaitForExit, so a full pipe cannot block the child. The tool must
        ' be found on the path.
        Dim psi As New ProcessStartInfo("pdftotext", "-layout """ & strFile & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(psi)
            Dim str As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return str
        End Using
    End Function

    <Fact>
    Public Sub Preview_SaysNothingIsChosen_ThenShowsTheChosenZonesRowsShaded()
        ' Pressing F5 with nothing ticked must give the "nothing chosen" message. After ticking
        ' zones 1 and 6, F5 must open a preview that shows exactly one PictureBox.
        Dim drv As ProgramDriver = fncDriver(Keys.F5, False)
        drv.AnswerMessage("対象が選択されていません。")
        drv.OnForm(Of FrmMT2501_分析表示)(Sub(frm)
                                         frm.btn01.PerformClick()
                                         frm.btn06.PerformClick()
                                         ProgramDriver.Press(frm, Keys.F5)
                                     End Sub)
        drv.OnForm(Of mFrmRptPrint)(Sub(frm)
                                        Assert.Single(frm.Viewer.Controls.OfType(Of PictureBox))
                                        frm.Close()
                                    End Sub)
        drv.OnForm(Of FrmMT2501_分析表示)(Sub(frm)
                                         ' The report is then built and run directly, and the text
                                         ' items ("T") of its one page are joined with "|".
                                         ' Expected: the title, the period label, the column
                                         ' heads, みかん (1002) ranked A/a and ぶどう (1003) ranked B/b,
                                         ' no りんご, and two "R" items, one for each chosen row.
                                         Dim rpt As New RptMT2501_Out
                                         rpt.Run()
                                         Dim page = rpt.Document.Pages.Single
                                         Dim strText As String = String.Join("|", page.Where(Function(i) i.Kind = "T").Select(Function(i) rpt.Document.ItemText(i, 0)))
                                         Assert.Contains("単 品 ＡＢＣＺ 分  析", strText)
                                         Assert.Matches("期間指定 +月　次", strText)
                                         Assert.Contains("|売上数|売上額|", strText)
                                         Assert.Contains("|A|a|1002|みかん|1|", strText)
                                         Assert.Contains("|B|b|1003|ぶどう|6", strText)
                                         Assert.DoesNotContain("りんご", strText)
                                         Assert.Equal(2, page.Where(Function(i) i.Kind = "R").Count)
                                     End Sub)
        EndProgram(drv)
    End Sub

    <Fact>
    Public Sub Pdf_WritesTheChosenRows()
        Dim drv As ProgramDriver = fncDriver(Keys.F7)
        ' F7's save dialog is answered with out.PDF, and the extracted text must hold the two
        ' chosen products but not りんご.
        drv.AnswerFileDialog("単品ＡＢＣＺ分析ＰＤＦ書出し", mstrDir & "/out.PDF")
        EndProgram(drv)
        Dim strText As String = PdfText(mstrDir & "/out.PDF")
        Assert.Contains("みかん", strText)
        Assert.Contains("ぶどう", strText)
        Assert.DoesNotContain("りんご", strText)
    End Sub

    <Fact>
    Public Sub Print_ReachesThePrinter_EveryPageWhole()
        ' 60 more products, each selling 100 for 10,000 at cost 5,000, fill zones 1 and 6 past one page.
        Exec("INSERT INTO syohn (kaisya, tenpo, cd, nm, ukin) SELECT 1, 1, 3000 + g, '追加' || g, 100 FROM generate_series(1, 60) g;" &
             "INSERT INTO urtzm (kaisya, tenpo, hiduke, syohn, kosu, dkei, urkei) SELECT 1, 1, 20260610, 3000 + g, 100, 5000, 10000 FROM generate_series(1, 60) g")
        ' The inserts add products 3001 to 3060 in June. Finally deletes everything above 3000
        ' whether or not the test passes.
        Try
            ' The print is expected to show up as one new file in $HOME/PDF, found by comparing
            ' that folder's files with those there before the run.
            Dim strPdfDir As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
            Dim lstOld As String() = If(Directory.Exists(strPdfDir), Directory.GetFiles(strPdfDir), {})
            Dim drv As ProgramDriver = fncDriver(Keys.F6)
            drv.OnForm(Of FrmMT2501_分析表示)(Sub(frm) Assert.Equal("印刷が終了しました。", frm.CntFP1.mcntFPstrMsg))
            EndProgram(drv)
            ' Polls every 500 ms for up to 30 seconds, then waits one more second before reading
            ' the file. Single throws if no new file or more than one new file appeared.
            Dim dtmEnd As Date = Now.AddSeconds(30)
            Dim strNew As String() = {}
            Do While strNew.Length = 0 And Now < dtmEnd
                Threading.Thread.Sleep(500)
                strNew = If(Directory.Exists(strPdfDir), Directory.GetFiles(strPdfDir).Except(lstOld).ToArray, {})
            Loop
            Threading.Thread.Sleep(1000)
            ' pdftotext separates pages with form feeds; blank pieces, such as the one after the
            ' last form feed, are dropped, and more than one page must remain.
            Dim strPages As String() = PdfText(strNew.Single).Split(ControlChars.FormFeed).Where(Function(p) p.Trim <> "").ToArray
            Assert.True(strPages.Length > 1)
            ' Every landscape page reaches the paper whole: the last column and a row's right-hand values.
            For Each strPage As String In strPages
                Assert.Contains("在庫金額", strPage)
                ' Each added product sold 10,000 at a cost of 5,000, so its margin is (10,000 -
                ' 5,000) / 10,000 = 50.00% and its gross profit is 5,000. That value and the last
                ' column head on every page show that the right-hand edge was printed.
                Assert.Matches(" 50\.00% +5,000 ", strPage)
            Next
        Finally
            Exec("DELETE FROM urtzm WHERE syohn > 3000; DELETE FROM syohn WHERE cd > 3000")
        End Try
    End Sub

    <Fact>
    Public Sub Csv_WritesHeaderTitleAndChosenRows_AndCancelShowsMessage21()
        ' The first F8 writes out.CSV; the second is cancelled, which changes only the message and
        ' leaves the first file in place. The rows follow from the data: みかん sells 25 × 200 = 5000
        ' with profit 1700, 1700 / 5000 = 34.00%; ぶどう sells 15 × 100 = 1500 with profit 500,
        ' giving 33.33%. Each line ends with a comma.
        Dim drv As ProgramDriver = fncDriver(Keys.F8)
        drv.AnswerFileDialog("単品ＡＢＣＺ分析ＣＳＶ書出し", mstrDir & "/out.CSV")
        drv.OnForm(Of FrmMT2501_分析表示)(Sub(frm)
                                         Assert.Equal("ＣＳＶ書出しが終了しました。", frm.CntFP1.mcntFPstrMsg)
                                         ProgramDriver.Press(frm, Keys.F8)
                                     End Sub)
        drv.AnswerFileDialog("単品ＡＢＣＺ分析ＣＳＶ書出し", Nothing)
        drv.OnForm(Of FrmMT2501_分析表示)(Sub(frm) Assert.Equal("ＣＳＶ書出しを取り消しました。", frm.CntFP1.mcntFPstrMsg))
        EndProgram(drv)
        Assert.Equal({"単品ＡＢＣＺ分析(MT2501)",
                      "縦ランク(売上数),横ランク(売上額),商品ｺｰﾄﾞ,商品名称,売単価,仕入数量,仕入金額,売上数量,売上金額,粗利益率,粗利益額,在庫数量,在庫金額,",
                      "A,a,1002,みかん,200,0,0,25,5000,34.00,1700,0,0,",
                      "B,b,1003,ぶどう,100,0,0,15,1500,33.33,500,0,0,"}, File.ReadAllLines(mstrDir & "/out.CSV", sjis))
    End Sub

    <Fact>
    Public Sub Image_HandsEveryRankedProductToTheImageTool()
        ' Sets value1 of the settings row main 999 / sub 901 to 1 for this test; Finally sets it
        ' back to 0.
        Exec("UPDATE snamemf SET value1 = 1 WHERE main = 999 AND sub = 901")
        Try
            Dim drv As ProgramDriver = fncDriver(Keys.F4, False)
            drv.OnForm(Of Frm画像demo.mFrm画像Demo)(Sub(frm)
                                                    Assert.Equal(6, frm.intSYOHN_Max)
                                                    ' lngSYOHN is read from index 1, so Skip(1) drops
                                                    ' slot 0. All six ranked products must be passed in
                                                    ' this order, even with no zone ticked.
                                                    Assert.Equal({1002L, 1001L, 1003L, 1004L, 1005L, 1006L}, frm.lngSYOHN.Skip(1))
                                                    Assert.Equal(6, frm.lstSYOHN.Items.Count)
                                                    frm.Close()
                                                End Sub)
            drv.WaitFor(Function() ProgramDriver.Shown(Of Frm画像demo.mFrm画像Demo)() Is Nothing)
            EndProgram(drv)
        Finally
            Exec("UPDATE snamemf SET value1 = 0 WHERE main = 999 AND sub = 901")
        End Try
    End Sub

    <Fact>
    Public Sub ScreenPrint_WithNoScreenImage_ClosesThePrintFormAndReturnsToTheDisplay()
        ' F12 with nothing ticked must set gintPrintType to 4, leave no print form open and report
        ' that the screen print has ended.
        Dim drv As ProgramDriver = fncDriver(Keys.F12, False)
        drv.OnForm(Of FrmMT2501_分析表示)(Sub(frm)
                                         Assert.Equal(4, gintPrintType)
                                         Assert.Null(ProgramDriver.Shown(Of mFrmRptPrint)())
                                         Assert.Equal("画面プリント終了しました。", frm.CntFP1.mcntFPstrMsg)
                                     End Sub)
        EndProgram(drv)
    End Sub
End Class
