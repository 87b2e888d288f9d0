Imports System.IO

Public Class CommDBTests
    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own folder name, kept unique
    ''' by a GUID in "N" form; nothing here deletes the folder.
    ''' </summary>
    Private ReadOnly mstrDir As String = Path.Combine(Path.GetTempPath(), "mt2501-test-" & Guid.NewGuid.ToString("N"))

    ''' <summary>
    ''' Every test that needs a started object comes through here, so a pfc共通開始 that cannot start
    ''' from the program's start path fails the test at once.
    ''' </summary>
    Private Function fncCommDB() As clsCommDB
        Dim obj As New clsCommDB With {.mstrPATH = ProgramDriver.StartPath}
        Assert.True(obj.pfc共通開始(Nothing))
        Return obj
    End Function

    <Fact>
    Public Sub Start_FailsWithoutReadableSettings()
        ' One object must fail to start twice: first with an INI folder that has no 初期設定.xml, then
        ' with that file holding text that is not well-formed XML.
        Directory.CreateDirectory(mstrDir & "/INI")
        Dim obj As New clsCommDB With {.mstrPATH = mstrDir}
        Assert.False(obj.pfc共通開始(Nothing))
        File.WriteAllText(mstrDir & "/INI/初期設定.xml", "<broken")
        Assert.False(obj.pfc共通開始(Nothing))
    End Sub

    <Fact>
    Public Sub DBOpen_FailsWhenServerIsDown_AndMessagesComeFromTheDatabase()
        Dim obj As clsCommDB = fncCommDB()
        ' Port 1 on the loopback address, with a 3-second timeout, points at a server that cannot
        ' be reached, so pfcDBOpen must return False; a fresh object from fncCommDB brings back
        ' the real settings for the open that succeeds.
        obj.Xml初期設定.Xmlオラクル = "Host=127.0.0.1;Port=1;Username=mt2501;Database=mt2501;Timeout=3"
        Assert.False(obj.pfcDBOpen())
        obj = fncCommDB()
        Assert.True(obj.pfcDBOpen())
        ' Messages come from the database: number 15 fills mstrMsg_1, while number 1 is expected
        ' to be absent.
        Assert.True(obj.FncGET_MSG(15, 15))
        Assert.Equal("該当するデータがありません。", obj.mstrMsg_1)
        Assert.False(obj.FncGET_MSG(1, 1))
    End Sub

    <Fact>
    Public Sub CSVDialog_GivesChosenCancelledAndMissingFolder()
        Directory.CreateDirectory(mstrDir)
        Dim obj As clsCommDB = fncCommDB()
        obj.mstrCSV_Write_Title = "テスト書出し"
        obj.mstrCSV_Write_Path = mstrDir
        obj.mstrCSV_Write_Name = "a.csv"
        obj.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        obj.mstrCSV_Write_Filter_Chk = ".CSV"
        Dim intStatus As New List(Of Integer)
        Dim drv As New ProgramDriver
        ' The three answers go to the three dialog runs in order: a name without an extension, a
        ' cancel and a file in a folder that does not exist, with expected statuses 0, 1 and 2.
        drv.AnswerFileDialog("テスト書出し", mstrDir & "/out")
        drv.AnswerFileDialog("テスト書出し", Nothing)
        drv.AnswerFileDialog("テスト書出し", mstrDir & "/none/b.csv")
        drv.RunThread(Sub()
                          For ii As Integer = 1 To 3
                              obj.pfcCSV_Write_Main()
                              intStatus.Add(obj.mintCSV_Write_Status)
                              ' The chosen "out" gains ".csv", compared without case because the
                              ' filter check is ".CSV".
                              If ii = 1 Then Assert.Equal(mstrDir & "/out.csv", obj.mstrCSV_Write_File_Name, ignoreCase:=True)
                          Next
                      End Sub)
        Assert.Equal({0, 1, 2}, intStatus)
        Assert.Equal(mstrDir, obj.mstrCSV_Write_Path)
    End Sub

    <Fact>
    Public Sub CSVWrite_StartsNewFileThenAppendsLinesInShiftJIS()
        Directory.CreateDirectory(mstrDir)
        Dim obj As New clsCommDB With {.mstrCSV_Write_File_Name = mstrDir & "/w.csv"}
        File.WriteAllText(obj.mstrCSV_Write_File_Name, "old")
        ' False replaces the old content with the text exactly as given; True appends the text
        ' plus Environment.NewLine; both are written as Shift_JIS bytes, and a missing folder
        ' gives False.
        Assert.True(obj.pfcCSV_Write_Item("MT2501", False, "見出し" & vbCrLf))
        Assert.True(obj.pfcCSV_Write_Item("MT2501", True, "商品,1"))
        Assert.Equal(Text.Encoding.GetEncoding("Shift_JIS").GetBytes("見出し" & vbCrLf & "商品,1" & Environment.NewLine), File.ReadAllBytes(obj.mstrCSV_Write_File_Name))
        obj.mstrCSV_Write_File_Name = mstrDir & "/none/w.csv"
        Assert.False(obj.pfcCSV_Write_Item("MT2501", True, "x"))
    End Sub
End Class
