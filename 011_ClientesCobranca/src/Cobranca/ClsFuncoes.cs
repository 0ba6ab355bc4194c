/*
 * Turns a name into its enum value as an int, ignoring case, and gives -1 when parsing fails.
 */
using System;

namespace Cobranca {
    class clsFuncoes {
        public static int GetEnumValueFromString<T>(string description)
        {
            try
            {
                var type = typeof(T);
                return (int)Enum.Parse(type, description, true);
            }
            catch (Exception)
            {
                return (-1);
            }
        }
    }
}
