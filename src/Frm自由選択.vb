''' <summary>
''' A selection list: the codes and names of one master, ticked by the user. Each list form keeps its
''' ticks in its own set.
''' </summary>
Public MustInherit Class Frm自由選択
    Inherits Form

    Public mintShow_Cnt As Integer
    Protected clbList As New CheckedListBox With {.Name = "clbList", .Dock = DockStyle.Fill, .CheckOnClick = True}
    Protected mintCd As New List(Of Integer)
    Private ReadOnly mstrSQL As String
    Private mblnFilled As Boolean

    Protected Sub New(ByVal strTitle As String, ByVal strTable As String)
        Me.Text = strTitle
        Me.ClientSize = New Size(320, 400)
        Me.StartPosition = FormStartPosition.CenterParent
        mstrSQL = "SELECT cd, nm FROM " & strTable & " WHERE kaisya = @k ORDER BY cd"
        Dim btnOK As New Button With {.Name = "btnOK", .Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
        Me.Controls.Add(clbList)
        Me.Controls.Add(btnOK)
        Me.AcceptButton = btnOK
    End Sub

    ''' <summary>Fills the list from the master when asked or never filled, shows it and keeps the ticks.</summary>
    Public Sub sub選択_Show(ByVal cnn As Npgsql.NpgsqlConnection, ByVal blnFill As Boolean)
        If blnFill Or Not mblnFilled Then
            clbList.Items.Clear()
            mintCd.Clear()
            Using cmd As New Npgsql.NpgsqlCommand(mstrSQL, cnn)
                cmd.Parameters.AddWithValue("k", gintIni会社)
                Using dr = cmd.ExecuteReader()
                    While dr.Read()
                        mintCd.Add(dr.GetInt32(0))
                        clbList.Items.Add(Format(dr.GetInt32(0), "00000") & "  " & dr.GetString(1))
                    End While
                End Using
            End Using
            mblnFilled = True
        End If
        mintShow_Cnt += 1
        Me.ShowDialog()
        sub選択_Set()
    End Sub

    ''' <summary>Copies the codes and ticks into the form's own set.</summary>
    Protected MustOverride Sub sub選択_Set()

    ''' <summary>The codes and ticks as a supplier, maker or season set.</summary>
    Protected Function fncSEL_Set() As udtSEL_SET()
        Dim udt(mintCd.Count - 1) As udtSEL_SET
        For ii As Integer = 0 To mintCd.Count - 1
            udt(ii).intCd = mintCd(ii)
            udt(ii).blnSEL = clbList.GetItemChecked(ii)
        Next
        Return udt
    End Function
End Class

Public Class Frm店舗選択
    Inherits Frm自由選択
    Public Structure udtTENPO_SET
        Public blnTSEL As Boolean
        Public intCd As Integer
    End Structure
    Public mintTenpo_Max As Integer
    Public mudtTENPO_SET(-1) As udtTENPO_SET
    Public Sub New()
        MyBase.New("店舗選択", "tenpo")
    End Sub
    Protected Overrides Sub sub選択_Set()
        mintTenpo_Max = mintCd.Count
        ReDim mudtTENPO_SET(mintTenpo_Max - 1)
        For ii As Integer = 0 To mintTenpo_Max - 1
            mudtTENPO_SET(ii).intCd = mintCd(ii)
            mudtTENPO_SET(ii).blnTSEL = clbList.GetItemChecked(ii)
        Next
    End Sub
End Class

Public Class Frm部門選択
    Inherits Frm自由選択
    Public Structure udtBUMON_SET
        Public blnBSEL As Boolean
        Public intCd As Integer
    End Structure
    Public mintBumon_Max As Integer
    Public mudtBUMON_SET(-1) As udtBUMON_SET
    Public Sub New()
        MyBase.New("部門選択", "bumon")
    End Sub
    Protected Overrides Sub sub選択_Set()
        mintBumon_Max = mintCd.Count
        ReDim mudtBUMON_SET(mintBumon_Max - 1)
        For ii As Integer = 0 To mintBumon_Max - 1
            mudtBUMON_SET(ii).intCd = mintCd(ii)
            mudtBUMON_SET(ii).blnBSEL = clbList.GetItemChecked(ii)
        Next
    End Sub
End Class

''' <summary>The supplier, maker and season lists share one set layout.</summary>
Public Structure udtSEL_SET
    Public blnSEL As Boolean
    Public intCd As Integer
End Structure

Public Class Frm仕入選択
    Inherits Frm自由選択
    Public mintSiire_Max As Integer
    Public mudtSiire_SET(-1) As udtSEL_SET
    Public Sub New()
        MyBase.New("仕入先選択", "siire")
    End Sub
    Protected Overrides Sub sub選択_Set()
        mintSiire_Max = mintCd.Count
        mudtSiire_SET = fncSEL_Set()
    End Sub
End Class

Public Class Frmメーカー選択
    Inherits Frm自由選択
    Public mintmaker_Max As Integer
    Public mudtmaker_SET(-1) As udtSEL_SET
    Public Sub New()
        MyBase.New("メーカー選択", "maker")
    End Sub
    Protected Overrides Sub sub選択_Set()
        mintmaker_Max = mintCd.Count
        mudtmaker_SET = fncSEL_Set()
    End Sub
End Class

Public Class Frm季節選択
    Inherits Frm自由選択
    Public mintKisetu_Max As Integer
    Public mudtKISETU_SET(-1) As udtSEL_SET
    Public Sub New()
        MyBase.New("季節選択", "kisetu")
    End Sub
    Protected Overrides Sub sub選択_Set()
        mintKisetu_Max = mintCd.Count
        mudtKISETU_SET = fncSEL_Set()
    End Sub
End Class
