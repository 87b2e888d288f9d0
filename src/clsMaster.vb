Imports Npgsql

''' <summary>
''' A master table reader: the connection and the common object that every master object takes.
''' </summary>
Public Class clsMaster
    Public mcnnMate As NpgsqlConnection
    Public mobjcommDB As clsCommDB

    ''' <summary>Runs strSQL with the parameters given as name, value pairs; Nothing when no row is found.</summary>
    Protected Function fncRow_Get(ByVal strSQL As String, ByVal ParamArray objPara() As Object) As DataRow
        Dim dtb As New DataTable
        Using cmd As New NpgsqlCommand(strSQL, mcnnMate)
            For ii As Integer = 0 To objPara.Length - 2 Step 2
                cmd.Parameters.AddWithValue(CStr(objPara(ii)), objPara(ii + 1))
            Next
            Using da As New NpgsqlDataAdapter(cmd)
                da.Fill(dtb)
            End Using
        End Using
        If dtb.Rows.Count = 0 Then
            Return Nothing
        End If
        Return dtb.Rows(0)
    End Function
End Class

''' <summary>Other names (その他名): company, main, sub, name, value1.</summary>
Public Class clsSNAME
    Inherits clsMaster

    Public Structure udtSNAME
        Public mintKAISYA As Integer
        Public mintMAIN As Integer
        Public mlngSUB As Long
        Public mdecVALUE1 As Decimal
    End Structure

    Public mudtSNAME(0) As udtSNAME

    Public Function fncその他名_get() As Boolean
        Dim dRow As DataRow = fncRow_Get("SELECT value1 FROM snamemf WHERE kaisya = @k AND main = @m AND sub = @s",
                                         "k", mudtSNAME(0).mintKAISYA, "m", mudtSNAME(0).mintMAIN, "s", mudtSNAME(0).mlngSUB)
        If dRow Is Nothing Then
            Return False
        End If
        mudtSNAME(0).mdecVALUE1 = CDec(dRow("value1"))
        Return True
    End Function
End Class

''' <summary>The system record: company, fiscal start month, closing day.</summary>
Public Class clsSystm
    Inherits clsMaster

    Public Structure udtSYSTM
        Public mintKAISYA As Integer
        Public mintHAJIME As Integer
        Public mintSIME As Integer
    End Structure

    Public mudtSYSTM(0) As udtSYSTM

    Public Sub subシステム_Clear_All()
        mudtSYSTM(0) = New udtSYSTM
    End Sub

    Public Function fncシステム_get() As Boolean
        Dim dRow As DataRow = fncRow_Get("SELECT hajime, sime FROM systm WHERE kaisya = @k", "k", mudtSYSTM(0).mintKAISYA)
        If dRow Is Nothing Then
            Return False
        End If
        mudtSYSTM(0).mintHAJIME = CInt(dRow("hajime"))
        mudtSYSTM(0).mintSIME = CInt(dRow("sime"))
        Return True
    End Function
End Class

''' <summary>
''' The product master. With mintSyohnTenpoLock 1 products are kept once, under store 0, else the
''' product of the lowest store is read.
''' </summary>
Public Class clsSyohn
    Inherits clsMaster

    Public Structure udtSYOHN
        Public mintKAISYA As Integer
        Public mlngCD As Long
        Public mintBUMON As Integer
        Public mstrNM As String
        Public mdecUKIN As Decimal
        Public mdecUKINS As Decimal
    End Structure

    Public mudtSYOHN(0) As udtSYOHN
    Public mintSyohnTenpoLock As Integer

    Public Sub sub商品_Clear_All()
        mudtSYOHN(0) = New udtSYOHN
    End Sub

    Public Function fnc商品_get() As Boolean
        Dim dRow As DataRow = fncRow_Get("SELECT bumon, nm, ukin, ukins FROM syohn WHERE kaisya = @k AND cd = @c" &
                                         " AND (@lock <> 1 OR tenpo = 0) ORDER BY tenpo LIMIT 1",
                                         "k", mudtSYOHN(0).mintKAISYA, "c", mudtSYOHN(0).mlngCD, "lock", mintSyohnTenpoLock)
        If dRow Is Nothing Then
            Return False
        End If
        mudtSYOHN(0).mintBUMON = CInt(dRow("bumon"))
        mudtSYOHN(0).mstrNM = CStr(dRow("nm"))
        mudtSYOHN(0).mdecUKIN = CDec(dRow("ukin"))
        mudtSYOHN(0).mdecUKINS = CDec(dRow("ukins"))
        Return True
    End Function
End Class
