' Declares a generic contract for saving a record of type T through one Boolean-returning method.
Namespace BLL

    Public Interface ITituloFinanceiro(Of T)
        Function IncluirAlterarWithNroTit(oClass As T) As Boolean
    End Interface

End Namespace
