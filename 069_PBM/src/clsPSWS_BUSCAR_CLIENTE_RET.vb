''' <summary>
''' The customer search reply under the name the search screen (FormPSBuscarCliente) gives it: the
''' screen is filled from clsElloMais.JSONBuscarCliente, so its Rootobject and Cliente are those of
''' clsBUSCAR_CLIENTE_RET.
''' </summary>
Public Class clsPSWS_BUSCAR_CLIENTE_RET
    Inherits clsBUSCAR_CLIENTE_RET
End Class
