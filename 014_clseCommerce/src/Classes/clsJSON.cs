using System;
using System.Reflection;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Web.Script.Serialization;

namespace clseCommerce.Classes
{
    class clsJSON
    {
        /// <summary>
        /// Writes the object as JSON, leaving out null properties and those marked ScriptIgnore.
        /// Errors from the serializer reach the caller unchanged.
        /// </summary>
        public static string ClassToJSONIgnoreNull<T>(T objClass)
        {
            JavaScriptSerializer serializer = new JavaScriptSerializer();
            string sJSON = "";
            try
            {
                serializer.RegisterConverters(new[] { new NullPropertiesConverter() });
                // Raises the limit to Int32.MaxValue so large payloads don't throw for exceeding
                // the serializer's default length limit.
                serializer.MaxJsonLength = Int32.MaxValue;
                sJSON = serializer.Serialize(objClass);
            }
            catch (Exception)
            {
                throw;
            }
            return sJSON;
        }

        private class NullPropertiesConverter : JavaScriptConverter
        {
            public override object Deserialize(IDictionary<string, object> dictionary, Type type, JavaScriptSerializer serializer)
            {
                throw new NotSupportedException();
            }
            /// <summary>
            /// Across both branches, every non-null property without ScriptIgnore is written,
            /// including numeric zeros.
            /// </summary>
            public override IDictionary<string, object> Serialize(object obj, JavaScriptSerializer serializer)
            {
                var jsonExampleDict = new Dictionary<string, object>();
                foreach (var prop in obj.GetType().GetProperties())
                {
                    bool isNullable = (prop.PropertyType.IsGenericType && prop.PropertyType.GetGenericTypeDefinition() == typeof(Nullable<>));
                    bool isMarkedScriptIgnored = prop.IsDefined(typeof(ScriptIgnoreAttribute), true);
                    // Reads every public instance property, so a getter that throws will abort the
                    // whole serialization.
                    var propValue = prop.GetValue(obj, BindingFlags.Public, null, null, null);
                    int numero;
                    if (isNullable || propValue == null || (Int32.TryParse(propValue.ToString(), out numero) ? numero : 1) != 0)
                    {
                        if (propValue != null && !isMarkedScriptIgnored)
                        {
                            jsonExampleDict.Add(prop.Name, propValue);
                            continue;
                        }
                    }
                    if (!isNullable && propValue != null && !isMarkedScriptIgnored && Int32.TryParse(propValue.ToString(), out numero))
                    {
                        jsonExampleDict.Add(prop.Name, propValue);
                    }
                }
                return jsonExampleDict;
            }
            public override IEnumerable<Type> SupportedTypes
            {
                // Claims every type in this assembly, so nested objects from it are filtered the
                // same way, not just the root.
                get { return GetType().Assembly.GetTypes(); }
            }
        }
    }
}
