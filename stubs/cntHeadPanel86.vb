' Stand-in for the maker's header panel control cntHaedPanel86.cntHeadPanel86 (not available):
' it shows the twelve header texts mcntHP_NAME(0..11), the title large on the first line.
Namespace cntHaedPanel86
    Public Class cntHeadPanel86
        Inherits UserControl

        Public mcntHP_NAME(11) As String
        Private ReadOnly mlblName(11) As Label

        Public Sub New()
            Me.Size = New Size(800, 80)
            Me.BackColor = Color.SteelBlue
            For ii As Integer = 0 To 11
                mlblName(ii) = New Label With {.AutoSize = True, .ForeColor = Color.White, .Name = "lblHP" & ii}
                If ii = 0 Then
                    mlblName(ii).Font = New Font("IPAGothic", 16.0!, FontStyle.Bold)
                    mlblName(ii).Location = New Point(250, 8)
                Else
                    mlblName(ii).Location = New Point(10 + ((ii - 1) Mod 6) * 130, 42 + ((ii - 1) \ 6) * 18)
                End If
                Me.Controls.Add(mlblName(ii))
            Next
        End Sub

        Public Sub mcntHP_Init()
            For ii As Integer = 0 To 11
                mcntHP_NAME(ii) = ""
            Next
        End Sub

        Public Sub mcntHP_Disp()
            For ii As Integer = 0 To 11
                mlblName(ii).Text = mcntHP_NAME(ii)
            Next
        End Sub
    End Class
End Namespace
