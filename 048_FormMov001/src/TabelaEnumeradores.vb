''' <summary>
''' The function codes the movement screens check through Permissao.Autoriza_Modulo_Funcao: a
''' psychotropic occurrence is the pharmacist's, module 487 (ACESSO ESPECIAL), as 029 lists the
''' pharmacists and 024 asks for them.
''' </summary>
Public Class TabelaEnumeradores

    Public Enum FuncaoOcorrencia
        Insert_Psicotropico = 487
    End Enum

End Class
