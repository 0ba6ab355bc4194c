namespace CadastroCalreLia
{
    /// <summary>
    /// One Simples Nacional bracket: its number, gross-revenue range and rates, as FrmEnquadramento
    /// fills and binds them.
    /// </summary>
    public class Enquadramento
    {
        public int Numero { get; set; }
        public string RecBruta { get; set; }
        public double Aliquota { get; set; }
        public double IRPJ { get; set; }
        public double CSLL { get; set; }
        public double COFINS { get; set; }
        public double PIS { get; set; }
        public double CPP { get; set; }
        public double ICMS { get; set; }
    }
}
