/*
 * Reads the executing assembly's folder, file product version, product and title, and falls back
 * to a fixed product name when an attribute is absent.
 */
using System.Diagnostics;
using System.IO;
using System.Reflection;

namespace WordTemplateDesigner
{
	static class AppSettings
	{

		const string product = "Word Template Designer";
		public const string SupportEmail = "support@templatedesigner.example";

		public static string AppPath
		{
			get { return Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location); }
		}

		public static string AppProductVersion
		{
			get { return FileVersionInfo.GetVersionInfo(Assembly.GetExecutingAssembly().Location).ProductVersion; }
		}

		public static string AppProduct
		{
			get
			{
				try
				{
					// Without an AssemblyProductAttribute the array is empty, so the index throws
					// and the catch falls through to the constant.
					object[] attributes = Assembly.GetExecutingAssembly().GetCustomAttributes(typeof(AssemblyProductAttribute), false);
					return ((AssemblyProductAttribute)attributes[0]).Product;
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
					// The title uses the same fallback: a missing AssemblyTitleAttribute yields
					// the product name.
					object[] attributes = Assembly.GetExecutingAssembly().GetCustomAttributes(typeof(AssemblyTitleAttribute), false);
					return ((AssemblyTitleAttribute)attributes[0]).Title;
				}
				catch
				{
				}

				return product;
			}
		}
	}
}
