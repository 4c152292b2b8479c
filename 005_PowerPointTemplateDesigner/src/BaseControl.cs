using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace PowerPointTemplateDesigner
{
	/// <summary>
	/// The content control of the task pane, which the host creates by its ProgId; the pane's
	/// own control is added to ChildControls.
	/// </summary>
	[ComVisible(true)]
	[ProgId("PPTDTaskPaneControl.BaseControl")]
	public class BaseControl : UserControl
	{
		public ControlCollection ChildControls
		{
			get { return Controls; }
		}
	}
}
