/*
 * Names three List subclasses, adding no members, for ProdEnvio, ProdRetorno and Enquadramento.
 */
using System.Collections.Generic;

namespace CadastroCalreLia
{
    public class ProdColecao : List<Produto.ProdEnvio>
    {
    }

    public class ProdColecaoRet : List<Produto.ProdRetorno>
    {
    }

    public class ColecaoEnquad : List<Enquadramento>
    {
    }
}
