''' <summary>
''' Declares four JSON payload shapes and holds no logic: accounts payable (Dados_Contas_Pagar),
''' stock (Dados_Estoque), purchases (Dados_Compras) and sales (Dados_Venda). Each payload has the
''' same header of cnpj and tipo, plus a dados list of its own nested Dado record type. A caller
''' fills one header and appends one Dado per row. All four outer payloads derive from
''' CustomJavaScriptSerializer and carry an identical class attribute, so they share one set of
''' serialization settings.
''' </summary>
Public Class ClassEnvioFarmaciasAPP


    ''' <summary>
    ''' DoNotLowerCaseFirstLetter:=True and SerializeNullValues:=False are repeated on each of the
    ''' four payload classes, so a setting meant for every payload has to be changed on all four.
    ''' </summary>
    <Auxiliares.JSONWelsarel.JsonClassAttribute(DoNotLowerCaseFirstLetter:=True, SerializeNullValues:=False)>
    Public Class Dados_Contas_Pagar
        Inherits Auxiliares.JSONWelsarel.CustomJavaScriptSerializer

        Public Property cnpj As String
        Public Property tipo As String
        ''' <summary>
        ''' This auto-property has no initializer, so it is Nothing on a new instance. Callers must
        ''' assign a List before adding rows, or Add throws a NullReferenceException.
        ''' </summary>
        Public Property dados As List(Of Dado)

        ''' <summary>
        ''' Unlike the Dado types of the other three payloads, this row type also derives from
        ''' CustomJavaScriptSerializer.
        ''' </summary>
        Public Class Dado
            Inherits Auxiliares.JSONWelsarel.CustomJavaScriptSerializer

            ''' <summary>
            ''' This is the only property in the file given Ignored:=True, set per property through
            ''' JsonPropertyAttribute rather than through the class attribute.
            ''' </summary>
            <Auxiliares.JSONWelsarel.JsonPropertyAttribute(Ignored:=True)>
            Public Property IdControleWelsarel As String
            ''' <summary>
            ''' Money and date fields are Strings, so their number and date formats are whatever the
            ''' caller writes. Nothing in these types parses or checks them.
            ''' </summary>
            Public Property vlr_pago As String
            Public Property cnpj_loja As String
            Public Property raz_social As String
            Public Property dat_pagto As String
            Public Property vlr_pagar As String
            Public Property dat_vencto As String
            Public Property nom_fornec As String
            Public Property cnpj_fornec As String
            Public Property dat_emissao As String
            ''' <summary>
            ''' num_seqnota and codigo_despesa are Integers, so they can never be Nothing. An unset
            ''' value holds 0, and a null-skipping setting cannot drop it.
            ''' </summary>
            Public Property num_seqnota As Integer
            Public Property desc_despesa As String
            Public Property tipo_despesa As String
            Public Property num_documento As String
            Public Property codigo_despesa As Integer
            Public Property registro As String
            Public Property chave_pagar As String



        End Class

    End Class


    <Auxiliares.JSONWelsarel.JsonClassAttribute(DoNotLowerCaseFirstLetter:=True, SerializeNullValues:=False)>
    Public Class Dados_Estoque
        Inherits Auxiliares.JSONWelsarel.CustomJavaScriptSerializer
        Public Property cnpj As String
        Public Property tipo As String
        ''' <summary>
        ''' Like the accounts-payable list, this starts as Nothing and must be assigned before rows
        ''' are appended.
        ''' </summary>
        Public Property dados As List(Of Dado)

        Public Class Dado

            Public Property num_cnpj As String
            Public Property cod_barra As String
            Public Property id_estoque As String
            Public Property nom_produto As String
            ''' <summary>
            ''' As an Integer, qtd_estoque cannot hold a fractional quantity, and an unset quantity
            ''' reads 0.
            ''' </summary>
            Public Property qtd_estoque As Integer
            Public Property data_estoque As String
            Public Property vlr_custo_estoq As String
            Public Property dat_ultmovimento As String
            Public Property registro As String

        End Class

    End Class


    <Auxiliares.JSONWelsarel.JsonClassAttribute(DoNotLowerCaseFirstLetter:=True, SerializeNullValues:=False)>
    Public Class Dados_Compras
        Inherits Auxiliares.JSONWelsarel.CustomJavaScriptSerializer
        Public Property cnpj As String
        Public Property tipo As String
        Public Property dados As List(Of Dado)

        Public Class Dado

            Public Property cfop As String
            Public Property vlr_ipi As String
            Public Property num_cnpj As String
            Public Property num_nota As Integer
            Public Property registro As String
            Public Property vlr_icms As String
            Public Property id_compra As String
            Public Property nom_grupo As String
            Public Property vlr_custo As String
            Public Property vlr_fcpst As String
            Public Property vlr_frete As String
            Public Property vlr_total As String
            Public Property nom_fornec As String
            Public Property raz_social As String
            Public Property vlr_descto As String
            Public Property vlr_seguro As String
            Public Property dat_entrada As String
            Public Property nom_laborat As String
            Public Property nom_produto As String
            Public Property num_seqnota As Integer
            Public Property qtd_produto As Integer
            Public Property tipoentrada As String
            Public Property vlr_unitliq As String
            Public Property fator_compra As Integer
            Public Property vlr_unitario As String
            ''' <summary>
            ''' Here the barcode is a Long, while the stock and sales rows keep barcodes as Strings.
            ''' As a number it loses leading zeros, so a code written 0012 is held as 12. Values
            ''' above 9223372036854775807 cannot be stored.
            ''' </summary>
            Public Property codigo_barras As Long
            Public Property vlr_despacess As String
            Public Property vlr_icmsdeson As String
            Public Property cod_tributacao As String
            Public Property cnpj_fornecedor As String
            Public Property vlr_icms_retido As String
            Public Property estoque_atualizado As String
            Public Property vlr_custo_unitario As String

        End Class

    End Class

    <Auxiliares.JSONWelsarel.JsonClassAttribute(DoNotLowerCaseFirstLetter:=True, SerializeNullValues:=False)>
    Public Class Dados_Venda
        Inherits Auxiliares.JSONWelsarel.CustomJavaScriptSerializer
        Public Property cnpj As String
        Public Property tipo As String
        Public Property dados As List(Of Dado)

        Public Class Dado

            Public Property crm As String
            Public Property est_crm As String
            Public Property tip_crm As String
            Public Property vlr_pmc As String
            Public Property num_cnpj As String
            Public Property num_nota As Integer
            Public Property prc_icms As String
            Public Property id_vendas As String
            Public Property nom_grupo As String
            Public Property vlr_custo As String
            Public Property vlr_total As String
            Public Property cod_barras As String
            Public Property nom_filial As String
            Public Property raz_social As String
            Public Property tipo_venda As String
            Public Property cod_unidade As String
            Public Property dat_emissao As String
            Public Property hor_emissao As String
            Public Property nom_condpag As String
            Public Property nom_laborat As String
            Public Property nom_produto As String
            ''' <summary>
            ''' qtd_produto and cod_parceiro are Integers that default to 0, so a row with no
            ''' partner code looks the same as one whose partner code is 0.
            ''' </summary>
            Public Property qtd_produto As Integer
            Public Property cod_parceiro As Integer
            Public Property cod_vendedor As String
            Public Property modelo_venda As String
            Public Property nom_parceiro As String
            Public Property prc_comissao As String
            Public Property vlr_comissao As String
            Public Property vlr_desconto As String
            Public Property vlr_unitario As String
            Public Property venda_delivery As String
            Public Property flg_itemparceiro As String
            Public Property nom_categoria As String
            Public Property nom_departamento As String

        End Class

    End Class

End Class
