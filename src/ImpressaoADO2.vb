' Builds a tabular PDF report from a SQL query and shows it in a modal viewer. Callers first run
' Clear, then register columns with ColunaAdd, each on a numbered printed line so that one record
' can span several lines, then call MontaImpressao. MontaImpressao runs the query, picks portrait
' or landscape A4 from the widest line, pads short lines and has PDFTable walk the records. For
' each record PDFTable may add a subtotal and a group heading, then Linha prints the cells and
' adds to the running sums that Totais prints later. The finished file is reopened to stamp the
' date and page numbering on every page, and Option Compare Text makes the string = and <> tests
' here ignore letter case.
Option Compare Text

Imports System.IO
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Imports CentralDranolix.Net

Public Class ImpressaoADO2
  ''' <summary>
  ''' Number of printed lines per record, which is also the highest index used in fLinhas; fLinhas
  ''' is indexed from 1 and index 0 stays unused.
  ''' </summary>
  Dim fQtdeLinhasPorRegistro As Integer = 0
  ''' <summary>
  ''' Index of the last column in fColunas; Clear sets it to -1 so the first ColunaAdd fills index
  ''' 0, where every loop over fColunas starts.
  ''' </summary>
  Dim mContColuna As Integer
  Dim fColunas() As ImpressaoAdoColunas
  Dim fLinhas() As ImpressaoAdoLinhas
  ''' <summary>
  ''' Running sums per column, with the same index as fColunas; only ExibeTotal columns ever grow,
  ''' and the subtotal is zeroed at each group change.
  ''' </summary>
  Dim fSomaSubTotal() As Decimal
  Dim fSomaTotal() As Decimal
  Dim fArquivo As String
  Dim fs As FileStream

  Dim fPDF As New iTextSharp.text.Document
  Dim fPDFWriter As PdfWriter
  ''' <summary>
  ''' 5 mm margins converted to points (about 14.17 pt), used on every side of the page.
  ''' </summary>
  Dim fMargemSuperiorInferior As Single = Utilities.MillimetersToPoints(5)
  Dim fMargemEsquerdaDireita As Single = Utilities.MillimetersToPoints(5)
  ''' <summary>
  ''' Page height and width for the current run; MontaImpressao swaps them for landscape.
  ''' </summary>
  Dim fAltura As Single
  Dim fLargura As Single
  ''' <summary>
  ''' Usable table width in points: the page width minus both side margins.
  ''' </summary>
  Dim fWidthMaxTable As Single
  Dim fFontSize As Single = 8
  Dim fFont As Font = FontFactory.GetFont("Arial", fFontSize, Font.NORMAL, BaseColor.BLACK)
  Dim fFontHeader As Font = FontFactory.GetFont("Arial", fFontSize, Font.BOLD, BaseColor.BLACK)
  Dim fFontTitulo As Font = FontFactory.GetFont("Arial", fFontSize + 2, Font.BOLD, BaseColor.BLUE)
  Dim fFontAgrupamento As Font = FontFactory.GetFont("Arial", fFontSize, Font.BOLD, BaseColor.BLUE)

  Dim fRelatorioTitulo As String
  Dim fTblSelect As New Recordset
  Dim fTemAgrupamento As Boolean
  Dim fTemTotais As Boolean
  Dim fContRegSubTotal As Long
  ''' <summary>
  ''' Shading toggle for record rows: 1 gives WhiteSmoke and 0 gives white; it flips after each
  ''' record and is not reset between runs.
  ''' </summary>
  Dim fBackColor As Byte = 1

  ''' <summary>
  ''' Resets the column layout and flags before a new set of ColunaAdd calls; ColunaAdd resizes the
  ''' sums again and PDFTable zeroes them.
  ''' </summary>
  Sub Clear()
    fColunas = Nothing
    fLinhas = Nothing
    fSomaTotal = Nothing
    fSomaSubTotal = Nothing
    mContColuna = -1
    fQtdeLinhasPorRegistro = 0
    fTemAgrupamento = False
    fTemTotais = False
  End Sub

  Sub ColunaAdd(byDescricao As String, byDBCampo As String, Optional byTamanhoMilimetros As Single = 0, Optional byAlinhamento As ContentAlignment = ContentAlignment.TopLeft, _
                           Optional byFormat As String = "", Optional byExibeTotal As Boolean = False, Optional byAgrupamento As Boolean = False, Optional byLinha As Integer = 1)

    ' Only the slot for byLinha is created here, so a record's lines must first be used in the
    ' order 1, 2, 3 for every fLinhas entry to exist.
    If fQtdeLinhasPorRegistro < byLinha Then
      fQtdeLinhasPorRegistro = byLinha
      ReDim Preserve fLinhas(fQtdeLinhasPorRegistro)
      fLinhas(fQtdeLinhasPorRegistro) = New ImpressaoAdoLinhas
    End If

    mContColuna = mContColuna + 1

    ' Columns are appended, so registration order is the left-to-right order of the columns on
    ' their line.
    ReDim Preserve fColunas(mContColuna)
    fColunas(mContColuna) = New ImpressaoAdoColunas
    fColunas(mContColuna).Descricao = byDescricao
    fColunas(mContColuna).DBCampo = byDBCampo
    ' Width is kept in points; a width of 0 mm gives a 0-point column.
    fColunas(mContColuna).Width = Utilities.MillimetersToPoints(byTamanhoMilimetros)
    fColunas(mContColuna).Alinhamento = byAlinhamento
    fColunas(mContColuna).Format = byFormat
    fColunas(mContColuna).ExibeTotal = byExibeTotal
    fColunas(mContColuna).Agrupamento = byAgrupamento
    fColunas(mContColuna).Linha = byLinha

    ' The sum arrays grow in step with fColunas so that every column index has a slot.
    ReDim Preserve fSomaSubTotal(mContColuna)
    ReDim Preserve fSomaTotal(mContColuna)

    ' The line's ImpressaoAdoLinhas records the width; its ColunasWidth, ColunasQuantidade and
    ' ColunasWidthTotal later size the nested PDF tables for that line.
    fLinhas(byLinha).AdicionaColuna(fColunas(mContColuna).Width)

    ' Once any column groups or totals, the flag stays True until Clear.
    If byAgrupamento And fTemAgrupamento = False Then fTemAgrupamento = True
    If byExibeTotal And fTemTotais = False Then fTemTotais = True
  End Sub

  ''' <summary>
  ''' Returns the largest summed width among the lines, in points, or 0 when no line exists;
  ''' MontaImpressao compares it with the A4 width to pick the orientation.
  ''' </summary>
  Function RetornaWidthMaiorLinha() As Single
    Dim vLop As Integer
    Dim vLar As Single

    For vLop = 1 To fQtdeLinhasPorRegistro
      If vLar < fLinhas(vLop).ColunasWidthTotal Then vLar = fLinhas(vLop).ColunasWidthTotal
    Next

    Return vLar
  End Function

  ''' <summary>
  ''' Adds a blank column with no field to each line narrower than the table, so every nested line
  ''' table spans the full fWidthMaxTable; e.g. a 400 pt line in a 566.65 pt portrait table gets a
  ''' 166.65 pt blank column. It must run after fWidthMaxTable is set.
  ''' </summary>
  Sub AtribuiColunaEmBranco()
    Dim vLop As Integer

    For vLop = 1 To fQtdeLinhasPorRegistro
      ' The gap goes through PointsToMillimeters because ColunaAdd takes millimetres and converts
      ' them back to points.
      If fLinhas(vLop).ColunasWidthTotal < fWidthMaxTable Then ColunaAdd(" ", "", Utilities.PointsToMillimeters(fWidthMaxTable - fLinhas(vLop).ColunasWidthTotal), ContentAlignment.TopLeft, "", False, False, vLop)
    Next
  End Sub

  ''' <summary>
  ''' Runs the query, lays out and writes the PDF, stamps page numbers and shows the result; columns
  ''' must already be registered, since the orientation and the padding come from them.
  ''' </summary>
  Sub MontaImpressao(bySelect As String, byTitulo As String, Optional byBase As String = "GERAL")

    PAFNFCe.Open(bySelect, fTblSelect, "Comanda")

    ' An empty result only shows a message; no file is written and the viewer is not opened.
    If fTblSelect.EOF Then
      MsgBox("Nenhum registro encontrado!", vbInformation, "Mensagem")
      Exit Sub
    End If

    ' Uses landscape when the widest line plus both margins exceeds the 595 pt A4 portrait width:
    ' e.g. columns totalling 200 mm give 566.93 + 28.35 = 595.28 pt, so the page is turned and the
    ' table becomes 842 − 28.35 = 813.65 pt wide.
    If RetornaWidthMaiorLinha() + (fMargemEsquerdaDireita * 2) > PageSize.A4.Width Then
      fAltura = PageSize.A4.Width
      fLargura = PageSize.A4.Height
    Else
      fAltura = PageSize.A4.Height
      fLargura = PageSize.A4.Width
    End If

    fWidthMaxTable = fLargura - (fMargemEsquerdaDireita * 2)

    ' Padding must follow the fWidthMaxTable calculation and come before PDFTable, whose line
    ' tables are all laid out at that width.
    AtribuiColunaEmBranco()

    fRelatorioTitulo = byTitulo

    If System.IO.Directory.Exists("C:\CompumateSmartPDV") = False Then
      System.IO.Directory.CreateDirectory("C:\CompumateSmartPDV")
    End If

    fArquivo = "C:\CompumateSmartPDV\ImpressaoCCS.pdf"

    ' Closes any stream an earlier run left open before the .tmp file is recreated.
    If fs IsNot Nothing Then fs.Close()

    ' The first pass goes to a .tmp file because the total page count needed for the "Página x de
    ' y" stamp is only known once the document is closed.
    fs = New FileStream(fArquivo & ".tmp", FileMode.Create)

    fPDF = New Document(New Rectangle(fLargura, fAltura), fMargemEsquerdaDireita, fMargemEsquerdaDireita, fMargemSuperiorInferior, fMargemSuperiorInferior)
    fPDFWriter = PdfWriter.GetInstance(fPDF, fs)
    fPDF.Open()

    PDFTable()

    ' Closing the document completes the PDF; the stream is then closed so that PdfReader can
    ' reopen the file.
    fPDF.Close()
    fs.Close()

    ' The date and time use VB's default Date-to-String conversion and are fixed once for all
    ' pages.
    Dim vStrData As String = Today & " " & TimeOfDay
    Dim vPdfReader As New PdfReader(fArquivo & ".tmp")

    Using vFileStream As New FileStream(fArquivo, FileMode.Create, FileAccess.Write, FileShare.None)
      Using vPdfStamper As New PdfStamper(vPdfReader, vFileStream)
        Dim vPageCount As Integer = vPdfReader.NumberOfPages
        For vPageIndex As Integer = 1 To vPageCount
          ' The text is right-aligned at the top right: x is the right margin edge and y lies 9 pt
          ' below the top margin line, drawn over the page content.
          iTextSharp.text.pdf.ColumnText.ShowTextAligned(vPdfStamper.GetOverContent(vPageIndex), iTextSharp.text.Element.ALIGN_RIGHT,
                                                         New Phrase(String.Format("Data: " & vStrData & "   Página: {0} de {1}", vPageIndex, vPageCount), fFont),
                                                         fLargura - fMargemEsquerdaDireita, fAltura - fMargemSuperiorInferior - 9, 0)
        Next
      End Using
    End Using

    ' The reader holds the .tmp file open, so it is closed before the delete below.
    vPdfReader.Close()

    If File.Exists(fArquivo & ".tmp") Then System.IO.File.Delete(fArquivo & ".tmp")

    ' The finished file opens in a modal viewer; the form and the loaded document are disposed
    ' only after the user closes it.
    Dim frm As New frmPDF
    Dim pdfDocument As PdfiumViewer.PdfDocument = PdfiumViewer.PdfDocument.Load(fArquivo)

    frm.Text = byTitulo
    frm.PdfViewer1.Document = pdfDocument
    frm.PdfViewer1.DefaultPrintMode = PdfiumViewer.PdfPrintMode.CutMargin
    frm.WindowState = FormWindowState.Maximized

    frm.ShowDialog()
    frm.Dispose()
    pdfDocument.Dispose()

  End Sub

  ''' <summary>
  ''' Builds the whole report as one single-column outer table whose cells are the nested header,
  ''' group, record and total tables, then adds it to the open document. Records must arrive sorted
  ''' by the group columns, because a group change is detected only against the previous record.
  ''' </summary>
  Sub PDFTable()
    Dim vPDFTable As PdfPTable
    Dim vPDFTableCell As PdfPCell
    Dim vLinhaValor As String = ""
    Dim vLinhaValorAnterior As String = "*-+./*--/***"
    Dim vStrAgrupamento As String = ""

    vPDFTable = New PdfPTable(1)
    vPDFTable.TotalWidth = fWidthMaxTable
    vPDFTable.LockedWidth = True
    vPDFTable.SetWidths({fWidthMaxTable})
    vPDFTable.HorizontalAlignment = Element.ALIGN_LEFT
    ' The first row, which is the header added at the first record, repeats at the top of every
    ' page.
    vPDFTable.HeaderRows = 1

    vPDFTable.DefaultCell.Border = Rectangle.NO_BORDER

    ' The record count for the current group restarts with each run.
    fContRegSubTotal = 0
    ' The sums start at zero for every report, also when MontaImpressao runs again without Clear.
    ReDim fSomaSubTotal(mContColuna)
    ReDim fSomaTotal(mContColuna)

    fTblSelect.MoveFirst()
    While fTblSelect.EOF = False
      ' The header is added only when AbsolutePosition is 0, which the code takes as the first
      ' record, so the header becomes the repeated row.
      If fTblSelect.AbsolutePosition = 0 Then
        vPDFTableCell = New PdfPCell(Cabecalho())
        vPDFTableCell.Border = Rectangle.NO_BORDER
        vPDFTable.AddCell(vPDFTableCell)
      End If

      If fTemAgrupamento Then
        ' Rebuilds the group label from every Agrupamento column; e.g. columns "Setor" and "Caixa"
        ' with values 3 and 1 give "Setor: 3 - Caixa: 1", and a blank Descricao leaves only the
        ' value.
        vStrAgrupamento = ""

        For vLop As Integer = 0 To UBound(fColunas, 1)
          If fColunas(vLop).Agrupamento Then
            If vStrAgrupamento <> "" Then
              vStrAgrupamento += " - "
            End If

            vLinhaValor = fTblSelect.Fields(fColunas(vLop).DBCampo)

            If fColunas(vLop).Format <> "" Then
              ' A "DD/MM/YYYY" format, matched without regard to case, formats the value as a date
              ' and blanks anything that is not a date; any other format is applied to the value
              ' as a Decimal.
              If UCase(fColunas(vLop).Format) = "DD/MM/YYYY" Then
                If IsDate(vLinhaValor) Then
                  vLinhaValor = Format(CDate(vLinhaValor), fColunas(vLop).Format)
                Else
                  vLinhaValor = ""
                End If
              Else
                vLinhaValor = Format(CDec(glCommander.ValNull(vLinhaValor, "**")), fColunas(vLop).Format)
              End If
            End If

            If fColunas(vLop).Descricao <> "" Then
              vStrAgrupamento += fColunas(vLop).Descricao & ": "
            End If

            vStrAgrupamento += vLinhaValor
          End If
        Next

        If vStrAgrupamento <> vLinhaValorAnterior Then
          ' The subtotal that closes the previous group is added before this record's Linha call,
          ' so the new record's value is not yet in fSomaSubTotal; nothing is added at the first
          ' record.
          If fTemTotais And fTblSelect.AbsolutePosition <> 0 Then
            vPDFTableCell = New PdfPCell(Totais(False))
            vPDFTableCell.Border = Rectangle.NO_BORDER
            vPDFTable.AddCell(vPDFTableCell)

            For vLop As Integer = 0 To UBound(fSomaSubTotal, 1)
              fSomaSubTotal(vLop) = 0
            Next
          End If


          vPDFTableCell = New PdfPCell(Agrupamento(vStrAgrupamento))
          vPDFTableCell.Border = Rectangle.NO_BORDER
          vPDFTable.AddCell(vPDFTableCell)
          vLinhaValorAnterior = vStrAgrupamento
          ' Reset here and incremented just below, so the count in the next subtotal includes the
          ' group's first record.
          fContRegSubTotal = 0
        End If
      End If

      fContRegSubTotal += 1

      vPDFTableCell = New PdfPCell(Linha())
      vPDFTableCell.Border = Rectangle.NO_BORDER
      vPDFTable.AddCell(vPDFTableCell)

      ' Alternates the shading for the next record; Linha reads it for every cell of that record.
      If fBackColor = 0 Then
        fBackColor = 1
      Else
        fBackColor = 0
      End If

      fTblSelect.MoveNext()
    End While

    ' The last group's subtotal is added after the loop because no later group change triggers it.
    If fTemTotais Then
      If fTemAgrupamento Then
        vPDFTableCell = New PdfPCell(Totais(False))
        vPDFTableCell.Border = Rectangle.NO_BORDER
        vPDFTable.AddCell(vPDFTableCell)
      End If
    End If

    ' The grand total block is always added; without ExibeTotal columns it holds only the record
    ' count.
    vPDFTableCell = New PdfPCell(Totais(True))
    vPDFTableCell.Border = Rectangle.NO_BORDER
    vPDFTable.AddCell(vPDFTableCell)

    fPDF.Add(vPDFTable)
  End Sub

  ''' <summary>
  ''' Builds the header block repeated on each page: the company document and name from a separate
  ''' query, the report title, then one caption row per printed line.
  ''' </summary>
  Function Cabecalho() As PdfPTable
    Dim vPDFTableHeader As PdfPTable
    Dim vPDFTableHeaderCell As PdfPCell

    vPDFTableHeader = New PdfPTable(1)
    vPDFTableHeader.TotalWidth = fWidthMaxTable
    vPDFTableHeader.LockedWidth = True
    vPDFTableHeader.SetWidths({fWidthMaxTable})

    Dim vTblSelect As New Recordset
    PAFNFCe.Open("SELECT RazaoSocial, Documento FROM CRP0001..Filial WHERE Codigo IN (SELECT Codigo FROM GERAL..Empresa)", vTblSelect, "CRP0001..Filial")

    ' The company line uses the first row of the query and is left out when the query returns no
    ' row.
    If vTblSelect.EOF = False Then
      vPDFTableHeaderCell = New PdfPCell(New Phrase(vTblSelect.Fields("Documento") & " - " & vTblSelect.Fields("RazaoSocial"), fFont))
      vPDFTableHeaderCell.HorizontalAlignment = Element.ALIGN_LEFT
      vPDFTableHeaderCell.VerticalAlignment = Element.ALIGN_MIDDLE
      vPDFTableHeaderCell.Border = Rectangle.NO_BORDER

      vPDFTableHeader.AddCell(vPDFTableHeaderCell)
    End If

    vPDFTableHeaderCell = New PdfPCell(New Phrase(fRelatorioTitulo, fFontTitulo))
    vPDFTableHeaderCell.HorizontalAlignment = Element.ALIGN_CENTER
    vPDFTableHeaderCell.VerticalAlignment = Element.ALIGN_MIDDLE
    vPDFTableHeaderCell.Border = Rectangle.NO_BORDER

    vPDFTableHeader.AddCell(vPDFTableHeaderCell)

    For vLop As Integer = 1 To fQtdeLinhasPorRegistro
      vPDFTableHeaderCell = New PdfPCell(CabecalhoLinha(vLop))
      vPDFTableHeaderCell.Border = Rectangle.NO_BORDER
      vPDFTableHeader.AddCell(vPDFTableHeaderCell)
    Next

    Return vPDFTableHeader
  End Function

  ''' <summary>
  ''' Builds the caption row for one printed line from that line's column count and widths, so each
  ''' caption sits above its values in Linha.
  ''' </summary>
  Function CabecalhoLinha(byLinha As Integer) As PdfPTable
    Dim vPDFTableHeaderLinha As PdfPTable
    Dim vPDFTableHeaderCell As PdfPCell
    Dim vAlinhamentoHorizontal As Byte = 0
    Dim vAlinhamentoVertical As Byte = 0

    vPDFTableHeaderLinha = New PdfPTable(fLinhas(byLinha).ColunasQuantidade)
    vPDFTableHeaderLinha.DefaultCell.Border = Rectangle.NO_BORDER

    vPDFTableHeaderLinha.TotalWidth = fWidthMaxTable
    vPDFTableHeaderLinha.LockedWidth = True
    vPDFTableHeaderLinha.SetWidths(fLinhas(byLinha).ColunasWidth)

    For vLop As Integer = 0 To UBound(fColunas, 1)
      If (fColunas(vLop).Linha = byLinha) Then

        ' ContentAlignment is split into an iText horizontal alignment from its column part and a
        ' vertical one from its row part; e.g. MiddleRight gives ALIGN_RIGHT and ALIGN_MIDDLE.
        Select Case fColunas(vLop).Alinhamento

          Case ContentAlignment.BottomLeft, ContentAlignment.MiddleLeft, ContentAlignment.TopLeft
            vAlinhamentoHorizontal = Element.ALIGN_LEFT

          Case ContentAlignment.BottomCenter, ContentAlignment.MiddleCenter, ContentAlignment.TopCenter
            vAlinhamentoHorizontal = Element.ALIGN_CENTER

          Case ContentAlignment.BottomRight, ContentAlignment.MiddleRight, ContentAlignment.TopRight
            vAlinhamentoHorizontal = Element.ALIGN_RIGHT

        End Select

        Select Case fColunas(vLop).Alinhamento
          Case ContentAlignment.TopLeft, ContentAlignment.TopCenter, ContentAlignment.TopRight
            vAlinhamentoVertical = Element.ALIGN_TOP

          Case ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter, ContentAlignment.MiddleRight
            vAlinhamentoVertical = Element.ALIGN_MIDDLE

          Case ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight
            vAlinhamentoVertical = Element.ALIGN_BOTTOM

        End Select

        vPDFTableHeaderCell = New PdfPCell(New Phrase(fColunas(vLop).Descricao, fFontHeader))
        vPDFTableHeaderCell.HorizontalAlignment = vAlinhamentoHorizontal
        vPDFTableHeaderCell.VerticalAlignment = vAlinhamentoVertical
        ' Captions are bold on light gray and keep the default cell border.
        vPDFTableHeaderCell.BackgroundColor = BaseColor.LightGray

        vPDFTableHeaderLinha.AddCell(vPDFTableHeaderCell)
      End If
    Next

    Return vPDFTableHeaderLinha
  End Function

  ''' <summary>
  ''' Wraps the group label in a one-cell table in bold blue; PDFTable adds it whenever the label
  ''' changes.
  ''' </summary>
  Function Agrupamento(byConteudo) As PdfPTable
    Dim vPDFTableCabecalho As PdfPTable
    Dim vPDFTableCelCabecalho As PdfPCell

    vPDFTableCabecalho = New PdfPTable(1)

    vPDFTableCabecalho.SetWidths({fWidthMaxTable})

    vPDFTableCelCabecalho = New PdfPCell(New Phrase(byConteudo, fFontAgrupamento))
    vPDFTableCelCabecalho.HorizontalAlignment = Element.ALIGN_LEFT
    vPDFTableCelCabecalho.VerticalAlignment = Element.ALIGN_MIDDLE
    vPDFTableCelCabecalho.Border = Rectangle.NO_BORDER

    vPDFTableCabecalho.AddCell(vPDFTableCelCabecalho)

    Return vPDFTableCabecalho
  End Function

  ''' <summary>
  ''' Builds one record's block, a nested table for each printed line with nonzero width, filled
  ''' from the current recordset row. It also adds ExibeTotal values to the running sums, so it must
  ''' run exactly once per record.
  ''' </summary>
  Function Linha() As PdfPTable
    Dim vPDFTableCell As PdfPCell
    Dim vPDFTableLinha As PdfPTable
    Dim vPDFTableLinhaColunas As PdfPTable
    Dim vAlinhamentoHorizontal As Byte = 0
    Dim vAlinhamentoVertical As Byte = 0
    Dim vLinhaValor As String

    vPDFTableLinha = New PdfPTable(1)
    vPDFTableLinha.SetWidths({fWidthMaxTable})

    ' Starts at 1 because index 0 of fLinhas is unused.
    For vLop1 As Integer = 1 To UBound(fLinhas, 1)
      If fLinhas(vLop1).ColunasWidthTotal > 0 Then
        vPDFTableLinhaColunas = New PdfPTable(fLinhas(vLop1).ColunasQuantidade)
        vPDFTableLinhaColunas.SetWidths(fLinhas(vLop1).ColunasWidth)

        For vLop As Integer = 0 To UBound(fColunas, 1)
          If (fColunas(vLop).Linha = vLop1) Then

            Select Case fColunas(vLop).Alinhamento

              Case ContentAlignment.BottomLeft, ContentAlignment.MiddleLeft, ContentAlignment.TopLeft
                vAlinhamentoHorizontal = Element.ALIGN_LEFT

              Case ContentAlignment.BottomCenter, ContentAlignment.MiddleCenter, ContentAlignment.TopCenter
                vAlinhamentoHorizontal = Element.ALIGN_CENTER

              Case ContentAlignment.BottomRight, ContentAlignment.MiddleRight, ContentAlignment.TopRight
                vAlinhamentoHorizontal = Element.ALIGN_RIGHT

            End Select

            Select Case fColunas(vLop).Alinhamento
              Case ContentAlignment.TopLeft, ContentAlignment.TopCenter, ContentAlignment.TopRight
                vAlinhamentoVertical = Element.ALIGN_TOP

              Case ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter, ContentAlignment.MiddleRight
                vAlinhamentoVertical = Element.ALIGN_MIDDLE

              Case ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight
                vAlinhamentoVertical = Element.ALIGN_BOTTOM

            End Select

            ' Padding columns have no field, so they print empty.
            If Trim(fColunas(vLop).DBCampo) = "" Then
              vLinhaValor = ""
            Else
              vLinhaValor = fTblSelect.Fields(fColunas(vLop).DBCampo)

              If fColunas(vLop).Format <> "" Then
                If UCase(fColunas(vLop).Format) = "DD/MM/YYYY" Then
                  If IsDate(vLinhaValor) Then
                    vLinhaValor = Format(CDate(vLinhaValor), fColunas(vLop).Format)
                  Else
                    vLinhaValor = ""
                  End If
                Else
                  vLinhaValor = Format(CDec(glCommander.ValNull(vLinhaValor, "**")), fColunas(vLop).Format)
                End If
              End If
            End If

            vPDFTableCell = New PdfPCell(New Phrase(vLinhaValor, fFont))
            vPDFTableCell.HorizontalAlignment = vAlinhamentoHorizontal
            vPDFTableCell.VerticalAlignment = vAlinhamentoVertical

            ' All cells of one record share a shade, taken from fBackColor.
            If fBackColor = 0 Then
              vPDFTableCell.BackgroundColor = BaseColor.WHITE
            Else
              vPDFTableCell.BackgroundColor = New BaseColor(System.Drawing.Color.WhiteSmoke)
            End If

            vPDFTableCell.Border = Rectangle.NO_BORDER

            vPDFTableLinhaColunas.AddCell(vPDFTableCell)

            ' Sums use the raw field value, not the formatted text, and subtotals accumulate only
            ' when grouping is on.
            If fColunas(vLop).ExibeTotal Then
              fSomaTotal(vLop) = fSomaTotal(vLop) + glCommander.ValNull(fTblSelect.Fields(fColunas(vLop).DBCampo), "**")
              If fTemAgrupamento Then fSomaSubTotal(vLop) = fSomaSubTotal(vLop) + glCommander.ValNull(fTblSelect.Fields(fColunas(vLop).DBCampo), "**")
            End If
          End If
        Next

        vPDFTableCell = New PdfPCell(vPDFTableLinhaColunas)
        vPDFTableCell.Border = Rectangle.NO_BORDER
        vPDFTableLinha.AddCell(vPDFTableCell)
      End If
    Next

    Return vPDFTableLinha
  End Function

  ''' <summary>
  ''' Builds a total block: for each printed line, a table with the same widths as the record rows,
  ''' holding a label before the first summed column and the formatted sums under their columns.
  ''' byTotalGeral picks the grand sums and adds the record count; otherwise it shows the subtotals,
  ''' labelled with fContRegSubTotal.
  ''' </summary>
  Function Totais(Optional byTotalGeral As Boolean = True) As PdfPTable
    Dim vPDFTableTotAgrupa As PdfPTable
    Dim vPDFTableTot As PdfPTable
    Dim vPDFTableTotCell As PdfPCell
    Dim vAlinhamentoHorizontal As Byte = 0
    Dim vAlinhamentoVertical As Byte = 0
    Dim vTotaliza As Boolean = False
    Dim vStrTotal As String

    vPDFTableTotAgrupa = New PdfPTable(1)
    vPDFTableTotAgrupa.SetWidths({fWidthMaxTable})

    Dim vColSpan As Integer
    If fTemTotais Then
      For vLop0 As Integer = 1 To UBound(fLinhas, 1)
        If fLinhas(vLop0).ColunasWidthTotal > 0 Then
          vPDFTableTot = New PdfPTable(fLinhas(vLop0).ColunasQuantidade)
          vPDFTableTot.SetWidths(fLinhas(vLop0).ColunasWidth)

          ' vColSpan counts the columns of this line up to and including the current one.
          vColSpan = 0
          For vLop As Integer = 0 To UBound(fColunas, 1)
            If (fColunas(vLop).Linha = vLop0) Then
              vColSpan += 1
              If fColunas(vLop).ExibeTotal Then
                ' The label is added once per call, since vTotaliza is not reset between lines. It
                ' spans the columns before the first summed column: with A, B, C (summed) and D on
                ' a line, vColSpan is 3 at C, so the label spans A and B, C gets its sum and D
                ' gets a blank cell.
                If vTotaliza = False Then
                  If byTotalGeral Then
                    If fTemAgrupamento Then vStrTotal = "Total Geral" Else vStrTotal = "Total"
                  Else
                    vStrTotal = "Sub Total (" & fContRegSubTotal & ")"
                  End If

                  vPDFTableTotCell = New PdfPCell(New Phrase(vStrTotal, fFontHeader))
                  vPDFTableTotCell.Colspan = vColSpan - 1
                  vPDFTableTotCell.HorizontalAlignment = Element.ALIGN_RIGHT
                  vPDFTableTotCell.VerticalAlignment = Element.ALIGN_MIDDLE
                  vPDFTableTotCell.Border = Rectangle.NO_BORDER
                  vPDFTableTot.AddCell(vPDFTableTotCell)
                  vTotaliza = True
                End If

                Select Case fColunas(vLop).Alinhamento
                  Case ContentAlignment.BottomLeft, ContentAlignment.MiddleLeft, ContentAlignment.TopLeft
                    vAlinhamentoHorizontal = Element.ALIGN_LEFT

                  Case ContentAlignment.BottomCenter, ContentAlignment.MiddleCenter, ContentAlignment.TopCenter
                    vAlinhamentoHorizontal = Element.ALIGN_CENTER

                  Case ContentAlignment.BottomRight, ContentAlignment.MiddleRight, ContentAlignment.TopRight
                    vAlinhamentoHorizontal = Element.ALIGN_RIGHT

                End Select

                Select Case fColunas(vLop).Alinhamento
                  Case ContentAlignment.TopLeft, ContentAlignment.TopCenter, ContentAlignment.TopRight
                    vAlinhamentoVertical = Element.ALIGN_TOP

                  Case ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter, ContentAlignment.MiddleRight
                    vAlinhamentoVertical = Element.ALIGN_MIDDLE

                  Case ContentAlignment.BottomLeft, ContentAlignment.BottomCenter, ContentAlignment.BottomRight
                    vAlinhamentoVertical = Element.ALIGN_BOTTOM

                End Select
                ' The Decimal sum is converted to text and then formatted the same way as a row
                ' value.
                If byTotalGeral Then
                  vStrTotal = fSomaTotal(vLop)
                Else
                  vStrTotal = fSomaSubTotal(vLop)
                End If

                If fColunas(vLop).Format <> "" Then
                  If UCase(fColunas(vLop).Format) = "DD/MM/YYYY" Then
                    If IsDate(vStrTotal) Then
                      vStrTotal = Format(CDate(vStrTotal), fColunas(vLop).Format)
                    Else
                      vStrTotal = ""
                    End If
                  Else
                    vStrTotal = Format(CDec(glCommander.ValNull(vStrTotal, "**")), fColunas(vLop).Format)
                  End If
                End If

                ' Sum cells keep the default cell border, unlike the label and blank cells.
                vPDFTableTotCell = New PdfPCell(New Phrase(vStrTotal, fFontHeader))
                vPDFTableTotCell.HorizontalAlignment = vAlinhamentoHorizontal
                vPDFTableTotCell.VerticalAlignment = vAlinhamentoVertical

                vPDFTableTot.AddCell(vPDFTableTotCell)
              Else
                ' Unsummed columns after the label get an empty cell; those before it add no cell,
                ' because the label's span covers them.
                If vTotaliza Then
                  vPDFTableTotCell = New PdfPCell(New Phrase("", fFontHeader))
                  vPDFTableTotCell.Border = Rectangle.NO_BORDER
                  vPDFTableTot.AddCell(vPDFTableTotCell)
                End If
              End If
            End If
          Next

          vPDFTableTotCell = New PdfPCell(vPDFTableTot)
          vPDFTableTotCell.Border = Rectangle.NO_BORDER
          vPDFTableTotAgrupa.AddCell(vPDFTableTotCell)
        End If
      Next
    End If

    If byTotalGeral Then
      ' RecordCount counts the whole query result, not one group.
      vPDFTableTotCell = New PdfPCell(New Phrase("Total de Registros: " & fTblSelect.RecordCount, fFontHeader))
      vPDFTableTotCell.HorizontalAlignment = Element.ALIGN_LEFT
      vPDFTableTotCell.VerticalAlignment = Element.ALIGN_MIDDLE
      vPDFTableTotCell.Border = Rectangle.NO_BORDER

      vPDFTableTotAgrupa.AddCell(vPDFTableTotCell)
    End If

    Return vPDFTableTotAgrupa

  End Function

End Class
