Imports Npgsql

''' <summary>
''' The aggregation form: each ShowDialog runs one fetch from the parameters set since subPara_new,
''' summed by product into gudtOutTable_1, and closes. Its 中止 key (F3) stops the fetch and sets
''' gblnCancel.
''' </summary>
Public Class Frm集計明細
    Inherits Form

    Public Structure udtParaヒント
        Public strHinto As String
    End Structure
    Public Structure udtPara基本
        Public blnWhereFlag As Boolean
        Public lngFrom As Long
        Public lngTo As Long
        Public intGroup As Integer
    End Structure
    Public Structure udtPara取得
        Public blnGetFlag As Boolean
        Public intTotal41 As Integer
    End Structure
    Public Structure udtPara明細
        Public blnGetFlag As Boolean
    End Structure

    Public gcnnMate As NpgsqlConnection
    Public gintDataTableNo As Integer
    Public gintBaraType As Integer
    Public gintTanaDate As Integer
    Public gParaヒント(10) As udtParaヒント
    Public gPara基本(30) As udtPara基本
    Public gPara取得(99) As udtPara取得
    Public gPara明細(20) As udtPara明細
    Public gstrHINBANFrom As String
    Public gstrHINBANTo As String
    Public mudtTENPO_SET() As Integer, mintTENPO_Free_MAX As Integer, mblnTenpoFree As Boolean
    Public mudtBUMON_SET() As Integer, mintBUMON_Free_MAX As Integer, mblnBumonFree As Boolean
    Public mudtSIIRE_SET() As Integer, mintSIIRE_Free_MAX As Integer, mblnSiireFree As Boolean
    Public mudtMAKER_SET() As Integer, mintMAKER_Free_MAX As Integer, mblnMakerFree As Boolean
    Public mudtKISETU_SET() As Integer, mintKISETU_Free_MAX As Integer, mblnKisetuFree As Boolean
    Public gblnCancel As Boolean
    Public gudtOutTable_1 As New DataTable

    Private ReadOnly CntFP As New cntFkeyPanel86.cntFkeyPanel86 With {.Name = "CntFP", .Location = New Point(0, 40)}
    Private mcmd As NpgsqlCommand
    Private mtskFetch As Task(Of DataTable)
    Private WithEvents mtmrWait As New Timer With {.Interval = 50}
    Private mintWait As Integer

    ''' <summary>Filter slots on the table's own columns, and on the product master's.</summary>
    Private Shared ReadOnly mstrCol As New Dictionary(Of Integer, String) From {
        {1, "hiduke"}, {3, "tenpo"}, {10, "syohn"}, {11, "tanto"}, {12, "tokui"}, {15, "report"}, {20, "regi"}}
    Private Shared ReadOnly mstrSyohnCol As New Dictionary(Of Integer, String) From {
        {4, "dbnri"}, {5, "bunri"}, {6, "bumon"}, {7, "siire"}, {8, "maker"}, {9, "class"}, {27, "color"}, {28, "size"}, {29, "kisetu"}}

    Public Sub New()
        Me.Text = "集計中"
        Me.ClientSize = New Size(799, 139)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.KeyPreview = True
        Me.Controls.Add(New Label With {.Text = "データを集計しています。", .Location = New Point(10, 12), .AutoSize = True})
        Me.Controls.Add(CntFP)
        CntFP.mcntFPintF_FUNC(3) = True
        CntFP.mcntFPstrL_NAME(3) = "F3"
        CntFP.mcntFPstrB_NAME(3) = "中止"
        CntFP.mcntFPcolBColor(3) = Color.LightPink
        CntFP.mcntFPcolFColor(3) = Color.Red
        CntFP.cntsubFP_Disp(1)
        AddHandler CntFP.cntFkey_Down, AddressOf subFkey_Down
        subPara_new()
    End Sub

    ''' <summary>Clears every parameter and free set.</summary>
    Public Sub subPara_new()
        ReDim gParaヒント(10), gPara基本(30), gPara取得(99), gPara明細(20)
        gstrHINBANFrom = "" : gstrHINBANTo = ""
        ReDim mudtTENPO_SET(-1), mudtBUMON_SET(-1), mudtSIIRE_SET(-1), mudtMAKER_SET(-1), mudtKISETU_SET(-1)
        mintTENPO_Free_MAX = 0 : mintBUMON_Free_MAX = 0 : mintSIIRE_Free_MAX = 0 : mintMAKER_Free_MAX = 0 : mintKISETU_Free_MAX = 0
        mblnTenpoFree = False : mblnBumonFree = False : mblnSiireFree = False : mblnMakerFree = False : mblnKisetuFree = False
    End Sub

    ''' <summary>
    ''' The fetch's SQL: 70 the product master, 53 purchases, 51 sales, 41 stock movements signed by
    ''' kind; the value columns picked by gPara明細, grouped by product into GSYOHN.
    ''' </summary>
    Public Function fncSQL_Make(ByVal cmd As NpgsqlCommand) As String
        Dim strTable As String, strPrefix As String, strHint As String = ""
        Dim strVal() As String
        Dim strSign As String = "1"
        If gPara取得(70).blnGetFlag Then
            strTable = "syohn" : strPrefix = "SYOHN_"
            strVal = {"MAX(t.bumon)", "MAX(t.ukin)", "MAX(t.ukins)", "0", "MAX(t.nm)"}
        Else
            If gPara取得(53).blnGetFlag Then
                strTable = "sitzm" : strPrefix = "SIRALL_" : strHint = gParaヒント(6).strHinto
            ElseIf gPara取得(51).blnGetFlag Then
                strTable = "urtzm" : strPrefix = "URIALL_" : strHint = gParaヒント(4).strHinto
            Else
                strTable = "idotz" : strPrefix = "TOT1_" : strHint = gParaヒント(8).strHinto
                strSign = "CASE t.kubun"
                For ii As Integer = 1 To 40
                    If gPara取得(ii).blnGetFlag Then
                        strSign &= " WHEN " & ii & " THEN @sign" & ii
                        cmd.Parameters.AddWithValue("sign" & ii, gPara取得(ii).intTotal41)
                    End If
                Next
                strSign &= " ELSE 0 END"
            End If
            strVal = {"SUM(t.kosu * " & strSign & ")", "SUM(t.dkei * " & strSign & ")", "SUM(t.ukei * " & strSign & ")", "SUM(t.urkei * " & strSign & ")", "''"}
        End If
        Dim strName() As String = {"KOSU", "DKEI", "UKEI", "URKEI", "NAME"}
        Dim intNo() As Integer = {1, 2, 3, 4, 20}
        Dim strSQL As String = "SELECT " & strHint & " t." & If(strTable = "syohn", "cd", "syohn") & " AS GSYOHN"
        For ii As Integer = 0 To 4
            If gPara明細(intNo(ii)).blnGetFlag Then
                strSQL &= ", " & strVal(ii) & " AS " & strPrefix & strName(ii)
            End If
        Next
        strSQL &= " FROM " & strTable & " t WHERE t.kaisya = @kaisya"
        cmd.Parameters.AddWithValue("kaisya", gintIni会社)
        Dim strWhere As String = ""
        Dim strSyohn As String = ""
        For Each kv In mstrCol
            If gPara基本(kv.Key).blnWhereFlag And fncHas(strTable, kv.Value) Then
                If kv.Key = 3 And mblnTenpoFree Then
                    strWhere &= " AND t.tenpo = ANY(@tenpo_set)"
                    cmd.Parameters.AddWithValue("tenpo_set", mudtTENPO_SET)
                Else
                    strWhere &= fncRange("t." & If(strTable = "syohn" And kv.Key = 10, "cd", kv.Value), kv.Key, cmd)
                End If
            End If
        Next
        Dim objFree As New Dictionary(Of Integer, Object()) From {
            {6, {mblnBumonFree, mudtBUMON_SET}}, {7, {mblnSiireFree, mudtSIIRE_SET}}, {8, {mblnMakerFree, mudtMAKER_SET}}, {29, {mblnKisetuFree, mudtKISETU_SET}}}
        For Each kv In mstrSyohnCol
            If gPara基本(kv.Key).blnWhereFlag Then
                If objFree.ContainsKey(kv.Key) AndAlso CBool(objFree(kv.Key)(0)) Then
                    strSyohn &= " AND s." & kv.Value & " = ANY(@set" & kv.Key & ")"
                    cmd.Parameters.AddWithValue("set" & kv.Key, objFree(kv.Key)(1))
                Else
                    strSyohn &= fncRange("s." & kv.Value, kv.Key, cmd)
                End If
            End If
        Next
        If gPara基本(26).blnWhereFlag Then
            strSyohn &= " AND s.hinban BETWEEN @hinban_from AND @hinban_to"
            cmd.Parameters.AddWithValue("hinban_from", gstrHINBANFrom)
            cmd.Parameters.AddWithValue("hinban_to", gstrHINBANTo)
        End If
        If strTable = "syohn" Then
            strWhere &= strSyohn.Replace(" s.", " t.")
        ElseIf strSyohn <> "" Then
            strWhere &= " AND EXISTS (SELECT 1 FROM syohn s WHERE s.kaisya = t.kaisya AND s.cd = t.syohn AND s.tenpo IN (0, t.tenpo)" & strSyohn & ")"
        End If
        If strTable = "idotz" Then
            strWhere &= " AND " & strSign & " <> 0"
        End If
        Return strSQL & strWhere & " GROUP BY t." & If(strTable = "syohn", "cd", "syohn") & " ORDER BY 1"
    End Function

    Private Function fncHas(ByVal strTable As String, ByVal strCol As String) As Boolean
        Select Case strTable
            Case "syohn" : Return strCol = "tenpo" Or strCol = "syohn"
            Case "sitzm" : Return strCol <> "tokui" And strCol <> "report" And strCol <> "regi"
            Case "idotz" : Return strCol = "hiduke" Or strCol = "tenpo" Or strCol = "syohn"
        End Select
        Return True
    End Function

    Private Function fncRange(ByVal strCol As String, ByVal intNo As Integer, ByVal cmd As NpgsqlCommand) As String
        cmd.Parameters.AddWithValue("from" & intNo, gPara基本(intNo).lngFrom)
        cmd.Parameters.AddWithValue("to" & intNo, gPara基本(intNo).lngTo)
        Return " AND " & strCol & " BETWEEN @from" & intNo & " AND @to" & intNo
    End Function

    ''' <summary>Starts the fetch; a timer waits for it and shows its progress.</summary>
    Private Sub Frm集計明細_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        gblnCancel = False
        mcmd = New NpgsqlCommand("", gcnnMate)
        mcmd.CommandText = fncSQL_Make(mcmd)
        Dim cmd As NpgsqlCommand = mcmd
        mtskFetch = Task.Run(Function()
                                 Dim dtb As New DataTable
                                 Using da As New NpgsqlDataAdapter(cmd)
                                     da.Fill(dtb)
                                 End Using
                                 Return dtb
                             End Function)
        mintWait = 0
        mtmrWait.Start()
    End Sub

    Private Sub mtmrWait_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mtmrWait.Tick
        mintWait += 1
        CntFP.mcntFPintPbar(0) = 100
        CntFP.mcntFPintPbar(1) = mintWait Mod 100
        CntFP.cntsubFP_Disp(6)
        If Not mtskFetch.IsCompleted Then
            Exit Sub
        End If
        mtmrWait.Stop()
        If gblnCancel Then
            Exit Sub
        End If
        If mtskFetch.IsFaulted Then
            gblnCancel = True
            MsgBox(mtskFetch.Exception.InnerException.Message)
        Else
            gudtOutTable_1 = mtskFetch.Result
        End If
        Me.Close()
    End Sub

    Private Sub Frm集計明細_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F3 Then
            CntFP.cntFkey_Down_Chk(3)
        End If
    End Sub

    ''' <summary>中止: cancels the running query and returns with gblnCancel set.</summary>
    Private Sub subFkey_Down(ByVal e As Integer)
        gblnCancel = True
        mtmrWait.Stop()
        Try
            mcmd.Cancel()
        Catch ex As Exception
        End Try
        mtskFetch.ContinueWith(Sub(t) t.Exception?.Handle(Function(x) True)).Wait()
        Me.Close()
    End Sub
End Class
