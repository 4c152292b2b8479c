/*
 * Reports facts about the running assembly: its folder, the product version from its file version
 * resource, and its product and title attributes. The product and title getters read the first
 * matching attribute and fall back to the fixed product name when the attribute is absent or the
 * lookup throws. Nothing is cached, so each read queries reflection again.
 */
using System.Diagnostics;
using System.IO;
using System.Reflection;

namespace PowerPointTemplateDesigner
{
    static class AppSettings
    {
        private const string product = "PowerPoint Template Designer";

        public const string SupportEmail = "support@calvetro.example";

        public static string AppPath
        {
            get
            {
                return Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            }
        }

        public static string AppProductVersion
        {
            get
            {
                var location = Assembly.GetExecutingAssembly().Location;
                // ProductVersion comes from the file's version resource, so it can differ from the
                // assembly version.
                return FileVersionInfo.GetVersionInfo(location).ProductVersion;
            }
        }

        public static string AppProduct
        {
            get
            {
                try
                {
                    // Indexing [0] throws when no AssemblyProductAttribute is declared; the empty
                    // catch turns that into the fallback below.
                    var dda = (AssemblyProductAttribute)Assembly.GetExecutingAssembly().GetCustomAttributes(typeof(AssemblyProductAttribute), false)[0];
                    return dda.Product;
                }
                catch
                {
                }

                return product;
            }
        }

        public static string AppTitle
        {
            get
            {
                try
                {
                    object[] attributes = Assembly.GetExecutingAssembly().GetCustomAttributes(typeof(AssemblyTitleAttribute), false);
                    AssemblyTitleAttribute titleAttribute = (AssemblyTitleAttribute)(attributes[0]);
                    return titleAttribute.Title;
                }
                catch
                {
                }

                return product;
            }
        }
    }
}
