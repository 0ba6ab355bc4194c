using System;
using System.Collections.Generic;
using System.Reflection;
using System.Web.Script.Serialization;

namespace clsTEF.Classes
{
    /// <summary>
    /// JSON helper built on JavaScriptSerializer that leaves out null properties and properties
    /// whose text is an integer 0.
    /// </summary>
    internal class clsJSON
    {
        /// <summary>
        /// Converte a Classe para JSON na string padrão, ignora os valores Null (Campos em Tela).
        /// </summary>
        /// <typeparam name="T">Nome da Classe.</typeparam>
        /// <param name="objClass">Nome do Objeto da Classe.</param>
        /// <returns>Retorna a String Concatenada com o JSON padrão para integração.</returns>
        public static string ClassToJSONIgnoreNull<T>(T objClass)
        {
            //Instancia do JSonSerializer()
            var Js = new JavaScriptSerializer();

            //Alimenta a Variável de Retorno
            var sRetorno = "";

            try
            {
                // The converter claims every type in this assembly, so nested objects of those
                // types are filtered the same way.
                Js.RegisterConverters(new[] { new NullPropertiesConverter() });

                //Maximo Tamanho Maximo
                Js.MaxJsonLength = Int32.MaxValue;

                //Converte a Classe para JSON
                sRetorno = Js.Serialize(objClass);

            }
            catch (Exception)
            {
                throw;
            }

            return sRetorno;
        }

        /// <summary>
        /// CLASSE INTERNA PARA TRATAMENTO DE PROPRIEDADES REFERENTE AO PACOTE "_sPackage"
        /// </summary>
        private class NullPropertiesConverter : JavaScriptConverter
        {
            /// <summary>
            /// NÃO SUPORTADO, O CONVERSOR É USADO APENAS NA CONVERSÃO PARA JSON.
            /// </summary>
            public override object Deserialize(IDictionary<string, object> dictionary, Type type, JavaScriptSerializer serializer)
            {
                // The converter is used for serializing only. Reading JSON with it always throws.
                throw new NotSupportedException();
            }

            /// <summary>
            /// VALIDA SE A PROPRIEDADE A SER ENVIADA É NULL OU "0" CASO SEJA SERÁ IGNORADO NA CONVERSÃO DA CLASSE PACKAGE PARA JSON.
            /// </summary>
            public override IDictionary<string, object> Serialize(object obj, JavaScriptSerializer serializer)
            {
                var retVal = new Dictionary<String, object>();

                foreach (PropertyInfo prop in obj.GetType().GetProperties())
                {
                    var isNullable = prop.PropertyType.IsGenericType && prop.PropertyType.GetGenericTypeDefinition() == typeof(Nullable<>);
                    var ignoreProperty = prop.IsDefined(typeof(ScriptIgnoreAttribute), true);
                    var valorAtual = prop.GetValue(obj, BindingFlags.Public, null, null, null);

                    // This drops any non-nullable value whose text parses as an int and equals 0:
                    // 0, false-like numeric fields, and strings like "0". Examples: _sMoeda "0" is
                    // omitted, as is an int 0. A double 0 with text "0" is also omitted, but 0.5
                    // is kept because it does not parse as int. Nullable properties holding 0 are
                    // kept.
                    if (!isNullable && valorAtual != null && int.TryParse(valorAtual.ToString(), out var valor) ? valor == 0 : false)
                        continue;

                    // Nulls and properties marked ScriptIgnore are left out. Empty strings are
                    // kept.
                    if (valorAtual != null && !ignoreProperty)
                        retVal.Add(prop.Name, valorAtual);
                }
                return retVal;
            }
            public override IEnumerable<Type> SupportedTypes
            {
                get
                {
                    return GetType().Assembly.GetTypes();
                }
            }
        }//END CLASS
    }
}
