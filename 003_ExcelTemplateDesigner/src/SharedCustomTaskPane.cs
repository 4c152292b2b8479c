using System.Windows.Forms;
using Microsoft.Office.Core;

namespace ExcelTemplateDesigner
{
/// <summary>
/// Wrapper for the Microsoft.Office.Core.CustomTaskPane class.
/// </summary>
	public class SharedCustomTaskPane
	{
		private Control _control;
		private CustomTaskPane _taskPane;
		private BaseControl _base;
		string _title = string.Empty;

		public string Title { get { return _title; } }

		/// <summary>
		/// Event fired when the Visible property changes.
		/// </summary>
		public event System.EventHandler VisibleChanged;

		/// <summary>
		/// Event fired when the pane is moved from one dock position to another
		/// </summary>
		public event System.EventHandler PositionChanged;
	

		/// <summary>
		/// Gets or sets the position of the pane within the host application's window
		/// </summary>
		public MsoCTPDockPosition DockPosition
		{
			get { return _taskPane.DockPosition; }
			set { _taskPane.DockPosition = value; }
		}
		/// <summary>
		/// Indicates whether or not the pane is visible
		/// </summary>
		public bool Visible
		{
			get { return _taskPane.Visible; }
			set { _taskPane.Visible = value; }
		}

		/// <summary>
		/// Gets or sets the pane height.
		/// </summary>
		public int Height
		{
			get { return _taskPane.Height; }
			set { _taskPane.Height = value; }
		}

		/// <summary>
		/// The control embedded in the pane.
		/// </summary>
		public Control Control
		{
			get { return _control; }
		}

		/// <summary>
		/// Create a new SharedCustomTaskPane
		/// </summary>
		/// <param name="control">The control to embed in the pane.</param>
		/// <param name="Title">The title displayed in the pane header.</param>
		public SharedCustomTaskPane(Control control, string Title, ICTPFactory CTPFactoryInst)
		{
			_control = control;
			_title = Title;
			// The ProgID must name a registered COM control castable to BaseControl, otherwise the
			// cast below fails.
			_taskPane = CTPFactoryInst.CreateCTP("ETDTaskPaneControl.BaseControl", Title);
			// Pane width and inner height are set from the embedded control, 20 extra pixels wide
			// and 2 extra high, so a 300 pixel wide control gives a 320 pixel pane.
			_taskPane.Width = control.Width + 20;
			_base = (BaseControl)_taskPane.ContentControl;
			_base.ChildControls.Add(control);
			_base.Height = control.Height + 2;
		}

		/// <summary>
		/// Disposes the pane.
		/// </summary>
		public void Dispose()
		{
			try
			{
				// The pane is hidden and deleted from the host first, on its own, so a failure
				// here still lets the controls below be disposed.
				_taskPane.Visible = false;
				_taskPane.Delete();
			}
			catch { }
			try
			{
				// Each field is cleared right after its control is disposed; an exception part way
				// leaves later fields set.
				_control.Dispose();
				_control = null;
				_base.Dispose();
				_base = null;
			}
			catch { }
			// Forced collection makes the released COM wrappers let go of the pane before the host
			// closes it.
			System.GC.Collect();
			System.GC.Collect();
			System.GC.WaitForPendingFinalizers();
		}
	}
}
