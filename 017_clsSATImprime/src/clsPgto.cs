namespace clsSATImprime
{
    /// <summary>
    /// Plain holder of strings; the amount stays text and is never parsed here.
    /// </summary>
    class clsPgto
    {
        public string cMP { get; set; }
        public string vMP { get; set; }
        public string cAdmC { get; set; }
    }
}
