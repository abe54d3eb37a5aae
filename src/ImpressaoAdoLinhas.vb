''' <summary>
''' Keeps a growing list of column widths together with their running sum and count. AdicionaColuna
''' appends one width by enlarging the array one slot, keeping earlier widths, and adds it to the
''' total, so after adding 30 and 50 the count is 2 and the total 80. The property setters each
''' overwrite only their own field, so assigning widths does not recompute the total or count.
''' </summary>
Public Class ImpressaoAdoLinhas
    
    
    Private fColunasWidth() As Single
    Private fColunasWidthTotal As Single
    Private fColunasQuantidade As Integer

    Sub AdicionaColuna(ByVal byWidth As Single)
        fColunasQuantidade = fColunasQuantidade + 1
        ReDim Preserve fColunasWidth(fColunasQuantidade - 1)
        fColunasWidth(fColunasQuantidade - 1) = byWidth
        fColunasWidthTotal = fColunasWidthTotal + byWidth
    End Sub


    Property ColunasWidth As Single()
        Get
            ColunasWidth = fColunasWidth
        End Get
        Set(ByVal value As Single())
            fColunasWidth = value
        End Set
    End Property

    Property ColunasWidthTotal As Single
        Get
            ColunasWidthTotal = fColunasWidthTotal
        End Get
        Set(ByVal value As Single)
            fColunasWidthTotal = value
        End Set
    End Property


    Property ColunasQuantidade As Integer
        Get
            ColunasQuantidade = fColunasQuantidade
        End Get
        Set(ByVal value As Integer)
            fColunasQuantidade = value
        End Set
    End Property

End Class
