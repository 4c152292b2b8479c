using System.Collections.Generic;
using System.Windows.Forms;
using Microsoft.Office.Core;

namespace WordTemplateDesigner
{

	/// <summary>
	/// A collection containing SharedCustomTaskPanes spawned from a single custom control.
	/// </summary>
	public class SharedCustomTaskPaneCollection
	{
		private ICTPFactory _paneFactory;
		private string _traceFile = "";

		public SharedCustomTaskPaneCollection(ICTPFactory CTPFactoryInst)
		{
			_paneFactory = CTPFactoryInst;
		}

		/// <summary>
		/// Array of SharedCustomTaskPanes in this collection
		/// </summary>
		public List<SharedCustomTaskPane> Items = new List<SharedCustomTaskPane>();

		/// <summary>
		/// Adds a new pane, based on the specified control, to the host application.
		/// </summary>
		/// <param name="control">The WinForms control to embed in the pane.</param>
		/// <param name="Title">The title to display in the pane.</param>
		/// <returns>The new SharedCustomTaskPane that was added.</returns>
		public SharedCustomTaskPane Add(Control control, string Title, string traceFile)
		{
			// The last trace file passed is kept; an empty string turns tracing off for this and
			// later calls.
			_traceFile = traceFile;
			if (!string.IsNullOrEmpty(_traceFile))
			{
				Connect.WriteTraceText(_traceFile, "TDA: Before new SharedCustomTaskPane");
			}
			SharedCustomTaskPane newPane = new SharedCustomTaskPane(control, Title, _paneFactory);
			if (!string.IsNullOrEmpty(_traceFile))
			{
				Connect.WriteTraceText(_traceFile, "TDA: After new SharedCustomTaskPane");
			}
			Items.Add(newPane);
			return newPane;
		}

		/// <summary>
		/// Removes a pane from the host application.
		/// </summary>
		/// <param name="pane">The pane to remove</param>
		public void Remove(SharedCustomTaskPane pane)
		{
			// Removed from the list before disposing, so a failure in Dispose never leaves a
			// disposed pane listed.
			Items.Remove(pane);
			pane.Dispose();
		}

		/// <summary>
		/// Number of SharedCustomTaskPanes in this collection
		/// </summary>
		public int Count { get { return Items.Count; } }
	}
}
