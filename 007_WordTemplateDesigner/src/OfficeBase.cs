using System.Reflection;
using Microsoft.Office.Interop.Word;

namespace WordTemplateDesigner
{
	public partial class Connect
	{
		/// <summary>
		/// Holds the Word application the add-in was connected to.
		/// </summary>
		public class OfficeBase
		{
			private Application word;

			public bool IsWordConnected
			{
				get { return word != null; }
			}

			public void SetApplication(object application)
			{
				string appName = "";
				try
				{
					// Name is read by late binding so any host object can be passed; if that
					// fails, appName stays empty and word stays null.
					appName = application.GetType().InvokeMember("Name", BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance, null, application, null).ToString();
				}
				catch { }

				if (appName.Contains("Word"))
					word = application as Application;
			}

			public Application GetWord()
			{
				return word;
			}
		}
	}
}
