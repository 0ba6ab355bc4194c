/*
 * Plain container of three string properties, each null until set.
 */
namespace clsSATImprime
{
    class clsinfAdic
    {
        public string infCpl { get; set; }
        public string obsFisco { get; set; }
        public string DigestValue { get; set; }
    }
}
