' Stand-in para o visualizador PdfiumViewer, que depende de uma biblioteca nativa do Windows (um
' renderizador): abre o PDF, conta as páginas com o iTextSharp e mostra qual documento está aberto.
Namespace PdfiumViewer

    ''' <summary>
    ''' Imitates PdfiumViewer; unlike the library, the viewer renders no pages and only labels the
    ''' file path and page count.
    ''' </summary>
    Public Enum PdfPrintMode
        ShrinkToMargin = 0
        CutMargin = 1
    End Enum

    Public Class PdfDocument
        Implements IDisposable

        Public ReadOnly Property Arquivo As String
        Public ReadOnly Property PageCount As Integer

        Private Sub New(ByVal byArquivo As String)
            Arquivo = byArquivo
            Dim vLeitor As New iTextSharp.text.pdf.PdfReader(byArquivo)
            PageCount = vLeitor.NumberOfPages
            vLeitor.Close()
        End Sub

        Public Shared Function Load(ByVal byArquivo As String) As PdfDocument
            Return New PdfDocument(byArquivo)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class PdfViewer
        Inherits UserControl

        Dim fRotulo As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}
        Dim fDocumento As PdfDocument

        Public Property DefaultPrintMode As PdfPrintMode

        Public Sub New()
            Controls.Add(fRotulo)
        End Sub

        Public Property Document As PdfDocument
            Get
                Return fDocumento
            End Get
            Set(value As PdfDocument)
                fDocumento = value
                fRotulo.Text = If(value Is Nothing, "", value.Arquivo & " - " & value.PageCount & " página(s)")
            End Set
        End Property
    End Class

End Namespace
