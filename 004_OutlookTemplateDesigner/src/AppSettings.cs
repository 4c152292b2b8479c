/*
 * Gives the program's folder, from the running assembly's location, and its product name, read
 * from the assembly's AssemblyProduct attribute or else the fixed name below.
 */
using System.IO;
using System.Reflection;

namespace OutlookTemplateDesigner
{
    static class AppSettings
    {
        private const string product = "HTML Template Designer";

        /// <summary>
        /// Folder of the program, where the dummy pictures are.
        /// </summary>
        public static string AppPath
        {
            get
            {
                return Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            }
        }

        public static string AppProduct
        {
            get
            {
                try
                {
                    // With no such attribute the array is empty, so index 0 throws and the catch
                    // leads to the fixed name.
                    var dda = (AssemblyProductAttribute)Assembly.GetExecutingAssembly().GetCustomAttributes(typeof(AssemblyProductAttribute), false)[0];
                    return dda.Product;
                }
                catch
                {
                }

                return product;
            }
        }
    }
}
