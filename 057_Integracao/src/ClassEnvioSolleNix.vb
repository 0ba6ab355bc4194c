''' <summary>
''' Defines the shapes of four JSON payloads: stock, sales, purchases and accounts payable. Each
''' outer class holds a cnpj, a tipo and a dados list of its own nested Dado rows. Each outer class
''' inherits CustomJavaScriptSerializer, with settings taken from its JsonClass attribute. There is
''' no logic here, only data, so changing a property's name or type changes the payload's fields.
''' </summary>
Public Class ClassEnvioSolleNix

    ''' <summary>
    ''' All four payload classes use the same JsonClass flags. The null-value setting can only
    ''' matter for String and List members, because Integer and Int64 members cannot be Nothing and
    ''' hold 0 when never set.
    ''' </summary>
    <Auxiliares.JSONWelsarel.JsonClass(DoNotLowerCaseFirstLetter:=True, SerializeNullValues:=False)>
    Public Class Dados_Estoque : Inherits Auxiliares.JSONWelsarel.CustomJavaScriptSerializer
        Public Property cnpj As String
        Public Property tipo As String
        ''' <summary>
        ''' The dados list starts as Nothing until the caller assigns one, so it must be created
        ''' before rows are added.
        ''' </summary>
        Public Property dados As List(Of Dado)
        Public Class Dado
            Property num_cnpj As String
            Property cod_barra As String
            Property id_estoque As String
            Property nom_produto As String
            ''' <summary>
            ''' The quantity is an Integer, so it cannot hold a fractional quantity. Amounts such as
            ''' vlr_custo_estoq are strings, so their decimal separator and precision depend on
            ''' whoever fills them.
            ''' </summary>
            Property qtd_estoque As Integer
            ''' <summary>
            ''' Dates are plain strings with no format enforced by the type, so the caller decides
            ''' the date format.
            ''' </summary>
            Property data_estoque As String
            Property vlr_custo_estoq As String
            Property dat_ultmovimento As String
            Property registro As String
        End Class
    End Class


    <Auxiliares.JSONWelsarel.JsonClass(DoNotLowerCaseFirstLetter:=True, SerializeNullValues:=False)>
    Public Class Dados_Venda : Inherits Auxiliares.JSONWelsarel.CustomJavaScriptSerializer
        Public Property cnpj As String
        Public Property tipo As String
        Public Property dados As List(Of Dado)
        ''' <summary>
        ''' Each payload nests its own class named Dado, so rows are not interchangeable: a
        ''' Dados_Venda list accepts only Dados_Venda.Dado items.
        ''' </summary>
        Public Class Dado
            Property crm As String
            Property est_crm As String
            Property tip_crm As String
            Property vlr_pmc As String
            Property num_cnpj As String
            ''' <summary>
            ''' As an Integer, num_nota can go up to 2,147,483,647, and an unset row sends 0 rather
            ''' than leaving the field out.
            ''' </summary>
            Property num_nota As Integer
            Property prc_icms As String
            Property id_vendas As String
            Property nom_grupo As String
            Property vlr_custo As String
            Property vlr_total As String
            Property cod_barras As String
            Property nom_filial As String
            Property raz_social As String
            Property tipo_venda As String
            Property cod_unidade As String
            Property dat_emissao As String
            Property hor_emissao As String
            Property nom_condpag As String
            Property nom_laborat As String
            Property nom_produto As String
            Property qtd_produto As Integer
            ''' <summary>
            ''' cod_parceiro is numeric while cod_vendedor is a string, so a partner code with
            ''' letters or leading zeros cannot be stored here.
            ''' </summary>
            Property cod_parceiro As Integer
            Property cod_vendedor As String
            Property modelo_venda As String
            Property nom_parceiro As String
            Property prc_comissao As String
            Property vlr_comissao As String
            Property vlr_desconto As String
            Property vlr_unitario As String
            Property venda_delivery As String
            Property flg_itemparceiro As String
            Property nom_categoria As String
            Property nom_departamento As String
        End Class
    End Class


    <Auxiliares.JSONWelsarel.JsonClass(DoNotLowerCaseFirstLetter:=True, SerializeNullValues:=False)>
    Public Class Dados_Compras : Inherits Auxiliares.JSONWelsarel.CustomJavaScriptSerializer
        Public Property cnpj As String
        Public Property tipo As String
        Public Property dados As List(Of Dado)
        Public Class Dado
            Property cfop As String
            Property vlr_ipi As String
            Property num_cnpj As String
            Property num_nota As Integer
            Property registro As String
            Property vlr_icms As String
            Property id_compra As String
            Property nom_grupo As String
            Property vlr_custo As String
            Property vlr_fcpst As String
            Property vlr_frete As String
            Property vlr_total As String
            Property nom_fornec As String
            Property raz_social As String
            Property vlr_descto As String
            Property vlr_seguro As String
            Property dat_entrada As String
            Property nom_laborat As String
            Property nom_produto As String
            Property num_seqnota As Integer
            Property qtd_produto As Integer
            Property tipoentrada As String
            Property vlr_unitliq As String
            Property fator_compra As Integer
            Property vlr_unitario As String
            ''' <summary>
            ''' Unlike cod_barra and cod_barras in the other rows, this barcode is an Int64. A value
            ''' such as 0012345 is held as 12345, and the code must fit the signed 64-bit range.
            ''' </summary>
            Property codigo_barras As Int64
            Property vlr_despacess As String
            Property vlr_icmsdeson As String
            Property cod_tributacao As String
            Property cnpj_fornecedor As String
            Property vlr_icms_retido As String
            Property estoque_atualizado As String
            Property vlr_custo_unitario As String
        End Class
    End Class


    <Auxiliares.JSONWelsarel.JsonClass(DoNotLowerCaseFirstLetter:=True, SerializeNullValues:=False)>
    Public Class Dados_Contas_Pagar : Inherits Auxiliares.JSONWelsarel.CustomJavaScriptSerializer
        Public Property cnpj As String
        Public Property tipo As String
        Public Property dados As List(Of Dado)
        ''' <summary>
        ''' Only this Dado inherits CustomJavaScriptSerializer itself, so a single payable row can
        ''' be serialized on its own as well as inside the list.
        ''' </summary>
        Public Class Dado : Inherits Auxiliares.JSONWelsarel.CustomJavaScriptSerializer
            ''' <summary>
            ''' IdControleWelsarel carries the JsonProperty attribute with Ignored set, which marks
            ''' it apart from the serialized fields that follow.
            ''' </summary>
            <Auxiliares.JSONWelsarel.JsonPropertyAttribute(Ignored:=True)>
            Public Property IdControleWelsarel As String

            ''' <summary>
            ''' A Property with no access modifier is Public in Visual Basic, so these fields have
            ''' the same visibility as the explicitly Public one above.
            ''' </summary>
            Property vlr_pago As String
            Property cnpj_loja As String
            Property raz_social As String
            Property dat_pagto As String
            Property vlr_pagar As String
            Property dat_vencto As String
            Property nom_fornec As String
            Property cnpj_fornec As String
            Property dat_emissao As String
            Property num_seqnota As Integer
            Property desc_despesa As String
            Property tipo_despesa As String
            Property num_documento As String
            Property codigo_despesa As Integer
            Property registro As String
            Property chave_pagar As String
        End Class
    End Class
End Class
