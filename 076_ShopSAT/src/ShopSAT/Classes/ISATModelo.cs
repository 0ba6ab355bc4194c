namespace ShopSAT.Classes
{
    /// <summary>
    /// The way a SAT model's library is bound (loaded at run time or bound statically). Nothing in
    /// the program calls through this type, so it declares no member.
    /// </summary>
    public interface ISATModelo
    {
    }
}
