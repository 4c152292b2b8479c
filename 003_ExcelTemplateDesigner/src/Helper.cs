/*
 * Provides text helpers for captions read from XML control elements, plus a routine that releases
 * COM objects and forces garbage collection.
 */
using System;
using System.Xml.Linq;
using exc = Microsoft.Office.Interop.Excel;

namespace ExcelTemplateDesigner
{
	static class Helper
	{
		internal const string NodeKeyPrefix = "k";
		internal static string SplitCamelCase(String text)
		{
			// Inserts a space at each lower-to-upper case boundary, so "LabelAndValue" becomes
			// "Label And Value". Adjacent capitals stay joined, so "XMLNodes" is unchanged.
			return System.Text.RegularExpressions.Regex.Replace(text, "([a-z])([A-Z])", "$1 $2");
		}

		internal static string GetAttributeValue(XElement element, string attributeName)
		{
			if (element.Attribute(attributeName) == null)
			{
				return "";
			}
			else
			{
				return element.Attribute(attributeName).Value;
			}
		}

		internal static string GetControlCaption(XElement controlElement)
		{
			// Falls back to the Name attribute when Caption is missing or empty, then drops
			// accelerator ampersands and trailing colons. For example, "&Name:" gives "Name", and
			// a null element gives an empty string.
			string caption = "";
			if (controlElement != null)
			{
				caption = Helper.GetAttributeValue(controlElement, NamedItems.XMLAttributes.Caption.ToString());
				if (string.IsNullOrEmpty(caption))
				{
					caption = Helper.GetAttributeValue(controlElement, NamedItems.XMLAttributes.Name.ToString());
				}
				caption = Helper.RemoveAmpersand(caption).TrimEnd(':');
			}
			return caption;
		}

		internal static string RemoveAmpersand(string caption)
		{
			string result = "";

			for (int i = 0; i < caption.Length; i++)
			{
				string thisChar = caption.Substring(i, 1);
				// A lone "&" is dropped and a doubled "&&" yields one "&", so "Save && &Exit"
				// gives "Save & Exit".
				if (thisChar == "&")
				{
					if ((i < caption.Length - 1) && (caption.Substring(i + 1, 1) == "&"))
					{
						result += thisChar;
						i += 1;
					}
				}
				else
				{
					result += thisChar;
				}
			}
			return result;
		}
		public static void ReleaseComObjects(params object[] comObjects)
		{
			foreach (Object obj in comObjects)
			{
				if (obj != null)
				{
					try
					{

						System.Runtime.InteropServices.Marshal.ReleaseComObject(obj);

					}
					catch { }
					GC.Collect();
					GC.WaitForPendingFinalizers();
					GC.Collect();
					GC.WaitForPendingFinalizers();
				}
			}
		}
	}
}
