' Stand-in for the maker's function-key panel control cntFkeyPanel86.cntFkeyPanel86 (not available):
' a message line, a progress bar, keys 1-12 (F1-F12) and under them keys 13-24 (Shift+F1-F12).
' A click on an enabled key, or cntFkey_Down_Chk(n) for an enabled key, raises cntFkey_Down(n).
Namespace cntFkeyPanel86
    Public Class cntFkeyPanel86
        Inherits UserControl

        Public Event cntFkey_Down(ByVal e As Integer)

        Public mcntFPintF_FUNC(24) As Boolean
        Public mcntFPstrL_NAME(24) As String
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        Public mcntFPstrMsg As String = ""
        Public mcntFPintPbar(1) As Integer

        Private ReadOnly mbtnKey(24) As Button
        Private ReadOnly mlblMsg As New Label With {.Name = "lblMsg", .Location = New Point(4, 2), .Size = New Size(560, 18), .ForeColor = Color.Red}
        Private ReadOnly mpbrBar As New ProgressBar With {.Name = "pbrBar", .Location = New Point(570, 4), .Size = New Size(224, 14)}

        Public Sub New()
            Me.Size = New Size(799, 99)
            Me.Controls.Add(mlblMsg)
            Me.Controls.Add(mpbrBar)
            For ii As Integer = 1 To 24
                mbtnKey(ii) = New Button With {.Name = "btnKey" & ii, .Tag = ii, .TabStop = False,
                    .Location = New Point(4 + ((ii - 1) Mod 12) * 66, 22 + ((ii - 1) \ 12) * 38), .Size = New Size(64, 36)}
                AddHandler mbtnKey(ii).Click, AddressOf subKey_Click
                Me.Controls.Add(mbtnKey(ii))
            Next
            mcntFP_Init()
        End Sub

        Public Sub mcntFP_Init()
            For ii As Integer = 0 To 24
                mcntFPintF_FUNC(ii) = False
                mcntFPstrL_NAME(ii) = ""
                mcntFPstrB_NAME(ii) = ""
                mcntFPcolBColor(ii) = Color.LightGray
                mcntFPcolFColor(ii) = Color.Black
            Next
            mcntFPstrMsg = ""
        End Sub

        ''' <summary>1 redraws the keys, 5 shows the message, 6 the progress bar.</summary>
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Select Case intMode
                Case 1
                    For ii As Integer = 1 To 24
                        With mbtnKey(ii)
                            .Text = mcntFPstrL_NAME(ii) & vbCrLf & mcntFPstrB_NAME(ii)
                            .Visible = mcntFPstrB_NAME(ii) <> ""
                            .Enabled = mcntFPintF_FUNC(ii)
                            .BackColor = mcntFPcolBColor(ii)
                            .ForeColor = mcntFPcolFColor(ii)
                        End With
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                Case 6
                    mpbrBar.Maximum = Math.Max(mcntFPintPbar(0), 0)
                    mpbrBar.Value = Math.Min(Math.Max(mcntFPintPbar(1), 0), mpbrBar.Maximum)
            End Select
        End Sub

        Public Sub cntFkey_Down_Chk(ByVal intKey As Integer)
            If intKey >= 1 And intKey <= 24 AndAlso mcntFPintF_FUNC(intKey) Then
                RaiseEvent cntFkey_Down(intKey)
            End If
        End Sub

        Private Sub subKey_Click(ByVal sender As Object, ByVal e As EventArgs)
            cntFkey_Down_Chk(CInt(CType(sender, Button).Tag))
        End Sub
    End Class
End Namespace
