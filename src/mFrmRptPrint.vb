''' <summary>
''' The report's print form. By gintPrintType: 1 shows RptMT2501_Out in the viewer, 2 prints it, 3 exports
''' it as PDF to gobjCommDB.mstrCSV_Write_File_Name, 4 prints the screen image that the analysis display
''' saved. It prints to gstrPrinterNm when set, else to the settings' printer.
''' </summary>
Public Class mFrmRptPrint
    Inherits Form

    Public Viewer As New DataDynamics.ActiveReports.Viewer With {.Name = "Viewer", .Dock = DockStyle.Fill}

    Public Sub New()
        Me.Text = "印刷プレビュー"
        Me.ClientSize = New Size(1160, 760)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Controls.Add(Viewer)
    End Sub

    Private Function fncPrinter() As String
        Return If(gstrPrinterNm <> "", gstrPrinterNm, gstrIniプリンター)
    End Function

    Private Sub mFrmRptPrint_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        If gintPrintType = 4 Then
            Dim strFile As String = gfncScreenImage_File()
            If IO.File.Exists(strFile) Then
                Using img As Image = Image.FromFile(IO.Path.GetFullPath(strFile)), pd As New Drawing.Printing.PrintDocument
                    pd.PrinterSettings.PrinterName = fncPrinter()
                    pd.DefaultPageSettings.Landscape = img.Width > img.Height
                    AddHandler pd.PrintPage, Sub(s, ee)
                                                 ' The whole image inside the margins, at the scale that fits it both ways.
                                                 Dim sngFit As Single = Math.Min(ee.MarginBounds.Width / img.Width, ee.MarginBounds.Height / img.Height)
                                                 ee.Graphics.DrawImage(img, ee.MarginBounds.X, ee.MarginBounds.Y, img.Width * sngFit, img.Height * sngFit)
                                             End Sub
                    pd.Print()
                End Using
            End If
            ' Ends the dialog through DialogResult: Mono drops Close while another modal form, here the
            ' analysis display, is still the active window, as it is until the window manager activates this one.
            Me.DialogResult = DialogResult.OK
            Exit Sub
        End If
        Dim rpt As New RptMT2501_Out
        rpt.Run()
        Select Case gintPrintType
            Case 1
                Viewer.Document = rpt.Document
            Case 2
                rpt.Document.Print(fncPrinter())
                Me.DialogResult = DialogResult.OK
            Case 3
                rpt.Document.ExportPdf(gobjCommDB.mstrCSV_Write_File_Name)
                Me.DialogResult = DialogResult.OK
        End Select
    End Sub
End Class
