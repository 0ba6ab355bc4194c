using System;

namespace ShopSAT.Classes
{
    /// <summary>
    /// Shared state of the SAT calls: intPtr is the export that clsSAT_stdcall turns into a
    /// delegate on each call.
    /// </summary>
    public class clsSAT
    {
        public static IntPtr intPtr;
    }
}
