/*
 * Static helpers for turning catalogue XML into display text and for releasing COM objects.
 * GetControlCaption reads the Caption attribute, falls back to Name, then drops mnemonic
 * ampersands and trailing colons. A missing attribute reads as an empty string rather than null.
 */
using System;
using System.Text.RegularExpressions;
using System.Xml.Linq;

namespace PowerPointTemplateDesigner
{
    internal static class Helper
    {
        internal const string NodeKeyPrefix = "k";

        internal static string SplitCamelCase(string text)
        {
            // Inserts a space at each lower-to-upper change, e.g. "FirstName" becomes "First
            // Name"; a run of capitals such as "ID" stays together.
            return Regex.Replace(text, "([a-z])([A-Z])", "$1 $2");
        }

        internal static string GetAttributeValue(XElement element, string attributeName)
        {
            if (element.Attribute(attributeName) == null)
                return "";

            return element.Attribute(attributeName).Value;
        }

        internal static string GetControlCaption(XElement controlElement)
        {
            string caption = "";
            if (controlElement != null)
            {
                caption = GetAttributeValue(controlElement, NamedItems.XMLAttributes.Caption.ToString());
                if (string.IsNullOrEmpty(caption))
                {
                    caption = GetAttributeValue(controlElement, NamedItems.XMLAttributes.Name.ToString());
                }

                // E.g. "&Name:" gives "Name" and "A && B" gives "A & B".
                caption = RemoveAmpersand(caption).TrimEnd(':');
            }

            return caption;
        }

        /// <summary>
        /// A single &amp; is dropped and a doubled &amp;&amp; becomes one &amp;; a lone &amp; at
        /// the end is also dropped.
        /// </summary>
        internal static string RemoveAmpersand(string caption)
        {
            string c = "";
            for (int i = 0; i < caption.Length; i++)
            {
                string s = caption.Substring(i, 1);
                if (s == "&")
                {
                    if (i < caption.Length - 1 && caption.Substring(i + 1, 1) == "&")
                    {
                        c = c + s;
                        i++;
                    }
                }
                else
                {
                    c = c + s;
                }
            }

            return c;
        }

        /// <summary>
        /// Releases each non-null object, ignoring release errors, and forces two collection passes
        /// after each one; null entries are skipped without collecting.
        /// </summary>
        public static void ReleaseComObjects(params object[] comObjects)
        {
            foreach (object comObject in comObjects)
            {
                if (comObject != null)
                {
                    try
                    {
                        System.Runtime.InteropServices.Marshal.ReleaseComObject(comObject);
                    }
                    catch
                    {
                    }

                    GC.Collect();
                    GC.WaitForPendingFinalizers();
                    GC.Collect();
                    GC.WaitForPendingFinalizers();
                }
            }
        }
    }
}
