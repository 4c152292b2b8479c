/*
 * Holds display-name lists and numeric enums for tree view nodes, XML nodes and attributes,
 * control types and view settings. The lists follow enum order: a TVNodeNames position is one less
 * than the TVNodes value, and an AccessCurrentView position equals the CurrentView value.
 */
using System.Collections.Generic;

namespace ExcelTemplateDesigner
{
	static class NamedItems
	{
		/// <summary>
		/// Has thirteen entries, one per TVNodes member in value order, with multiword members
		/// spelled out with spaces.
		/// </summary>
		internal static List<string> TVNodeNames = new List<string>(new string[] {
			TVNodes.Table.ToString(),
			TVNodes.Query.ToString(),
			TVNodes.Form.ToString(),
			TVNodes.Control.ToString(),
			TVNodes.Label.ToString(),
			TVNodes.Value.ToString(),
			                           "Display Value",
			                           "Bound Value",
			                           "Label and Value",
			                           "Optional Space",
			                           "Optional Carriage Return",
			                          TVNodes.Image.ToString(),
			                          "Label and Image"
			                          });

		/// <summary>
		/// Has eight entries; "Form" and "Report" stand at positions 1 and 6, where CurrentView has
		/// FormBrowse and ReportBrowse.
		/// </summary>
		internal static List<string> AccessCurrentView = new List<string>(new string[] {
			"Design",
			"Form","Datasheet",
			"PivotTable",
			"PivotChart",
			"Preview",
			"Report",
			"Layout"
		});

		internal static List<string> AccessObjectTypes = new List<string>(new string[] {
			"Table",
			"Query",
			"Form",
			"Report",
			"Macro",
			"Module",
			"DataAccessPage",
			"ServerView",
			"Diagram",
			"StoredProcedure",
			"Function"
		});

		/// <summary>
		/// Values start at 1, so value 9, LabelAndValue, sits at TVNodeNames position 8.
		/// </summary>
		internal enum TVNodes
		{
			Table = 1,
			Query = 2,
			Form = 3,
			Control = 4,
			Label = 5,
			Value = 6,
			DisplayValue = 7,
			BoundValue = 8,
			LabelAndValue = 9,
			OptionalSpace = 10,
			OptionalCarriageReturn = 11,
			Image = 12,
			LabelAndImage = 13
		}

		internal enum TypeNamedItems
		{
			XMLNodes,
			XMLAttributes,
			XMLControlTypes,
			TVNodes,
			CurrentView,
			FormDefaultView,
			AccessObjectTypes
		}

		/// <summary>
		/// Attribute names are taken with ToString, so Caption yields the attribute name "Caption"
		/// read in GetControlCaption.
		/// </summary>
		internal enum XMLAttributes
		{
			Name = 0,
			Caption = 1,
			ControlType = 2,
			CurrentView = 3,
			Number = 4,
			HasRecordset = 5,
			ControlSource = 6,
			DefaultView = 7,
			Section = 8,
			SelTop = 9,
			Image = 10,
			TextFormat = 11
		}

		internal enum XMLControlTypes
		{
			TextBox = 1,
			ComboBox = 2,
			ListBox = 3,
			OptionGroup = 4,
			BoundObjectFrame = 5,
			CheckBox = 6,
			ToggleButton = 7,
			OptionButton = 8,
			Subform = 9,
			TabControl = 10,
			CustomControl = 11,
			Attachment = 12
		}


		internal enum XMLNodes
		{
			NotDefined = 0,
			Table = 1,
			Query = 2,
			Form = 3,
			Stucture = 4,
			Sections = 5,
			Section = 6,
			Controls = 7,
			Control = 8,
			Data = 9,
			Records = 10,
			Record = 11,
			DisplayValue = 12,
			BoundValue = 13,
			Page = 14,
			Image = 15,
			RichText = 16,
			PlainText = 17
		}

		internal enum CurrentView
		{
			/// <summary>
			/// NotDefined at -1 lies outside the 0 to 7 range shared by the other members and by
			/// AcCurrentView.
			/// </summary>
			NotDefined = -1,
			Design = 0,
			FormBrowse = 1,
			Datasheet = 2,
			PivotTable = 3,
			PivotChart = 4,
			Preview = 5,
			ReportBrowse = 6,
			Layout = 7
		}

		internal enum AcCurrentView
		{
			acCurViewDesign = 0,
			acCurViewFormBrowse = 1,
			acCurViewDatasheet = 2,
			acCurViewPivotTable = 3,
			acCurViewPivotChart = 4,
			acCurViewPreview = 5,
			acCurViewReportBrowse = 6,
			acCurViewLayout = 7
		}

		/// <summary>
		/// Values 0 to 5 match AcDefView member for member.
		/// </summary>
		internal enum FormDefaultView
		{
			SingleForm = 0,
			ContinuousForm = 1,
			Datasheet = 2,
			PivotTable = 3,
			PivotChart = 4,
			SplitForm = 5
		}

		internal enum FormRecordset
		{
			NoRecordset = 0,
			HasRecordset = 1
		}

		internal enum AcDefView
		{
			acDefViewSingle = 0,
			acDefViewContinuous = 1,
			acDefViewDatasheet = 2,
			acDefViewPivotTable = 3,
			acDefViewPivotChart = 4,
			acDefViewSplitForm = 5
		}

	}
}
