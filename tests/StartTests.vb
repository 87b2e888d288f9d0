Imports System.IO

Public Class StartTests
    Private ReadOnly mstrDefinition As String = ProgramDriver.StartPath & "/INI/MT2501_単品ABC分析.xml"

    <Fact>
    Public Sub Start_ReadsSettingsDatabaseAndWritesDefinition()
        ' Without the file the run lays out the default definition and writes it, which the last
        ' assert reads.
        File.Delete(mstrDefinition)
        ' Values the program reads at start; Finally puts back 0, 4 and 0, which the other tests
        ' run with.
        Exec("UPDATE snamemf SET value1 = 1 WHERE main = 999; UPDATE systm SET hajime = 3, sime = 20")
        Try
            Dim drv As New ProgramDriver
            drv.OnForm(Of Frmプリント範囲)(Sub(frm)
                                            ' The start date is compared with the database
                                            ' server's date, not the test machine's clock.
                                            Assert.Equal(CInt(Scalar("SELECT to_char(now(), 'YYYYMMDD')::int")), gintSTART_Date)
                                            ' value1 = 1 in the snamemf row with main 999 shows in
                                            ' both gintSyohnTenpoLock and gint画像作成; hajime 3 and
                                            ' sime 20 give gint期首 and gint締日.
                                            Assert.Equal(1, gintSyohnTenpoLock)
                                            Assert.Equal(1, gint画像作成)
                                            Assert.Equal(3, gint期首)
                                            Assert.Equal(20, gint締日)
                                            Assert.Equal("MT2501単品ＡＢＣＺ分析", frm.Text)
                                            Assert.Equal("00001", frm.CntHP.mcntHP_NAME(8))
                                            ProgramDriver.Press(frm, Keys.F1)
                                        End Sub)
            drv.RunProgram()
        Finally
            Exec("UPDATE snamemf SET value1 = 0 WHERE main = 999; UPDATE systm SET hajime = 4, sime = 0")
        End Try
        Assert.Contains("単 品 ＡＢＣＺ 分  析", File.ReadAllText(mstrDefinition, Text.Encoding.GetEncoding("Shift_JIS")))
    End Sub

    <Fact>
    Public Sub Start_ReadsBackThePresentDefinition()
        Dim drv As New ProgramDriver
        drv.OnForm(Of Frmプリント範囲)(Sub(frm) ProgramDriver.Press(frm, Keys.F1))
        drv.RunProgram()
        Dim sjis As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")
        ' The edited title is read back into mcntHP_NAME(0) on the next start, showing the file is
        ' read rather than rebuilt.
        File.WriteAllText(mstrDefinition, File.ReadAllText(mstrDefinition, sjis).Replace("単 品 ＡＢＣＺ 分  析", "単品テスト分析"), sjis)
        Try
            drv = New ProgramDriver
            drv.OnForm(Of Frmプリント範囲)(Sub(frm)
                                            Assert.Equal("単品テスト分析", frm.CntHP.mcntHP_NAME(0))
                                            ProgramDriver.Press(frm, Keys.F1)
                                        End Sub)
            drv.RunProgram()
        Finally
            File.Delete(mstrDefinition)
        End Try
    End Sub
End Class
