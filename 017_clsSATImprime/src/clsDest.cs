/*
 * Plain holder of three string properties, with no logic or validation.
 */
namespace clsSATImprime
{
    class clsDest
    {
        public string CNPJ { get; set; }
        public string CPF { get; set; }
        public string xNome { get; set; }
    }
}
