' Stand-in for the DataDynamics ActiveReports reporting engine: a plain renderer. A report loads its
' layout (an rpx of this stand-in's own XML form, embedded in the report's assembly), fetches its
' records through DataInitialize/FetchData, lays out pages (page header, visible detail rows, page
' footer, page number and count) and draws each page with System.Drawing. Beside it: a viewer
' control, printing through System.Drawing.Printing and a PDF export (PDFsharp).
Namespace DataDynamics.ActiveReports

    ''' <summary>How far a summary box runs: None gives the whole-report value, All/Group a running one.</summary>
    Public Enum SummaryRunning
        None
        Group
        All
    End Enum

    ''' <summary>
    ''' A report: LoadLayout, then Run raises DataInitialize once and FetchData until EOF, and draws
    ''' the pages into Document.
    ''' </summary>
    Public Class ActiveReport

        Public Event DataInitialize(ByVal sender As Object, ByVal e As EventArgs)
        Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)

        Public Class FetchEventArgs
            Inherits EventArgs
            Public EOF As Boolean = True
        End Class

        Private ReadOnly mFields As New FieldCollection
        Private ReadOnly mSections As New SectionCollection
        Private mDocument As New Document
        '用紙・余白・印字幅・既定フォント (inch / pt)
        Private msngPageW As Single = 8.27F, msngPageH As Single = 11.69F
        Private msngMarginL As Single, msngMarginT As Single, msngMarginB As Single, msngPrintW As Single
        Private mstrFontName As String = "ＭＳ ゴシック"
        Private msngFontSize As Single = 9

        Public ReadOnly Property Fields() As FieldCollection
            Get
                Return mFields
            End Get
        End Property

        Public ReadOnly Property Sections() As SectionCollection
            Get
                Return mSections
            End Get
        End Property

        Public ReadOnly Property Document() As Document
            Get
                Return mDocument
            End Get
        End Property

        ''' <summary>
        ''' Reads the layout embedded as resourceName in type's assembly: a root with the page size,
        ''' margins, print width and font, one element per section (PageHeader, Detail, PageFooter) and in
        ''' each its controls (TextBox, Label, Line) in order.
        ''' </summary>
        Public Sub LoadLayout(ByVal type As Type, ByVal resourceName As String)
            Dim xdoc As New System.Xml.XmlDocument
            Using st As Stream = type.Assembly.GetManifestResourceStream(resourceName)
                xdoc.Load(st)
            End Using
            Dim xRoot As System.Xml.XmlElement = xdoc.DocumentElement
            msngPageW = fncSng(xRoot, "PageWidth", msngPageW)
            msngPageH = fncSng(xRoot, "PageHeight", msngPageH)
            msngMarginL = fncSng(xRoot, "MarginLeft", 0)
            msngMarginT = fncSng(xRoot, "MarginTop", 0)
            msngMarginB = fncSng(xRoot, "MarginBottom", 0)
            msngPrintW = fncSng(xRoot, "PrintWidth", msngPageW - 2 * msngMarginL)
            If xRoot.HasAttribute("FontName") Then mstrFontName = xRoot.GetAttribute("FontName")
            msngFontSize = fncSng(xRoot, "FontSize", msngFontSize)
            mSections.mlstSection.Clear()
            For Each xSec As System.Xml.XmlElement In xRoot.SelectNodes("*")
                Dim sec As Section
                Select Case xSec.Name
                    Case "PageHeader" : sec = New PageHeader
                    Case "Detail" : sec = New Detail
                    Case "PageFooter" : sec = New PageFooter
                    Case Else : Throw New System.Xml.XmlException("unknown section " & xSec.Name)
                End Select
                sec.mstrName = xSec.Name
                sec.Height = fncSng(xSec, "Height", 0)
                For Each xCtl As System.Xml.XmlElement In xSec.SelectNodes("*")
                    Dim ctl As ARControl
                    Select Case xCtl.Name
                        Case "TextBox" : ctl = New TextBox
                        Case "Label" : ctl = New Label
                        Case "Line" : ctl = New Line
                        Case Else : Throw New System.Xml.XmlException("unknown control " & xCtl.Name)
                    End Select
                    ctl.mstrName = xCtl.GetAttribute("Name")
                    ctl.Text = xCtl.GetAttribute("Text")
                    ctl.DataField = xCtl.GetAttribute("DataField")
                    ctl.Left = fncSng(xCtl, "Left", 0)
                    ctl.Top = fncSng(xCtl, "Top", 0)
                    ctl.Width = fncSng(xCtl, "Width", 0)
                    ctl.Height = fncSng(xCtl, "Height", 0)
                    ctl.mstrFontName = If(xCtl.HasAttribute("FontName"), xCtl.GetAttribute("FontName"), mstrFontName)
                    ctl.msngFontSize = fncSng(xCtl, "FontSize", msngFontSize)
                    ctl.mblnBold = (xCtl.GetAttribute("Bold") = "True")
                    ctl.mstrAlign = xCtl.GetAttribute("Align")
                    If xCtl.HasAttribute("BackColor") Then ctl.mcolBack = Color.FromName(xCtl.GetAttribute("BackColor"))
                    If TypeOf ctl Is TextBox Then
                        Dim txt As TextBox = DirectCast(ctl, TextBox)
                        txt.mstrSummaryType = xCtl.GetAttribute("SummaryType")
                        If xCtl.HasAttribute("SummaryRunning") Then txt.SummaryRunning = CType([Enum].Parse(GetType(SummaryRunning), xCtl.GetAttribute("SummaryRunning")), SummaryRunning)
                    End If
                    sec.Controls.Add(ctl)
                Next
                mSections.mlstSection.Add(sec)
            Next
        End Sub

        Private Shared Function fncSng(ByVal x As System.Xml.XmlElement, ByVal strAttr As String, ByVal sngDefault As Single) As Single
            If Not x.HasAttribute(strAttr) Then Return sngDefault
            Return Single.Parse(x.GetAttribute(strAttr), System.Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' Runs the report: DataInitialize, then FetchData until EOF; each record binds the detail's
        ''' DataFields, raises Detail.Format and, when the detail is visible, is laid out on the current
        ''' page (a new page when it does not fit above the page footer). Then every page is drawn.
        ''' </summary>
        Public Sub Run()
            mDocument = New Document
            Dim secHead As Section = mSections.fncFind("PageHeader")
            Dim secDetail As Detail = CType(mSections.fncFind("Detail"), Detail)
            Dim secFoot As Section = mSections.fncFind("PageFooter")
            Dim sngFootH As Single = If(secFoot Is Nothing, 0, secFoot.Height)
            Dim pgCur As Page = Nothing
            Dim sngY As Single

            RaiseEvent DataInitialize(Me, EventArgs.Empty)
            Do
                Dim eArgs As New FetchEventArgs
                RaiseEvent FetchData(Me, eArgs)
                If eArgs.EOF Then Exit Do
                If secDetail Is Nothing Then Continue Do
                psbBind(secDetail)
                secDetail.psbRaiseFormat()
                If secDetail.Visible Then
                    If pgCur IsNot Nothing AndAlso sngY + secDetail.Height > msngPageH - msngMarginB - sngFootH Then
                        psbPageEnd(pgCur, secFoot)
                        pgCur = Nothing
                    End If
                    If pgCur Is Nothing Then
                        pgCur = fncPageStart(secHead)
                        sngY = msngMarginT + If(secHead IsNot Nothing AndAlso secHead.Visible, secHead.Height, 0)
                    End If
                    psbPut(pgCur, secDetail, sngY)
                    sngY += secDetail.Height
                End If
            Loop
            ' A report without a printed row still has one page.
            If pgCur Is Nothing Then pgCur = fncPageStart(secHead)
            psbPageEnd(pgCur, secFoot)

            For intP As Integer = 0 To mDocument.Pages.Count - 1
                mDocument.Pages(intP).psbFinish(intP + 1, mDocument.Pages.Count)
            Next
        End Sub

        Private Function fncPageStart(ByVal secHead As Section) As Page
            Dim pg As New Page(msngPageW, msngPageH)
            mDocument.Pages.Add(pg)
            If secHead IsNot Nothing AndAlso secHead.Visible Then
                psbBind(secHead)
                psbPut(pg, secHead, msngMarginT)
            End If
            Return pg
        End Function

        Private Sub psbPageEnd(ByVal pg As Page, ByVal secFoot As Section)
            If secFoot IsNot Nothing AndAlso secFoot.Visible Then
                psbBind(secFoot)
                psbPut(pg, secFoot, msngPageH - msngMarginB - secFoot.Height)
            End If
        End Sub

        ''' <summary>Sets the Text of each control with a DataField from the field of that name.</summary>
        Private Sub psbBind(ByVal sec As Section)
            For Each ctl As ARControl In sec.Controls
                If ctl.DataField <> "" AndAlso mFields.mdicField.ContainsKey(ctl.DataField) Then
                    Dim objV As Object = mFields(ctl.DataField).Value
                    ctl.Text = If(objV Is Nothing OrElse IsDBNull(objV), "", CStr(objV))
                End If
            Next
        End Sub

        ''' <summary>Puts the section (its back colour and its visible controls, as they are now) at page height sngTop.</summary>
        Private Sub psbPut(ByVal pg As Page, ByVal sec As Section, ByVal sngTop As Single)
            Dim sngL As Single = msngMarginL
            If sec.BackColor.A > 0 Then pg.mlstItem.Add(New PageItem With {.intKind = 0, .rct = New RectangleF(sngL, sngTop, msngPrintW, sec.Height), .col = sec.BackColor})
            For Each ctl As ARControl In sec.Controls
                If Not ctl.Visible Then Continue For
                Dim rct As New RectangleF(sngL + ctl.Left, sngTop + ctl.Top, ctl.Width, ctl.Height)
                If TypeOf ctl Is Line Then
                    pg.mlstItem.Add(New PageItem With {.intKind = 2, .rct = rct})
                    Continue For
                End If
                If ctl.mcolBack.A > 0 Then pg.mlstItem.Add(New PageItem With {.intKind = 0, .rct = rct, .col = ctl.mcolBack})
                Dim itm As New PageItem With {.intKind = 1, .rct = rct, .strText = ctl.Text, .ctl = ctl}
                Dim txt As TextBox = TryCast(ctl, TextBox)
                If txt IsNot Nothing AndAlso txt.mstrSummaryType = "PageCount" Then
                    ' PageCount running over the report is the page number; not running it is the page count.
                    itm.intSummary = If(txt.SummaryRunning = SummaryRunning.None, 2, 1)
                End If
                pg.mlstItem.Add(itm)
            Next
        End Sub
    End Class

    Public Class Field
        Public Value As Object
    End Class

    Public Class FieldCollection
        Friend ReadOnly mdicField As New Dictionary(Of String, Field)

        Public Sub Add(ByVal name As String)
            mdicField(name) = New Field
        End Sub

        Default Public ReadOnly Property Item(ByVal name As String) As Field
            Get
                Return mdicField(name)
            End Get
        End Property
    End Class

    Public Class SectionCollection
        Friend ReadOnly mlstSection As New List(Of Section)

        Default Public ReadOnly Property Item(ByVal name As String) As Section
            Get
                Return fncFind(name)
            End Get
        End Property

        Friend Function fncFind(ByVal name As String) As Section
            Return mlstSection.FirstOrDefault(Function(s) s.mstrName = name)
        End Function
    End Class

#Region "Sections"
    Public Class Section
        Friend mstrName As String
        Private ReadOnly mlstControl As New List(Of ARControl)
        Public Visible As Boolean = True
        Public BackColor As Color = Color.Transparent
        Public Height As Single

        ''' <summary>The section's controls in layout order.</summary>
        Public ReadOnly Property Controls() As List(Of ARControl)
            Get
                Return mlstControl
            End Get
        End Property
    End Class

    Public Class PageHeader
        Inherits Section
    End Class

    Public Class PageFooter
        Inherits Section
    End Class

    Public Class Detail
        Inherits Section
        ''' <summary>Raised for every fetched record, after binding and before layout.</summary>
        Public Event Format(ByVal sender As Object, ByVal e As EventArgs)

        Friend Sub psbRaiseFormat()
            RaiseEvent Format(Me, EventArgs.Empty)
        End Sub
    End Class
#End Region

#Region "Controls"
    ''' <summary>A control of a section; position and size in inches from the section's top left.</summary>
    Public MustInherit Class ARControl
        Friend mstrName As String
        Friend mstrFontName As String
        Friend msngFontSize As Single
        Friend mblnBold As Boolean
        Friend mstrAlign As String
        Friend mcolBack As Color = Color.Transparent
        Public Text As String = ""
        Public Left As Single
        Public Top As Single
        Public Width As Single
        Public Height As Single
        Public Visible As Boolean = True
        Public DataField As String = ""
    End Class

    Public Class TextBox
        Inherits ARControl
        Friend mstrSummaryType As String = ""
        Public SummaryRunning As SummaryRunning = SummaryRunning.None
    End Class

    Public Class Label
        Inherits ARControl
    End Class

    ''' <summary>A line from (Left, Top) to (Left + Width, Top + Height).</summary>
    Public Class Line
        Inherits ARControl
    End Class
#End Region

#Region "Document"
    ''' <summary>One thing drawn on a page (inches): 0 a filled box, 1 a text, 2 a line.</summary>
    Friend Class PageItem
        Public intKind As Integer
        Public rct As RectangleF
        Public col As Color
        Public strText As String
        Public ctl As ARControl
        ''' <summary>1 the page number, 2 the page count, filled in when the pages are done.</summary>
        Public intSummary As Integer
    End Class

    ''' <summary>A drawn page: its Bitmap (100 dpi, drawn when first asked for) and the texts drawn on it, in drawing order.</summary>
    Public Class Page
        Friend ReadOnly mlstItem As New List(Of PageItem)
        Friend ReadOnly msngWidth As Single, msngHeight As Single
        Private mbmp As Bitmap
        Private ReadOnly mlstText As New List(Of String)

        Friend Sub New(ByVal sngWidth As Single, ByVal sngHeight As Single)
            msngWidth = sngWidth
            msngHeight = sngHeight
        End Sub

        Public ReadOnly Property Bitmap() As Bitmap
            Get
                If mbmp Is Nothing Then mbmp = fncRender(100)
                Return mbmp
            End Get
        End Property

        Public ReadOnly Property Texts() As List(Of String)
            Get
                Return mlstText
            End Get
        End Property

        Friend Sub psbFinish(ByVal intPage As Integer, ByVal intCount As Integer)
            For Each itm As PageItem In mlstItem
                If itm.intSummary = 1 Then itm.strText = CStr(intPage)
                If itm.intSummary = 2 Then itm.strText = CStr(intCount)
                If itm.intKind = 1 AndAlso itm.strText <> "" Then mlstText.Add(itm.strText)
            Next
        End Sub

        ''' <summary>Draws the page on a new white bitmap of sngDpi dots per inch.</summary>
        Friend Function fncRender(ByVal sngDpi As Single) As Bitmap
            Dim bmp As New Bitmap(CInt(msngWidth * sngDpi), CInt(msngHeight * sngDpi))
            bmp.SetResolution(sngDpi, sngDpi)
            Using g As Graphics = Graphics.FromImage(bmp), pen As New Pen(Color.Black, Math.Max(1, sngDpi / 100)), sf As New StringFormat(StringFormatFlags.NoWrap)
                g.Clear(Color.White)
                g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                sf.LineAlignment = StringAlignment.Center
                sf.Trimming = StringTrimming.None
                For Each itm As PageItem In mlstItem
                    Dim rct As New RectangleF(itm.rct.X * sngDpi, itm.rct.Y * sngDpi, itm.rct.Width * sngDpi, itm.rct.Height * sngDpi)
                    Select Case itm.intKind
                        Case 0
                            Using br As New SolidBrush(itm.col)
                                g.FillRectangle(br, rct)
                            End Using
                        Case 1
                            sf.Alignment = If(itm.ctl.mstrAlign = "Right", StringAlignment.Far, If(itm.ctl.mstrAlign = "Center", StringAlignment.Center, StringAlignment.Near))
                            Using fnt As New Font(itm.ctl.mstrFontName, itm.ctl.msngFontSize * sngDpi / 72, If(itm.ctl.mblnBold, FontStyle.Bold, FontStyle.Regular), GraphicsUnit.Pixel)
                                g.DrawString(itm.strText, fnt, Brushes.Black, rct, sf)
                            End Using
                        Case 2
                            g.DrawLine(pen, rct.Left, rct.Top, rct.Right, rct.Bottom)
                    End Select
                Next
            End Using
            Return bmp
        End Function
    End Class

    ''' <summary>The pages a run drew.</summary>
    Public Class Document
        Private ReadOnly mlstPage As New List(Of Page)

        Public ReadOnly Property Pages() As List(Of Page)
            Get
                Return mlstPage
            End Get
        End Property

        ''' <summary>
        ''' Prints every page on printer strPrinterName, the machine's default printer when empty. The paper
        ''' stays portrait: a landscape page is turned a quarter left onto it, as a driver would (Mono's CUPS
        ''' printing turns every page after the first once more when the job is set to landscape). A page
        ''' larger than the paper is shrunk to fit.
        ''' </summary>
        Public Sub Print(ByVal strPrinterName As String)
            Dim intP As Integer = 0
            Using pd As New System.Drawing.Printing.PrintDocument
                If strPrinterName <> "" Then pd.PrinterSettings.PrinterName = strPrinterName
                pd.DocumentName = "ActiveReports Document"
                pd.DefaultPageSettings.Landscape = False
                AddHandler pd.PrintPage,
                    Sub(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)
                        Dim pg As Page = mlstPage(intP)
                        Using bmp As Bitmap = pg.fncRender(200)
                            If bmp.Width > bmp.Height Then bmp.RotateFlip(RotateFlipType.Rotate270FlipNone)
                            ' The page unit is 1/100 inch, from the paper's corner once the hard margin is undone.
                            Dim sngW As Single = bmp.Width / 2.0F, sngH As Single = bmp.Height / 2.0F
                            Dim sngScale As Single = Math.Min(1.0F, Math.Min(e.PageBounds.Width / sngW, e.PageBounds.Height / sngH))
                            e.Graphics.DrawImage(bmp, New RectangleF(-e.PageSettings.HardMarginX, -e.PageSettings.HardMarginY, sngW * sngScale, sngH * sngScale))
                        End Using
                        intP += 1
                        e.HasMorePages = intP < mlstPage.Count
                    End Sub
                pd.Print()
            End Using
        End Sub
    End Class
#End Region

End Namespace

Namespace DataDynamics.ActiveReports.Viewer
    ''' <summary>Shows a Document's pages one under another, scrollable.</summary>
    Public Class Viewer
        Inherits UserControl
        Private mDocument As Document

        Public Sub New()
            Me.AutoScroll = True
            Me.BackColor = SystemColors.AppWorkspace
        End Sub

        Public Property Document() As Document
            Get
                Return mDocument
            End Get
            Set(ByVal value As Document)
                mDocument = value
                Me.Controls.Clear()
                If value Is Nothing Then Exit Property
                Dim intY As Integer = 10
                For Each pg As Page In value.Pages
                    Me.Controls.Add(New PictureBox With {.Image = pg.Bitmap, .Size = pg.Bitmap.Size, .Location = New Point(10, intY + Me.AutoScrollPosition.Y)})
                    intY += pg.Bitmap.Height + 10
                Next
            End Set
        End Property

        ''' <summary>Page Down / Page Up scroll by one screen.</summary>
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            Dim intStep As Integer = If(e.KeyCode = Keys.PageDown, 1, If(e.KeyCode = Keys.PageUp, -1, 0)) * Me.ClientSize.Height
            If intStep <> 0 Then Me.AutoScrollPosition = New Point(-Me.AutoScrollPosition.X, -Me.AutoScrollPosition.Y + intStep)
            MyBase.OnKeyDown(e)
        End Sub
    End Class
End Namespace

Namespace DataDynamics.ActiveReports.Export.Pdf
    ''' <summary>Writes a Document as a PDF file: one PDF page per report page, the page drawn at 200 dpi.</summary>
    Public Class PdfExport
        Public Sub Export(ByVal document As Document, ByVal filePath As String)
            Using pdf As New Global.PdfSharp.Pdf.PdfDocument
                For Each pg As Page In document.Pages
                    Dim pp As Global.PdfSharp.Pdf.PdfPage = pdf.AddPage()
                    pp.Width = Global.PdfSharp.Drawing.XUnit.FromInch(pg.msngWidth)
                    pp.Height = Global.PdfSharp.Drawing.XUnit.FromInch(pg.msngHeight)
                    Using bmp As Bitmap = pg.fncRender(200), ms As New MemoryStream
                        bmp.Save(ms, Imaging.ImageFormat.Png)
                        ms.Position = 0
                        Using img As Global.PdfSharp.Drawing.XImage = Global.PdfSharp.Drawing.XImage.FromStream(ms),
                              gfx As Global.PdfSharp.Drawing.XGraphics = Global.PdfSharp.Drawing.XGraphics.FromPdfPage(pp)
                            gfx.DrawImage(img, 0, 0, pp.Width.Point, pp.Height.Point)
                        End Using
                    End Using
                Next
                pdf.Save(filePath)
            End Using
        End Sub
    End Class
End Namespace
