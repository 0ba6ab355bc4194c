namespace ShopSAT.Classes
{
    /// <summary>
    /// The SAT device calls, as clsSAT_stdcall and clsSAT_stdcall02 offer them. Nothing in the
    /// program calls through this type, so it declares no member.
    /// </summary>
    public interface ISATSAT
    {
    }
}
