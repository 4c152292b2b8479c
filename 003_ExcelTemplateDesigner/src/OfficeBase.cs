/*
 * Holds the host Excel application and the add-in's registration data for Connect's static office
 * instance. The constructor adds only the EXCEL entry, so AddApplication with any other type
 * throws KeyNotFoundException. SetApplication keeps the host only when its Name contains "Excel",
 * and GetExcel returns null until then.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using Microsoft.Office.Interop.Excel;

namespace ExcelTemplateDesigner
{
	public partial class Connect
	{
		public class OfficeBase
		{
			public enum APPTYPE
			{
				EXCEL,
				POWERPOINT,
				WORD,
				OUTLOOK
			}

			private Dictionary<APPTYPE, OfficeAddinInfo> addinInfo = new Dictionary<APPTYPE, OfficeAddinInfo>();
			private Microsoft.Office.Interop.Excel.Application excel;

			public OfficeBase()
			{
				addinInfo.Add(APPTYPE.EXCEL, new OfficeAddinInfo());
			}

			public bool IsExcelConnected
			{
				get { return excel != null; }
			}

			public void AddApplication(APPTYPE type, string name, string description)
			{
				addinInfo[type].App = type.ToString();
				addinInfo[type].AddinName = name;
				addinInfo[type].AddinDescription = description;
				addinInfo[type].IsUsed = true;
			}

			public void SetApplication(object application)
			{
				string appName = "";
				try
				{
					// Late-bound reading of Name works on any COM host; any failure leaves appName
					// empty, and the stored application stays unchanged.
					appName = application.GetType().InvokeMember("Name", BindingFlags.GetProperty | BindingFlags.Public | BindingFlags.Instance, null, application, null).ToString();
				}
				catch { }

				if (appName.Contains("Excel"))
					excel = application as Microsoft.Office.Interop.Excel.Application;
			}

			public Application GetExcel()
			{
				return excel;
			}

			/// <summary>
			/// Returns a new list, though the info objects in it are the same instances held in the
			/// dictionary.
			/// </summary>
			public List<OfficeAddinInfo> GetAddins()
			{
				List<OfficeAddinInfo> list = new List<OfficeAddinInfo>();

				foreach (OfficeAddinInfo a in addinInfo.Values)
					list.Add(a);

				return list;
			}

			public class OfficeAddinInfo
			{
				public string App { get; set; }

				public string AddinName { get; set; }

				public string AddinDescription { get; set; }
				public bool IsUsed { get; set; }
			}
		}
	}
}
