Imports System.Xml.Serialization

''' <summary>
''' Settings (key 17): chooses this program's printer from the machine's printers and saves it as
''' Xmlプリンター in the screen definition file; gstrPrinterNm and header slot 11 follow it.
''' </summary>
Public Class FrmMT2501_設定
    Inherits Form

    Private ReadOnly cmbPrinter As New ComboBox With {.Name = "cmbPrinter", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(12, 32), .Width = 300}
    Private WithEvents btnOK As New Button With {.Name = "btnOK", .Text = "保存", .Location = New Point(156, 70)}
    Private ReadOnly btnCancel As New Button With {.Name = "btnCancel", .Text = "取消", .Location = New Point(237, 70), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Me.Text = "設定"
        Me.ClientSize = New Size(324, 106)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Controls.Add(New Label With {.Text = "プリンター", .Location = New Point(12, 12), .AutoSize = True})
        Me.Controls.AddRange(New Control() {cmbPrinter, btnOK, btnCancel})
        Me.CancelButton = btnCancel
        For Each strPrinter As String In Drawing.Printing.PrinterSettings.InstalledPrinters
            cmbPrinter.Items.Add(strPrinter)
        Next
        cmbPrinter.SelectedItem = gstrPrinterNm
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        If cmbPrinter.SelectedItem Is Nothing Then
            Exit Sub
        End If
        Dim strFile As String = gstrAPL_PATH & gFrmプリント範囲.mstr画面定義_File
        Dim serializer As New XmlSerializer(GetType(mFrmMT2501.XmlData))
        Dim Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Dim xml As mFrmMT2501.XmlData
        Using sr As New IO.StreamReader(strFile, Shift_JIS)
            xml = CType(serializer.Deserialize(sr), mFrmMT2501.XmlData)
        End Using
        xml.Xmlプリンター = CStr(cmbPrinter.SelectedItem)
        Using sw As New IO.StreamWriter(strFile, False, Shift_JIS)
            serializer.Serialize(sw, xml)
        End Using
        gstrPrinterNm = xml.Xmlプリンター
        gFrmプリント範囲.CntHP.mcntHP_NAME(11) = gstrPrinterNm
        gFrmプリント範囲.CntHP.mcntHP_Disp()
        Me.Close()
    End Sub
End Class
