''' <summary>
''' Plain data holders for a larger program, with no logic of their own. The empty class
''' dsEstControlado sits beside EstruturaControlados, which nests five structures and one small
''' class. The structures group fields that travel together: a header record, a movement line, a
''' lot, an update record and a last-movement key. The class st_tipodocumento exposes a code, a
''' description and an order through properties over private fields. Date-like values such as sDta,
''' sDataMovimentacao and sDataVencimento are typed String, so any parsing or formatting happens
''' where they are used.
''' </summary>
Public Class dsEstControlado

End Class
''' <summary>
''' Serves only as a namespace-like container, so callers write EstruturaControlados.Lote and
''' similar to reach the nested types.
''' </summary>
Public Class EstruturaControlados

    ''' <summary>
    ''' Structures are value types, so assigning or passing one copies every field; changes to the
    ''' copy do not reach the original.
    ''' </summary>
    Structure Relatorios

        Public sEmpresa As String

        Public sFarmacia As String

        Public sFarmaceutico As String

        Public sCrf As String

        Public sCPF As String

        Public sEndereco As String

        Public sNumEnd As String

        Public sBairro As String

        Public sCidade As String

        Public sUF As String

        Public sEst As String

        Public sDDD As String

        Public sTelefone As String

        Public sDDDFax As String

        Public sFax As String

        Public sInsEst As String

        Public sCnpj As String

        Public sLivro As String

        Public sNumero As String

        Public sDta As String

        Public sQtdFolhas As String

        Public sTipo As String

        Public sPeriodo As String

        Public sAno As String

        Public sNroLicenca As String

        Public sPortaria As String

        ''' <summary>
        ''' The only Boolean in this structure; every other field is kept as text.
        ''' </summary>
        Public bPeriodo As Boolean

    End Structure

    ''' <summary>
    ''' Quantities and monetary values are Decimal, which avoids the rounding drift that Double
    ''' would bring to sums of amounts.
    ''' </summary>
    Structure MovimentacaoControlados

        Public sLoja As String

        Public sDscProduto As String

        Public sProduto As String

        Public sMovimentacao As String

        Public sDataMovimentacao As String

        Public sMs As String

        Public sFlag As String

        Public sLote As String

        Public dQuantidade As Decimal

        Public dQtaLote As Decimal

        Public dVlrDescCaixa As Decimal

        Public dVlrDescTotal As Decimal

        Public dVlrLiquido As Decimal

        Public dQtaPedido As Decimal

        ''' <summary>
        ''' The same Int32 field iSeqfis also appears in AtualizaControlados and Ultimo, so values
        ''' can be carried across those structures without conversion.
        ''' </summary>
        Public iSeqfis As Int32

    End Structure

    ''' <summary>
    ''' Lote repeats sLoja, sMovimentacao, sProduto, sLote, dQtaLote and dQtaPedido from
    ''' MovimentacaoControlados with the same types, so fields can be copied across directly.
    ''' </summary>
    Structure Lote

        Public sLoja As String

        Public sMovimentacao As String

        Public sProduto As String

        Public sDataVencimento As String

        Public sStatus As String

        Public sFlag As String

        Public sLote As String

        Public dQtaLote As Decimal

        Public dQtaPedido As Decimal

    End Structure

    ''' <summary>
    ''' Beyond the movement key fields, most members are free text, including the age in sIdade and
    ''' the date in sDataRec.
    ''' </summary>
    Structure AtualizaControlados

        Public iSeqfis As Int32

        Public dQtdReceita As Decimal

        Public sLoja As String

        Public sProduto As String

        Public sMs As String

        Public sMovimentacao As String

        Public sFlg As String

        Public sDataMovimentacao As String

        Public sCR As String

        Public sPrescritor As String

        Public sCid As String

        Public sTipoDoc As String

        Public sOrgao As String

        Public sPaciente As String

        Public sNotificacao As String

        Public sDocumento As String

        Public sUF As String

        Public sSexo As String

        Public sObservacao As String

        Public sComprador As String

        Public sDataRec As String

        Public sUsu As String

        Public sLote As String

        Public sCep As String

        Public sLogradouro As String

        Public sNumImovel As String

        Public sBairro As String

        Public sMunicipio As String

        Public sFone As String

        Public sIdade As String

    End Structure

    ''' <summary>
    ''' Ultimo holds a store, product, movement number, date and iSeqfis, all kept together in one
    ''' record.
    ''' </summary>
    Structure Ultimo

        Public sNroMov As String

        Public sDtaMov As String

        Public sCodProd As String

        Public sCodLoja As String

        Public iSeqfis As Int32

    End Structure

    ''' <summary>
    ''' Unlike the structures around it, this is a reference type, so instances are shared by
    ''' reference rather than copied on assignment.
    ''' </summary>
    Class st_tipodocumento

        Public Property Codigo() As String

            Get

                Return rCodigo

            End Get

            Set(value As String)

                rCodigo = value

            End Set

        End Property

        Private rCodigo As String

        Public Property Descricao() As String

            Get

                Return rDescricao

            End Get

            Set(value As String)

                rDescricao = value

            End Set

        End Property

        Private rDescricao As String

        Public Property Ordem() As Integer

            Get

                Return rOrdem

            End Get

            Set(value As Integer)

                rOrdem = value

            End Set

        End Property

        Private rOrdem As Integer

    End Class

End Class
