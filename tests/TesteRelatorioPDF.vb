''' <summary>
''' Builds a report over MovimentoNFE joined with Movimento, grouped by day with a summed value
''' column, and shows it as a PDF. The grouped test builds it twice with one object and reads the
''' page count from the viewer form Dialogos receives. It then extracts the PDF text with pdftotext
''' to check the heading, day groups, subtotals, grand total, record count and page footer. The
''' empty test deletes the PDF first and expects only the no-records message and no file.
''' </summary>
Public Class TesteRelatorioPDF

    Private Const NOTAS As String = "SELECT MovimentoNFE.DataNFE, MovimentoNFE.NotaNFE, Movimento.ValorNota FROM MovimentoNFE INNER JOIN Movimento ON Movimento.Controle = MovimentoNFE.Controle"

    Private Shared Function Relatorio() As ImpressaoADO2
        Dim vRelatorio As New ImpressaoADO2
        vRelatorio.Clear()
        ' Only Dia sets the seventh argument and only Valor the sixth; the expected text has
        ' per-day groups and value totals.
        vRelatorio.ColunaAdd("Dia", "DataNFE", 30, ContentAlignment.TopLeft, "dd/MM/yyyy", False, True)
        vRelatorio.ColunaAdd("Nota", "NotaNFE", 30)
        vRelatorio.ColunaAdd("Valor", "ValorNota", 30, ContentAlignment.TopRight, "#,##0.00", True)
        Return vRelatorio
    End Function

    <Fact>
    Public Sub MontaORelatorioAgrupadoComTotaisEMostraNoVisualizador()
        Preparar()
        Dim vPaginas As Integer
        ' Montado duas vezes pelo mesmo objeto: o segundo relatório soma só os seus registros.
        Dim vRelatorio As ImpressaoADO2 = Relatorio()
        Dim vTextos = Dialogos(Sub()
                                   vRelatorio.MontaImpressao(NOTAS & " ORDER BY DataNFE, NotaNFE", "Notas por dia")
                                   vRelatorio.MontaImpressao(NOTAS & " ORDER BY DataNFE, NotaNFE", "Notas por dia")
                               End Sub,
                               Sub(f) vPaginas = CType(Controle(f, "PdfViewer1"), PdfiumViewer.PdfViewer).Document.PageCount)
        Assert.Empty(vTextos)
        ' One page even though the same object built the report twice.
        Assert.Equal(1, vPaginas)

        Dim vTexto As String = Process.Start(New ProcessStartInfo("pdftotext", "-layout ""C:\CompumateSmartPDV\ImpressaoCCS.pdf"" -") With {.UseShellExecute = False, .RedirectStandardOutput = True}).StandardOutput.ReadToEnd()
        For Each vEsperado As String In {"11.444.777/0001-61 - RESTAURANTE EXEMPLO LTDA", "Notas por dia", "Dia: " & Format(Today.AddDays(-1), "dd/MM/yyyy"),
                                          "Sub Total (3)", "105,90", "Dia: " & Format(Today, "dd/MM/yyyy"), "Sub Total (1)", "Total Geral", "225,90", "Total de Registros: 4", "Página: 1 de 1"}
            Assert.Contains(vEsperado, vTexto)
        Next
    End Sub

    <Fact>
    Public Sub SemRegistrosNadaEGerado()
        Preparar()
        ' Deleting first ensures a PDF found afterwards could only come from this run.
        File.Delete("C:\CompumateSmartPDV\ImpressaoCCS.pdf")
        Assert.Equal({"Nenhum registro encontrado!"}, Dialogos(Sub() Relatorio().MontaImpressao(NOTAS & " WHERE 1 = 0", "Vazio")))
        Assert.False(File.Exists("C:\CompumateSmartPDV\ImpressaoCCS.pdf"))
    End Sub

End Class
