' Stand-in for the maker's separate image tool Frm画像demo.mFrm画像Demo (not available): it lists the
' products it is handed.
Namespace Frm画像demo
    Public Class mFrm画像Demo
        Inherits Form
        Public CommDB As Object
        Public MODE As Integer
        Public intSYOHN_Max As Integer
        Public intTENPO() As Integer
        Public lngSYOHN() As Long
    End Class
End Namespace
