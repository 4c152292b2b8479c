namespace PowerPointTemplateDesigner
{
	/// <summary>
	/// The attribute, control and node names of the catalogue that the tree and the drop use.
	/// </summary>
	static class NamedItems
	{
		internal enum XMLAttributes
		{
			Name = 0,
			Caption = 1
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
			Form = 3
		}
	}
}
