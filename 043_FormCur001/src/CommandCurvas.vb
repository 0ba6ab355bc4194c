''' <summary>
''' SQL of the curve screen: the store's bands in TB_CURVAS, read and updated through parameters.
''' The rows themselves are seeded per store by Script.Alimenta_Curva.
''' </summary>
Public Class CommandCurvas

    ''' <summary>
    ''' The store's bands, by quantity (Q) and by value (V). Parameter: @CODLOJA.
    ''' </summary>
    Public Shared Function SelectCurvas() As String
        Try
            SelectCurvas = " SELECT " & _
                           " IDE_ABC, " & _
                           " FLG_ABC, " & _
                           " PER_ABC, " & _
                           " COD_LOJA " & _
                           " FROM TB_CURVAS " & _
                           " WHERE " & _
                           " COD_LOJA = @CODLOJA " & _
                           " ORDER BY IDE_ABC, FLG_ABC "
        Catch ex As Exception
            SelectCurvas = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Writes one band's percentage. Parameters: @PERABC, @IDEABC, @FLGABC, @CODLOJA.
    ''' </summary>
    Public Shared Function UpdateCurvas() As String
        Try
            UpdateCurvas = " UPDATE TB_CURVAS SET " & _
                           " PER_ABC = @PERABC, " & _
                           " DTA_ULT_ALTERACAO = GETDATE() " & _
                           " WHERE " & _
                           " IDE_ABC = @IDEABC AND " & _
                           " FLG_ABC = @FLGABC AND " & _
                           " COD_LOJA = @CODLOJA "
        Catch ex As Exception
            UpdateCurvas = String.Empty
        End Try
    End Function

End Class
