namespace clseCommerce.Properties
{
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Resources
    {
        private static global::System.Resources.ResourceManager resourceMan;

        private static global::System.Globalization.CultureInfo resourceCulture;

        internal Resources()
        {
        }

        internal static global::System.Resources.ResourceManager ResourceManager
        {
            get
            {
                if ((resourceMan == null))
                {
                    resourceMan = new global::System.Resources.ResourceManager("clseCommerce.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }

        internal static global::System.Globalization.CultureInfo Culture
        {
            get { return resourceCulture; }
            set { resourceCulture = value; }
        }

        internal static global::System.Drawing.Bitmap correios_simbolos_pac
        {
            get { return ((global::System.Drawing.Bitmap)(ResourceManager.GetObject("correios_simbolos_pac", resourceCulture))); }
        }

        internal static global::System.Drawing.Bitmap correios_simbolos_pac_mini
        {
            get { return ((global::System.Drawing.Bitmap)(ResourceManager.GetObject("correios_simbolos_pac_mini", resourceCulture))); }
        }

        internal static global::System.Drawing.Bitmap correios_simbolos_sedex
        {
            get { return ((global::System.Drawing.Bitmap)(ResourceManager.GetObject("correios_simbolos_sedex", resourceCulture))); }
        }

        internal static global::System.Drawing.Bitmap correios_simbolos_sedex_hoje_10_12
        {
            get { return ((global::System.Drawing.Bitmap)(ResourceManager.GetObject("correios_simbolos_sedex_hoje_10_12", resourceCulture))); }
        }

        internal static global::System.Drawing.Bitmap logo_correios_1
        {
            get { return ((global::System.Drawing.Bitmap)(ResourceManager.GetObject("logo_correios_1", resourceCulture))); }
        }
    }
}
