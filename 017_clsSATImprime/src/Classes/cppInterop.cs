using System;
using System.Runtime.InteropServices;

namespace clsSATImprime.Classes
{
    /// <summary>
    /// Loads a printer or SAT library at run time and finds its exports by name (Windows kernel32).
    /// </summary>
    public static class cppInterop
    {
        [DllImport("kernel32.dll", CharSet = CharSet.Ansi, SetLastError = true)]
        public static extern IntPtr LoadLibrary(string lpFileName);

        [DllImport("kernel32.dll", CharSet = CharSet.Ansi, ExactSpelling = true, SetLastError = true)]
        public static extern IntPtr GetProcAddress(IntPtr hModule, string lpProcName);

        [DllImport("kernel32.dll", SetLastError = true)]
        public static extern bool FreeLibrary(IntPtr hModule);
    }
}
