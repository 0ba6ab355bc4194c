''' <summary>
''' SQL of the time clock (TB_PONTO: one card per store, business date and user, four entries and
''' four exits as "HH:mm:ss" text). It builds text only and runs nothing; each value placed inside
''' quotes has its single quotes doubled. Dates come as yyyymmdd, with a time where the caller adds
''' one.
''' </summary>
Public Class ClassComando

    ''' <summary>The user's card for one business date.</summary>
    Public Shared Function SelectPonto(ByVal sCodLoja As String, ByVal sData As String, ByVal sUser As String) As String

        SelectPonto = " SELECT " & Colunas() &
                      " FROM TB_PONTO (NOLOCK) " & vbCrLf &
                      " WHERE " & vbCrLf &
                      " COD_LOJA = '" & Aspas(sCodLoja) & "' AND " & vbCrLf &
                      " DTA_PONTO = '" & Aspas(sData) & "' AND " & vbCrLf &
                      " COD_USUARIO_SISTEMA = '" & Aspas(sUser) & "' " & vbCrLf

    End Function

    ''' <summary>
    ''' The cards of a period for the report, with the user's name and each day's worked time: the
    ''' minutes between each entry and its exit, summed (MIN_TRABALHADO), and the same as h:mm
    ''' (HRA_TRABALHADA). An empty sUser lists every user.
    ''' </summary>
    Public Shared Function SelectPonto(ByVal sCodLoja As String, ByVal sDtDe As String, ByVal sDtAte As String, ByVal sUser As String) As String

        SelectPonto = " SELECT X.*, " & vbCrLf &
                      " CONVERT(VARCHAR, X.MIN_TRABALHADO / 60) + ':' + RIGHT('0' + CONVERT(VARCHAR, X.MIN_TRABALHADO % 60), 2) AS HRA_TRABALHADA " & vbCrLf &
                      " FROM (SELECT " & vbCrLf &
                      " P.COD_USUARIO_SISTEMA, " & vbCrLf &
                      " U.DSC_USUARIO_SISTEMA, " & vbCrLf &
                      " CONVERT(VARCHAR, P.DTA_PONTO, 103) AS DTA_PONTO, " & vbCrLf &
                      " P.HRA_ENTRADA_1, P.HRA_SAIDA_1, " & vbCrLf &
                      " P.HRA_ENTRADA_2, P.HRA_SAIDA_2, " & vbCrLf &
                      " P.HRA_ENTRADA_3, P.HRA_SAIDA_3, " & vbCrLf &
                      " P.HRA_ENTRADA_4, P.HRA_SAIDA_4, " & vbCrLf &
                      " P.DSC_MOTIVO, " & vbCrLf &
                      " ISNULL(DATEDIFF(MINUTE, P.HRA_ENTRADA_1, P.HRA_SAIDA_1), 0) + " & vbCrLf &
                      " ISNULL(DATEDIFF(MINUTE, P.HRA_ENTRADA_2, P.HRA_SAIDA_2), 0) + " & vbCrLf &
                      " ISNULL(DATEDIFF(MINUTE, P.HRA_ENTRADA_3, P.HRA_SAIDA_3), 0) + " & vbCrLf &
                      " ISNULL(DATEDIFF(MINUTE, P.HRA_ENTRADA_4, P.HRA_SAIDA_4), 0) AS MIN_TRABALHADO, " & vbCrLf &
                      " P.DTA_PONTO AS DTA_ORDEM " & vbCrLf &
                      " FROM TB_PONTO P (NOLOCK) " & vbCrLf &
                      " LEFT OUTER JOIN TB_USUARIO_SISTEMA U (NOLOCK) ON " & vbCrLf &
                      " U.COD_USUARIO_SISTEMA = P.COD_USUARIO_SISTEMA " & vbCrLf &
                      " WHERE " & vbCrLf &
                      " P.COD_LOJA = '" & Aspas(sCodLoja) & "' AND " & vbCrLf &
                      " P.DTA_PONTO >= '" & Aspas(sDtDe) & "' AND " & vbCrLf &
                      " P.DTA_PONTO <= '" & Aspas(sDtAte) & " 23:59:59' " & vbCrLf

        If sUser <> String.Empty Then
            SelectPonto &= " AND P.COD_USUARIO_SISTEMA = '" & Aspas(sUser) & "' " & vbCrLf
        End If

        SelectPonto &= " ) X ORDER BY X.COD_USUARIO_SISTEMA, X.DTA_ORDEM " & vbCrLf

    End Function

    ''' <summary>A new card holding the first entry only.</summary>
    Public Shared Function Inserir(ByVal sCodLoja As String, ByVal sData As String, ByVal sUser As String, ByVal sEntrada1 As String) As String

        Inserir = Inserir(sCodLoja, sData, sUser, sEntrada1, "NULL", "NULL", "NULL", "NULL", "NULL", "NULL", "NULL", "NULL")

    End Function

    ''' <summary>A new card with every time and the reason; "NULL" or an empty value leaves a column empty.</summary>
    Public Shared Function Inserir(ByVal sCodLoja As String, ByVal sData As String, ByVal sUser As String,
                                   ByVal sEntrada1 As String, ByVal sSaida1 As String, ByVal sEntrada2 As String, ByVal sSaida2 As String,
                                   ByVal sEntrada3 As String, ByVal sSaida3 As String, ByVal sEntrada4 As String, ByVal sSaida4 As String,
                                   ByVal sMotivo As String) As String

        Inserir = " INSERT INTO TB_PONTO ( " & vbCrLf &
                  " COD_LOJA, DTA_PONTO, COD_USUARIO_SISTEMA, " & Colunas() &
                  " ) VALUES ( " & vbCrLf &
                  " '" & Aspas(sCodLoja) & "', '" & Aspas(sData) & "', '" & Aspas(sUser) & "', " & vbCrLf &
                  Valor(sEntrada1) & ", " & Valor(sSaida1) & ", " & Valor(sEntrada2) & ", " & Valor(sSaida2) & ", " & vbCrLf &
                  Valor(sEntrada3) & ", " & Valor(sSaida3) & ", " & Valor(sEntrada4) & ", " & Valor(sSaida4) & ", " & vbCrLf &
                  Valor(sMotivo) & ") " & vbCrLf

    End Function

    ''' <summary>
    ''' Writes the times and the reason given; an empty value leaves its column as it is, and "NULL"
    ''' clears it. At least one value must be given.
    ''' </summary>
    Public Shared Function Update(ByVal sCodLoja As String, ByVal sData As String, ByVal sUser As String,
                                  ByVal sEntrada1 As String, ByVal sSaida1 As String, ByVal sEntrada2 As String, ByVal sSaida2 As String,
                                  ByVal sEntrada3 As String, ByVal sSaida3 As String, ByVal sEntrada4 As String, ByVal sSaida4 As String,
                                  ByVal sMotivo As String) As String

        Dim aNomes() As String = Colunas().Split(","c)
        Dim aValores() As String = {sEntrada1, sSaida1, sEntrada2, sSaida2, sEntrada3, sSaida3, sEntrada4, sSaida4, sMotivo}
        Dim lSet As New List(Of String)

        For i As Integer = 0 To aValores.Length - 1
            If aValores(i) <> String.Empty Then lSet.Add(aNomes(i).Trim & " = " & Valor(aValores(i)))
        Next

        Update = " UPDATE TB_PONTO SET " & String.Join(", ", lSet) & vbCrLf &
                 " WHERE " & vbCrLf &
                 " COD_LOJA = '" & Aspas(sCodLoja) & "' AND " & vbCrLf &
                 " DTA_PONTO = '" & Aspas(sData) & "' AND " & vbCrLf &
                 " COD_USUARIO_SISTEMA = '" & Aspas(sUser) & "' " & vbCrLf

    End Function

    ''' <summary>Every card of the store between the two moments.</summary>
    Public Shared Function Delete(ByVal sDtInicio As String, ByVal sDtFinal As String, ByVal sCodLoja As String) As String

        Delete = " DELETE FROM TB_PONTO " & vbCrLf &
                 " WHERE " & vbCrLf &
                 " COD_LOJA = '" & Aspas(sCodLoja) & "' AND " & vbCrLf &
                 " DTA_PONTO >= '" & Aspas(sDtInicio) & "' AND " & vbCrLf &
                 " DTA_PONTO <= '" & Aspas(sDtFinal) & "' " & vbCrLf

    End Function

    ''' <summary>The moment of the last sale on the business date (NULL when there is none).</summary>
    Public Shared Function UltVda(ByVal sData As String) As String

        UltVda = " SELECT MAX(DTA_HRA_VENDA) AS DTA_HRA_VENDA " & vbCrLf &
                 " FROM TB_VENDAS (NOLOCK) " & vbCrLf &
                 " WHERE " & vbCrLf &
                 " DTA_HRA_VENDA >= '" & Aspas(sData) & "' AND " & vbCrLf &
                 " DTA_HRA_VENDA <= '" & Aspas(sData) & " 23:59:59' " & vbCrLf

    End Function

    ''' <summary>Users whose code is sTexto or whose name starts with it, in situation sSituacao (A active, E excluded).</summary>
    Public Shared Function SelectUsuario(ByVal sTexto As String, ByVal sSituacao As String) As String

        SelectUsuario = " SELECT COD_USUARIO_SISTEMA, DSC_USUARIO_SISTEMA " & vbCrLf &
                        " FROM TB_USUARIO_SISTEMA (NOLOCK) " & vbCrLf &
                        " WHERE " & vbCrLf &
                        " ISNULL(ST_REG, 'A') = '" & Aspas(sSituacao) & "' AND " & vbCrLf &
                        " (COD_USUARIO_SISTEMA = '" & Aspas(sTexto.Trim) & "' OR " & vbCrLf &
                        " DSC_USUARIO_SISTEMA LIKE '" & Aspas(sTexto.Trim) & "%') " & vbCrLf &
                        " ORDER BY DSC_USUARIO_SISTEMA " & vbCrLf

    End Function

    Private Shared Function Colunas() As String
        Return " HRA_ENTRADA_1, HRA_SAIDA_1, HRA_ENTRADA_2, HRA_SAIDA_2, HRA_ENTRADA_3, HRA_SAIDA_3, HRA_ENTRADA_4, HRA_SAIDA_4, DSC_MOTIVO "
    End Function

    ''' <summary>"NULL" or empty gives NULL, anything else a quoted literal.</summary>
    Private Shared Function Valor(ByVal sValor As String) As String
        If sValor Is Nothing OrElse sValor = String.Empty OrElse sValor = "NULL" Then Return "NULL"
        Return "'" & Aspas(sValor) & "'"
    End Function

    Private Shared Function Aspas(ByVal sValor As String) As String
        Return If(sValor, String.Empty).Replace("'", "''")
    End Function

End Class
