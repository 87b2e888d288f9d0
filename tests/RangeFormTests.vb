Imports System.IO

''' <summary>The range form as mFrmMT2501 starts it: layout, checks, operator, settings, selection lists.</summary>
Public Class RangeFormTests
    ''' <summary>
    ''' The definition and settings files are read and rewritten in Shift_JIS, so the Japanese tags
    ''' and titles compared below match what the program reads on its next start.
    ''' </summary>
    Private ReadOnly sjis As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' A run writes this file when it is absent; tests that change it delete it afterwards, so the
    ''' next run lays out the default definition again.
    ''' </summary>
    Private ReadOnly mstrDefinition As String = ProgramDriver.StartPath & "/INI/MT2501_単品ABC分析.xml"

    <Fact>
    Public Sub Start_LaysOutTheDefaultDefinition()
        Dim drv As New ProgramDriver
        drv.OnForm(Of Frmプリント範囲)(Sub(frm)
                                        Assert.True(frm.txt大分類From.Visible And frm.txt大分類To.Visible)
                                        Assert.Equal(215, frm.txt大分類From.Top)
                                        Assert.Equal({"0", "9999"}, {frm.txt大分類From.Text, frm.txt大分類To.Text})
                                        Assert.False(frm.txt仕入先From.Visible)
                                        ' txt委託From and txt委託To hold the two cumulative
                                        ' percentages of the ranking; RunTests' zone counts assume
                                        ' these defaults of 70 and 90, and its F9 test lowers From
                                        ' to 50.
                                        Assert.Equal({"70", "90"}, {frm.txt委託From.Text, frm.txt委託To.Text})
                                        Assert.Contains(ProgramDriver.AllControls(frm).OfType(Of Label), Function(l) l.Visible And l.Text.Contains("累積構成比(Ａランク)"))
                                        ' gintSTART_Date is an Integer in yyyyMMdd form, so
                                        ' 20260615 is parsed and shown as 2026/06/15, the text the
                                        ' date box starts with.
                                        Assert.Equal(Date.ParseExact(CStr(gintSTART_Date), "yyyyMMdd", Nothing).ToString("yyyy/MM/dd"), frm.txt日付From.Text)
                                        Assert.True(frm.rbn1_1.Checked And frm.rbn2_3.Checked And frm.rbn3_2.Checked)
                                        Assert.Equal("月　次", frm.rbn2_3.Text)
                                        ' Each script here ends with F1 on the range form, after
                                        ' which the program's thread ends and RunProgram returns;
                                        ' a script that leaves the program running fails on the
                                        ' timeout instead.
                                        ProgramDriver.Press(frm, Keys.F1)
                                    End Sub)
        drv.RunProgram()
    End Sub

    <Fact>
    Public Sub WrongEntries_AreReportedAndBlockTheRun()
        Dim drv As New ProgramDriver
        drv.OnForm(Of Frmプリント範囲)(Sub(frm)
                                        ' Checks run when a box loses focus, so the helper calls
                                        ' OnLeave after setting the text; each Enter below is
                                        ' followed by the message or flag that check leaves.
                                        Dim Enter As Action(Of TextBox, String) = Sub(txt, str)
                                                                                      txt.Text = str
                                                                                      ProgramDriver.Raise(txt, "OnLeave")
                                                                                  End Sub
                                        Enter(frm.txt大分類From, "ab")
                                        Assert.Equal("大分類は数字で入力してください。", frm.CntFP.mcntFPstrMsg)
                                        ProgramDriver.Press(frm, Keys.F12)
                                        Assert.Equal("入力に誤りがあります。訂正してから実行してください。", frm.CntFP.mcntFPstrMsg)
                                        ' gdtbMain is new and empty in every RunProgram, so zero
                                        ' rows shows that F12 was refused before anything was
                                        ' fetched.
                                        Assert.Equal(0, gdtbMain.Rows.Count)
                                        ' A valid entry in the same box clears mblnERR_On again.
                                        Enter(frm.txt大分類From, "5")
                                        Assert.False(frm.mblnERR_On)
                                        ' From 5 to 3 is rejected because From exceeds To; 9999
                                        ' next restores a valid range.
                                        Enter(frm.txt大分類To, "3")
                                        Assert.Equal("大分類の範囲が正しくありません。", frm.CntFP.mcntFPstrMsg)
                                        Enter(frm.txt大分類To, "9999")
                                        ' February 2026 has 28 days, so the 30th fails the date
                                        ' check and sets mblnERR_On.
                                        Enter(frm.txt日付From, "2026/02/30")
                                        Assert.True(frm.mblnERR_On)
                                        Assert.Equal("対象日付の日付が正しくありません。", frm.CntFP.mcntFPstrMsg)
                                        Enter(frm.txt日付From, "20260215")
                                        Assert.Equal("2026/02/15", frm.txt日付From.Text)
                                        Assert.False(frm.mblnERR_On)
                                        ProgramDriver.Press(frm, Keys.F1)
                                    End Sub)
        drv.RunProgram()
    End Sub

    <Fact>
    Public Sub Operator_IsAskedAndWrittenToTheSettingsAtTheEnd()
        Dim strSettings As String = ProgramDriver.StartPath & "/INI/初期設定.xml"
        ' The program rewrites the settings file, so its exact bytes are kept here and written
        ' back in Finally, even when the run fails.
        Dim bytSettings() As Byte = File.ReadAllBytes(strSettings)
        Try
            Dim drv As New ProgramDriver
            drv.OnForm(Of Frmプリント範囲)(Sub(frm) ProgramDriver.Press(frm, Keys.F1 Or Keys.Shift))
            drv.OnTitled("担当者", Sub(frm)
                                    ' The first TextBox takes the operator code; 123 is stored
                                    ' padded to five digits, 00123.
                                    ProgramDriver.AllControls(frm).OfType(Of TextBox).First.Text = "123"
                                    ProgramDriver.AllControls(frm).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "OK").PerformClick()
                                End Sub)
            ' The range form stays shown under the dialog, so without this wait the next OnForm
            ' could act on it while the dialog is still open.
            drv.WaitFor(Function() ProgramDriver.Titled("担当者") Is Nothing)
            drv.OnForm(Of Frmプリント範囲)(Sub(frm)
                                            ' mcntHP_NAME(8) holds the operator code; StartTests
                                            ' expects 00001 there before any change.
                                            Assert.Equal("00123", frm.CntHP.mcntHP_NAME(8))
                                            ProgramDriver.Press(frm, Keys.F1)
                                        End Sub)
            drv.RunProgram()
            ' Read only after RunProgram returns, as the operator is written to the settings file
            ' when the program ends.
            Assert.Contains("<Xml担当者>00123</Xml担当者>", File.ReadAllText(strSettings, sjis))
        Finally
            File.WriteAllBytes(strSettings, bytSettings)
        End Try
    End Sub

    <Fact>
    Public Sub Settings_SavesThePrinterInTheDefinition()
        Dim drv As New ProgramDriver
        drv.OnForm(Of Frmプリント範囲)(Sub(frm) ProgramDriver.Press(frm, Keys.F5 Or Keys.Shift))
        drv.OnForm(Of FrmMT2501_設定)(Sub(frm)
                                        Dim cmb As ComboBox = ProgramDriver.AllControls(frm).OfType(Of ComboBox).First
                                        cmb.SelectedItem = "PDF"
                                        ProgramDriver.AllControls(frm).OfType(Of Button).First(Function(b) b.Text = "保存").PerformClick()
                                    End Sub)
        drv.WaitFor(Function() ProgramDriver.Shown(Of FrmMT2501_設定)() Is Nothing)
        drv.OnForm(Of Frmプリント範囲)(Sub(frm)
                                        Assert.Equal("PDF", gstrPrinterNm)
                                        ' The chosen printer lands both in gstrPrinterNm and in
                                        ' mcntHP_NAME(11).
                                        Assert.Equal("PDF", frm.CntHP.mcntHP_NAME(11))
                                        ProgramDriver.Press(frm, Keys.F1)
                                    End Sub)
        Try
            drv.RunProgram()
            ' The printer is kept in the definition file, not the settings file; deleting it in
            ' Finally returns later runs to the default definition.
            Assert.Contains("<Xmlプリンター>PDF</Xmlプリンター>", File.ReadAllText(mstrDefinition, sjis))
        Finally
            File.Delete(mstrDefinition)
        End Try
    End Sub

    <Fact>
    Public Sub FreeDepartmentList_OpensOnFocusAndItsTicksFilterTheRun()
        Dim drv As New ProgramDriver
        ' A first run that only starts and ends writes the definition file, which is then edited
        ' for the second run.
        drv.OnForm(Of Frmプリント範囲)(Sub(frm) ProgramDriver.Press(frm, Keys.F1))
        drv.RunProgram()
        ' Replace must match the 部門 line exactly, full-width space included; if nothing matches,
        ' the file stays as it was and the Visible check below fails.
        File.WriteAllText(mstrDefinition, File.ReadAllText(mstrDefinition, sjis).Replace("部門*:      　 ,0001,", "部門*:      　 ,0010,"), sjis)
        drv = New ProgramDriver
        drv.OnForm(Of Frmプリント範囲)(Sub(frm)
                                        Assert.False(frm.txt部門From.Visible)
                                        frm.txt日付From.Text = "2026/06/15"
                                        Dim btn As Button = ProgramDriver.AllControls(frm).OfType(Of Button).First(Function(b) b.Visible And b.Text = "自由選択")
                                        ' Focus arriving on the button opens Frm部門選択; calling
                                        ' OnEnter has the same effect without moving focus.
                                        ProgramDriver.Raise(btn, "OnEnter")
                                    End Sub)
        drv.OnForm(Of Frm部門選択)(Sub(frm)
                                   Dim clb As CheckedListBox = ProgramDriver.AllControls(frm).OfType(Of CheckedListBox).First
                                   ' The list holds the two departments of the test data, 10 and
                                   ' 20, in that order.
                                   Assert.Equal(2, clb.Items.Count)
                                   clb.SetItemChecked(0, True)
                                   frm.DialogResult = DialogResult.OK
                               End Sub)
        drv.WaitFor(Function() ProgramDriver.Shown(Of Frm部門選択)() Is Nothing)
        drv.OnForm(Of Frmプリント範囲)(Sub(frm)
                                        ' mudtBUMON_SET keeps every department with its tick, not
                                        ' only the ticked ones: codes 10 and 20 with only 10
                                        ' ticked, so F12 runs on department 10 alone.
                                        Assert.Equal(2, frm.gFrm部門選択.mintBumon_Max)
                                        Assert.Equal({10, 20}, frm.gFrm部門選択.mudtBUMON_SET.Select(Function(s) s.intCd))
                                        Assert.Equal({True, False}, frm.gFrm部門選択.mudtBUMON_SET.Select(Function(s) s.blnBSEL))
                                        ProgramDriver.Press(frm, Keys.F12)
                                    End Sub)
        ' Department 10 alone: the zones of the department range in RunTests.
        drv.OnForm(Of FrmMT2501_分析表示)(Sub(frm)
                                         ' gintZone_Count is read from index 1, so its 16 counts
                                         ' line up with btn01 to btn16 that RunTests reads.
                                         Assert.Equal({0, 0, 1, 0, 0, 0, 0, 0, 1, 0, 1, 0, 0, 0, 0, 1}, gintZone_Count.Skip(1))
                                         ProgramDriver.Press(frm, Keys.F1)
                                     End Sub)
        drv.WaitFor(Function() ProgramDriver.Shown(Of FrmMT2501_分析表示)() Is Nothing)
        drv.OnForm(Of Frmプリント範囲)(Sub(frm) ProgramDriver.Press(frm, Keys.F1))
        Try
            drv.RunProgram()
        Finally
            File.Delete(mstrDefinition)
        End Try
    End Sub
End Class
