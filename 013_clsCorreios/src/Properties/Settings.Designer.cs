namespace clsCorreios.Properties
{
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "14.0.0.0")]
    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase
    {
        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));

        public static Settings Default
        {
            get
            {
                return defaultInstance;
            }
        }

        /// <summary>
        /// Address of the SIGEP AtendeCliente service, used where a caller sets no Url (CEP
        /// lookup). The program's config file may override it.
        /// </summary>
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.SpecialSettingAttribute(global::System.Configuration.SpecialSetting.WebServiceUrl)]
        [global::System.Configuration.DefaultSettingValueAttribute("https://apphom.correios.com.br/SigepMasterJPA/AtendeClienteService/AtendeCliente")]
        public string clsCorreios_wsCorreios_AtendeClienteService
        {
            get
            {
                return ((string)(this["clsCorreios_wsCorreios_AtendeClienteService"]));
            }
        }
    }
}
