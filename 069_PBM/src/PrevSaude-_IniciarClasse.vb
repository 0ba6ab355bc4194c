Partial Public Class PrevSaude

    ''' <summary>
    ''' Resets the cancel flag and the reply (keeping the queried items, which each sale request sends)
    ''' before each exchange. A configuration error is not
    ''' thrown; it is returned as False with the text in _strRetorno.sMsgRet.
    ''' </summary>
    Public Shared Function IniciarClasse() As Boolean

        Dim bTrnOK As Boolean = False

        Try

            _bSair = False

            _strRetorno = New GeralRetorno With {
                .bTrnOk = False,
                .sMsgRet = String.Empty,
                .strItem = _strRetorno.strItem
            }

            Configuracao(_sCodTerminal)

            bTrnOK = True

        Catch ex As Exception
            _strRetorno.sMsgRet = "IniciarClasse - " & ex.Message

        End Try

        Return bTrnOK
    End Function

End Class
