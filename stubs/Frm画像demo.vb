' Stand-in for the maker's separate image tool Frm画像demo.mFrm画像Demo (not available): it lists the
' products it is handed, by store and product code.
Namespace Frm画像demo
    Public Class mFrm画像Demo
        Inherits Form
        Public CommDB As Object
        Public MODE As Integer
        Public intSYOHN_Max As Integer
        Public intTENPO() As Integer
        Public lngSYOHN() As Long
        Public ReadOnly lstSYOHN As New ListBox With {.Name = "lstSYOHN", .Dock = DockStyle.Fill}

        Public Sub New()
            Me.Text = "画像作成"
            Me.ClientSize = New Size(300, 400)
            Me.Controls.Add(lstSYOHN)
        End Sub

        Private Sub mFrm画像Demo_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            For ii As Integer = 1 To intSYOHN_Max
                lstSYOHN.Items.Add(Format(intTENPO(ii), "00000") & "  " & lngSYOHN(ii))
            Next
        End Sub
    End Class
End Namespace
