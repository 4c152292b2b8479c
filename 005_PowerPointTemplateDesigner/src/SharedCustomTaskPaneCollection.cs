/*
 * Wraps Office custom task panes so a Windows Forms control can be shown inside one. The
 * collection keeps the factory passed to its constructor. On Add it builds a SharedCustomTaskPane,
 * writing trace lines before and after when a trace file is given, and keeps the pane in Items
 * until Remove. Each pane asks the factory for a pane whose content is a BaseControl and puts the
 * caller's control inside it. It passes dock position, visibility and height through to the Office
 * pane.
 */
using System;
using System.Collections.Generic;
using Microsoft.Office.Core;
using System.Windows.Forms;

namespace PowerPointTemplateDesigner
{
    public class SharedCustomTaskPaneCollection
    {

        public List<SharedCustomTaskPane> Items = new List<SharedCustomTaskPane>();
		private ICTPFactory _paneFactory;
        /// <summary>
        /// Each Add call overwrites this, so it holds the trace file of the most recent call.
        /// </summary>
        private string _traceFile = "";
		
		public SharedCustomTaskPaneCollection(ICTPFactory CTPFactoryInst)
        {
            _paneFactory = CTPFactoryInst;
        }
		
		public SharedCustomTaskPane Add(System.Windows.Forms.Control control, string Title, string traceFile)
        {
            SharedCustomTaskPane scPane;

            this._traceFile = traceFile;
            if (!string.IsNullOrEmpty(this._traceFile))
            {
                Connect.WriteTraceText(this._traceFile, "PPTD: Before new SharedCustomTaskPane", false);
            }

            scPane = new SharedCustomTaskPane(control, Title, this._paneFactory);
            if (!string.IsNullOrEmpty(this._traceFile))
            {
                Connect.WriteTraceText(this._traceFile, "PPTD: After new SharedCustomTaskPane", false);
            }
            Items.Add(scPane);
            return scPane;
        }

        /// <summary>
        /// Disposes the pane even when it was not in Items, because Items.Remove returning false is
        /// ignored.
        /// </summary>
        public void Remove(SharedCustomTaskPane pane)
        {
            Items.Remove(pane);
            pane.Dispose();
        }

        public int Count
        {
            get { return Items.Count; }
        }

    }

    public class SharedCustomTaskPane
    {
        public string Title
        {
            get { return _title; }
        }

        public MsoCTPDockPosition DockPosition
        {
            get { return _taskPane.DockPosition; }
            set { _taskPane.DockPosition = value; }
        }

        public bool Visible
        {
            get { return _taskPane.Visible; }
            set { _taskPane.Visible = value; }
        }

        public int Height
        {
            get { return _taskPane.Height; }
            set { _taskPane.Height = value; }
        }

        public System.Windows.Forms.Control Control
        {
            get { return _control; }
        }

        private string _title = string.Empty;
        private System.Windows.Forms.Control _control;        
        private Microsoft.Office.Core.CustomTaskPane _taskPane;
        private BaseControl _base;

        public SharedCustomTaskPane(System.Windows.Forms.Control control, string Title, ICTPFactory CTPFactoryInst)
        {
            _control = control;
            _title = Title;
            // The cast in the next lines throws if the content created for this name is not a
            // BaseControl.
            this._taskPane = CTPFactoryInst.CreateCTP("PPTDTaskPaneControl.BaseControl", Title, Type.Missing);
            // The pane is made 20 wider than the control, so a 300-wide control gives a 320-wide
            // pane.
            this._taskPane.Width = control.Width + 20;
            this._base = (BaseControl)this._taskPane.ContentControl;
            _base.ChildControls.Add(control);
            // The host is made 2 taller than the child, so a 400-high control gives a 402-high
            // host.
            _base.Height = _control.Height + 2;
        }

        public void Dispose()
        {
            // The pane is hidden and deleted from Office; either can throw once Office has torn
            // it down, and the failure is ignored so the control is still freed.
            try
            {
                _taskPane.Visible = false;
                _taskPane.Delete();
            }
            catch {}

            try
            {
                _control.Dispose();
                _control = null;
                _base.Dispose();
                _base = null;
            }
            catch { }

            // Forces collections and waits for finalizers, so objects released above are finalized
            // before Dispose returns.
            GC.Collect();
            GC.Collect();
            GC.WaitForPendingFinalizers();
        }

    }

}
