' Stand-in for the report engine DataDynamics.ActiveReports (a renderer, not available): it reads the
' layout, runs the report's events record by record, lays the sections out on pages and draws them
' with System.Drawing; the document prints through System.Drawing.Printing and exports PDF through
' PdfSharpCore.
Imports System.Xml.Linq

Namespace DataDynamics.ActiveReports
    Public Enum SummaryRunning
        None
        Group
        All
    End Enum

    Public Class ARControl
        Public Name As String = ""
        Public DataField As String = ""
        Public Text As String = ""
        Public Visible As Boolean = True
        Public Left, Top, Width, Height As Single
        Public FontSize As Single = 9
        Public Alignment As String = "Left"
        ''' <summary>True for a text box that shows the page count.</summary>
        Public PageCount As Boolean
        Public SummaryRunning As SummaryRunning
    End Class
    Public Class Label
        Inherits ARControl
    End Class
    Public Class TextBox
        Inherits ARControl
    End Class
    Public Class Line
        Inherits ARControl
    End Class

    Public Class Section
        Public Name As String = ""
        Public Visible As Boolean = True
        Public BackColor As Color
        Public Height As Single
        Public DataField As String = ""
        ''' <summary>A group header drawn again at the top of each page.</summary>
        Public RepeatOnPage As Boolean
        Public ReadOnly Controls As New List(Of ARControl)
        Friend Report As ActiveReport
        Public Event Format(ByVal sender As Object, ByVal e As EventArgs)
        Public Sub AddBookmark(ByVal strText As String)
            Report.Document.Bookmarks.Add(strText)
        End Sub
        Friend Sub RaiseFormat()
            RaiseEvent Format(Me, EventArgs.Empty)
        End Sub
    End Class
    Public Class ReportHeader
        Inherits Section
    End Class
    Public Class PageHeader
        Inherits Section
    End Class
    Public Class GroupHeader
        Inherits Section
    End Class
    Public Class Detail
        Inherits Section
    End Class
    Public Class GroupFooter
        Inherits Section
    End Class
    Public Class PageFooter
        Inherits Section
    End Class
    Public Class ReportFooter
        Inherits Section
    End Class

    Public Class Field
        Public Value As Object
    End Class
    Public Class FieldCollection
        Private ReadOnly mdic As New Dictionary(Of String, Field)
        Public Sub Add(ByVal strName As String)
            mdic(strName) = New Field
        End Sub
        Default Public ReadOnly Property Item(ByVal strName As String) As Field
            Get
                Return mdic(strName)
            End Get
        End Property
        Public Function Contains(ByVal strName As String) As Boolean
            Return mdic.ContainsKey(strName)
        End Function
    End Class

    Public Class ActiveReport
        Public Class FetchEventArgs
            Inherits EventArgs
            Public EOF As Boolean
        End Class
        Public Event DataInitialize(ByVal sender As Object, ByVal e As EventArgs)
        Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)
        Public ReadOnly Fields As New FieldCollection
        Public ReadOnly Sections As New Dictionary(Of String, Section)
        Public ReadOnly Document As New Document.Document
        Private mlstSection As New List(Of Section)
        Private msngMargin As Single = 0.3
        Private msngY As Single

        ''' <summary>Reads the layout resource: page size, then sections and their controls in file order (inches).</summary>
        Public Sub LoadLayout(ByVal typ As Type, ByVal strResource As String)
            Dim xml As XElement = XElement.Load(typ.Assembly.GetManifestResourceStream(strResource))
            Document.PageWidth = CSng(xml.@PageWidth)
            Document.PageHeight = CSng(xml.@PageHeight)
            For Each xs As XElement In xml.Elements("Section")
                Dim sec As Section = CType(Activator.CreateInstance(Type.GetType("DataDynamics.ActiveReports." & xs.@Type)), Section)
                sec.Name = xs.@Name
                sec.Height = CSng(If(xs.@Height, "0"))
                sec.DataField = If(xs.@DataField, "")
                sec.RepeatOnPage = xs.@Repeat = "OnPage"
                sec.Report = Me
                For Each xc As XElement In xs.Elements("Control")
                    Dim ctl As ARControl = CType(Activator.CreateInstance(Type.GetType("DataDynamics.ActiveReports." & xc.@Type)), ARControl)
                    ctl.Name = xc.@Name
                    ctl.DataField = If(xc.@DataField, "")
                    ctl.Text = If(xc.@Text, "")
                    ctl.Visible = xc.@Visible <> "False"
                    ctl.Left = CSng(xc.@Left) : ctl.Top = CSng(xc.@Top)
                    ctl.Width = CSng(If(xc.@Width, "0")) : ctl.Height = CSng(If(xc.@Height, "0.2"))
                    ctl.FontSize = CSng(If(xc.@FontSize, "9"))
                    ctl.Alignment = If(xc.@Alignment, "Left")
                    ctl.PageCount = xc.@Summary = "PageCount"
                    ctl.SummaryRunning = CType([Enum].Parse(GetType(SummaryRunning), If(xc.@SummaryRunning, "None")), SummaryRunning)
                    sec.Controls.Add(ctl)
                Next
                Sections(sec.Name) = sec
                mlstSection.Add(sec)
            Next
        End Sub

        ''' <summary>Runs the report into Document: DataInitialize, then FetchData until EOF.</summary>
        Public Sub Run()
            RaiseEvent DataInitialize(Me, EventArgs.Empty)
            Dim lstHead As List(Of Section) = mlstSection.Where(Function(s) TypeOf s Is GroupHeader).ToList
            Dim lstFoot As List(Of Section) = mlstSection.Where(Function(s) TypeOf s Is GroupFooter).Reverse.ToList
            Dim objValue(lstHead.Count - 1) As Object
            Dim blnFirst As Boolean = True
            subNew_Page(Nothing)
            subPrint(mlstSection.OfType(Of ReportHeader).FirstOrDefault, lstHead)
            Do
                Dim args As New FetchEventArgs
                RaiseEvent FetchData(Me, args)
                If args.EOF Then Exit Do
                For Each sec As Section In mlstSection
                    For Each ctl As ARControl In sec.Controls
                        If ctl.DataField <> "" AndAlso Fields.Contains(ctl.DataField) Then
                            ctl.Text = CStr(If(Fields(ctl.DataField).Value, ""))
                        End If
                    Next
                Next
                Dim intBreak As Integer = lstHead.Count
                For ii As Integer = lstHead.Count - 1 To 0 Step -1
                    Dim obj As Object = If(lstHead(ii).DataField = "", "", Fields(lstHead(ii).DataField).Value)
                    If blnFirst OrElse Not Equals(obj, objValue(ii)) Then intBreak = ii
                    objValue(ii) = obj
                Next
                If Not blnFirst Then
                    For ii As Integer = lstHead.Count - 1 To intBreak Step -1
                        subPrint(lstFoot(ii), lstHead)
                    Next
                End If
                For ii As Integer = intBreak To lstHead.Count - 1
                    subPrint(lstHead(ii), lstHead)
                Next
                subPrint(mlstSection.OfType(Of Detail).FirstOrDefault, lstHead)
                blnFirst = False
            Loop
            If Not blnFirst Then
                For ii As Integer = lstHead.Count - 1 To 0 Step -1
                    subPrint(lstFoot(ii), lstHead)
                Next
            End If
            subPrint(mlstSection.OfType(Of ReportFooter).FirstOrDefault, lstHead)
        End Sub

        ''' <summary>Formats a visible section and draws it, on a new page when it no longer fits.</summary>
        Private Sub subPrint(ByVal sec As Section, ByVal lstHead As List(Of Section))
            If sec Is Nothing OrElse Not sec.Visible Then Exit Sub
            sec.RaiseFormat()
            If msngY + sec.Height > Document.PageHeight - msngMargin Then
                subNew_Page(lstHead.Where(Function(s) s.RepeatOnPage And s IsNot sec))
            End If
            subDraw(sec)
        End Sub

        ''' <summary>
        ''' Only group headers marked to repeat are drawn at the top of a new page. Run here never
        ''' prints PageHeader or PageFooter sections, unlike ActiveReports, which prints them on
        ''' every page.
        ''' </summary>
        Private Sub subNew_Page(ByVal secRepeat As IEnumerable(Of Section))
            Document.Pages.Add(New List(Of Document.Item))
            msngY = msngMargin
            If secRepeat IsNot Nothing Then
                For Each sec As Section In secRepeat
                    subDraw(sec)
                Next
            End If
        End Sub

        Private Sub subDraw(ByVal sec As Section)
            Dim lst As List(Of Document.Item) = Document.Pages.Last
            If sec.BackColor <> Color.Empty Then
                lst.Add(New Document.Item With {.Kind = "R", .X = msngMargin, .Y = msngY, .W = Document.PageWidth - 2 * msngMargin, .H = sec.Height, .Color = sec.BackColor})
            End If
            For Each ctl As ARControl In sec.Controls.Where(Function(c) c.Visible)
                ' SummaryRunning All gives the page number and any other value gives the page
                ' total here; ActiveReports counts pages within the group for Group.
                lst.Add(New Document.Item With {.Kind = If(TypeOf ctl Is Line, "L", "T"), .X = ctl.Left, .Y = msngY + ctl.Top, .W = ctl.Width, .H = ctl.Height,
                        .Text = ctl.Text, .FontSize = ctl.FontSize, .Align = ctl.Alignment, .PageNo = If(ctl.PageCount, If(ctl.SummaryRunning = SummaryRunning.All, 1, 2), 0)})
            Next
            msngY += sec.Height
        End Sub
    End Class

    ''' <summary>Shows a document's pages one under another.</summary>
    Public Class Viewer
        Inherits Panel
        ''' <summary>
        ''' Pages become fixed 96-dpi pictures in a scrolling panel, without the toolbar, zoom and
        ''' page navigation of the ActiveReports viewer.
        ''' </summary>
        Public Sub New()
            Me.AutoScroll = True
            Me.BackColor = Color.DimGray
        End Sub
        Public WriteOnly Property Document As Document.Document
            Set(ByVal doc As Document.Document)
                Me.Controls.Clear()
                For ii As Integer = 0 To doc.Pages.Count - 1
                    Dim bmp As New Bitmap(CInt(doc.PageWidth * 96), CInt(doc.PageHeight * 96))
                    bmp.SetResolution(96, 96)
                    Using g As Graphics = Graphics.FromImage(bmp)
                        g.Clear(Color.White)
                        doc.DrawPage(g, ii, GraphicsUnit.Pixel, 96)
                    End Using
                    Me.Controls.Add(New PictureBox With {.Name = "pic" & (ii + 1), .Image = bmp, .Size = bmp.Size, .Location = New Point(10, 10 + ii * (bmp.Height + 10))})
                Next
            End Set
        End Property
    End Class
End Namespace

Namespace DataDynamics.ActiveReports.Document
    ''' <summary>One drawn thing: T text, L line, R filled rectangle (inches from the page's top left).</summary>
    Public Class Item
        Public Kind As String
        Public X, Y, W, H As Single
        Public Text As String
        Public FontSize As Single
        Public Align As String
        Public Color As Color
        ''' <summary>1 the page number, 2 the page total.</summary>
        Public PageNo As Integer
    End Class

    Public Class Document
        Public PageWidth As Single = 11.69
        Public PageHeight As Single = 8.27
        Public ReadOnly Pages As New List(Of List(Of Item))
        Public ReadOnly Bookmarks As New List(Of String)

        Public Function ItemText(ByVal itm As Item, ByVal intPage As Integer) As String
            Return If(itm.PageNo = 1, CStr(intPage + 1), If(itm.PageNo = 2, CStr(Pages.Count), itm.Text))
        End Function

        ''' <summary>
        ''' Draws page intPage on g at sngScale units an inch of unit. Text is drawn
        ''' at a point: Mono's printing keeps only the first string drawn in a rectangle.
        ''' </summary>
        Public Sub DrawPage(ByVal g As Graphics, ByVal intPage As Integer, ByVal unit As GraphicsUnit, ByVal sngScale As Single)
            g.PageUnit = unit
            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
            For Each itm As Item In Pages(intPage)
                Dim rc As New RectangleF(itm.X * sngScale, itm.Y * sngScale, itm.W * sngScale, itm.H * sngScale)
                Select Case itm.Kind
                    Case "R"
                        Using br As New SolidBrush(itm.Color)
                            g.FillRectangle(br, rc)
                        End Using
                    Case "L"
                        ' Every line is drawn horizontally along its top edge, and its Height is
                        ' unused; an ActiveReports Line runs between its two end points and can be
                        ' vertical or slanted.
                        g.DrawLine(Pens.Black, rc.Left, rc.Top, rc.Right, rc.Top)
                    Case Else
                        ' The face is always IPAGothic at the control's size; ActiveReports draws
                        ' each control in its own font face and style.
                        Using fnt As New Font("IPAGothic", itm.FontSize, GraphicsUnit.Point)
                            Dim str As String = ItemText(itm, intPage)
                            Dim sngW As Single = g.MeasureString(str, fnt).Width
                            Dim sngX As Single = If(itm.Align = "Right", rc.Right - sngW, If(itm.Align = "Center", rc.Left + (rc.Width - sngW) / 2, rc.Left))
                            g.DrawString(str, fnt, Brushes.Black, sngX, rc.Top)
                        End Using
                End Select
            Next
        End Sub

        ''' <summary>Prints every page to the printer named.</summary>
        Public Sub Print(ByVal strPrinter As String)
            ' Prints straight to the named printer with no dialog; the ActiveReports
            ' Document.Print takes dialog flags rather than a printer name.
            Dim intPage As Integer = 0
            Using pd As New Drawing.Printing.PrintDocument
                pd.PrinterSettings.PrinterName = strPrinter
                ' The paper is the report's page, landscape by its own size: Mono hands a Landscape page to CUPS
                ' as upright paper to be turned, and CUPS turned the first page only.
                pd.DefaultPageSettings.PaperSize = New Drawing.Printing.PaperSize("Report", CInt(PageWidth * 100), CInt(PageHeight * 100))
                AddHandler pd.PrintPage, Sub(s, e)
                                             ' Mono's print Graphics places text in points whatever its page unit.
                                             DrawPage(e.Graphics, intPage, GraphicsUnit.Point, 72)
                                             intPage += 1
                                             e.HasMorePages = intPage < Pages.Count
                                         End Sub
                pd.Print()
            End Using
        End Sub

        ''' <summary>Writes every page to a PDF file.</summary>
        Public Sub ExportPdf(ByVal strFile As String)
            Using pdf As New PdfSharpCore.Pdf.PdfDocument
                For ii As Integer = 0 To Pages.Count - 1
                    Dim page = pdf.AddPage()
                    page.Width = PdfSharpCore.Drawing.XUnit.FromInch(PageWidth)
                    page.Height = PdfSharpCore.Drawing.XUnit.FromInch(PageHeight)
                    Using gfx = PdfSharpCore.Drawing.XGraphics.FromPdfPage(page)
                        For Each itm As Item In Pages(ii)
                            Dim rc As New PdfSharpCore.Drawing.XRect(itm.X * 72, itm.Y * 72, itm.W * 72, itm.H * 72)
                            Select Case itm.Kind
                                Case "R"
                                    gfx.DrawRectangle(New PdfSharpCore.Drawing.XSolidBrush(PdfSharpCore.Drawing.XColor.FromArgb(itm.Color.ToArgb)), rc)
                                Case "L"
                                    gfx.DrawLine(PdfSharpCore.Drawing.XPens.Black, rc.Left, rc.Top, rc.Right, rc.Top)
                                Case Else
                                    gfx.DrawString(ItemText(itm, ii), New PdfSharpCore.Drawing.XFont("IPAGothic", itm.FontSize), PdfSharpCore.Drawing.XBrushes.Black, rc,
                                                   If(itm.Align = "Right", PdfSharpCore.Drawing.XStringFormats.TopRight, If(itm.Align = "Center", PdfSharpCore.Drawing.XStringFormats.TopCenter, PdfSharpCore.Drawing.XStringFormats.TopLeft)))
                            End Select
                        Next
                    End Using
                Next
                pdf.Save(strFile)
            End Using
        End Sub
    End Class
End Namespace
