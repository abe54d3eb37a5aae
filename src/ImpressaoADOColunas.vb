''' <summary>
''' Stores one report column's settings as plain get/set properties with no validation.
''' ImpressaoADO2.ColunaAdd fills them and converts the width to points. The header, row, group and
''' total builders read them back, matching each column to its printed line by Linha and reading the
''' recordset by DBCampo, which is blank for the padding columns that only fill width.
''' </summary>
Public Class ImpressaoAdoColunas
  Private fDescricao As String
  Private fDBCampo As String
  Private fWidth As Single
  Private fAlinhamento As ContentAlignment
  Private fFormat As String
  Private fExibeTotal As Boolean
  Private fAgrupamento As Boolean
  Private fLinha As Integer

  Public Property Descricao() As String
    Get
      Return fDescricao
    End Get
    Set(value As String)
      fDescricao = value
    End Set
  End Property

  Public Property DBCampo() As String
    Get
      Return fDBCampo
    End Get
    Set(value As String)
      fDBCampo = value
    End Set
  End Property

  Public Property Width() As Single
    Get
      Return fWidth
    End Get
    Set(value As Single)
      fWidth = value
    End Set
  End Property

  Public Property Alinhamento() As ContentAlignment
    Get
      Return fAlinhamento
    End Get
    Set(value As ContentAlignment)
      fAlinhamento = value
    End Set
  End Property

  Public Property Format() As String
    Get
      Return fFormat
    End Get
    Set(value As String)
      fFormat = value
    End Set
  End Property

  Public Property ExibeTotal() As Boolean
    Get
      Return fExibeTotal
    End Get
    Set(value As Boolean)
      fExibeTotal = value
    End Set
  End Property

  Public Property Agrupamento() As Boolean
    Get
      Return fAgrupamento
    End Get
    Set(value As Boolean)
      fAgrupamento = value
    End Set
  End Property

  Public Property Linha() As Integer
    Get
      Return fLinha
    End Get
    Set(value As Integer)
      fLinha = value
    End Set
  End Property

End Class
