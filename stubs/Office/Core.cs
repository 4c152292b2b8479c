// Stand-in for the Office core type library (Microsoft.Office.Core): ribbon callbacks, COM add-in
// list, file dialog filters. COMAddIn, ICTPFactory and ICustomTaskPaneConsumer come from 003's
// Extensibility/IDTExtensibility2.cs, compiled into this assembly.
using System;
using System.Collections;
using System.Collections.Generic;

namespace Microsoft.Office.Core
{
    public interface _IMsoDispObj { }

    public interface IRibbonExtensibility
    {
        string GetCustomUI(string RibbonID);
    }

    public interface IRibbonUI
    {
        void Invalidate();
        void InvalidateControl(string ControlID);
        void ActivateTabMso(string ControlID);
    }

    public interface IRibbonControl
    {
        string Id { get; }
        object Context { get; }
        string Tag { get; }
    }

    public interface COMAddIns : IEnumerable
    {
        int Count { get; }
        COMAddIn Item(ref object Index);
    }

    public enum MsoTriState { msoTrue = -1, msoFalse = 0, msoCTrue = 1, msoTriStateToggle = -3, msoTriStateMixed = -2 }
    public enum MsoTextOrientation { msoTextOrientationHorizontal = 1, msoTextOrientationUpward = 2, msoTextOrientationDownward = 3 }
    public enum MsoFileDialogType { msoFileDialogOpen = 1, msoFileDialogSaveAs = 2, msoFileDialogFilePicker = 3, msoFileDialogFolderPicker = 4 }

    public class FileDialogFilter
    {
        public string Description { get; set; }
        public string Extensions { get; set; }
    }

    /// <summary>1-based, as in Office.</summary>
    public class FileDialogFilters : IEnumerable
    {
        readonly List<FileDialogFilter> _items = new List<FileDialogFilter>();
        public int Count => _items.Count;
        public FileDialogFilter this[int Index] => _items[Index - 1];
        /// <summary>
        /// Position is ignored and the filter always goes last, unlike Office, where Position sets
        /// its place in the list.
        /// </summary>
        public FileDialogFilter Add(string Description, string Extensions, object Position = null)
        {
            var f = new FileDialogFilter { Description = Description, Extensions = Extensions };
            _items.Add(f);
            return f;
        }
        public IEnumerator GetEnumerator() => _items.GetEnumerator();
    }

    public class FileDialog
    {
        public MsoFileDialogType DialogType { get; }
        public FileDialogFilters Filters { get; } = new FileDialogFilters();
        public FileDialog(MsoFileDialogType type) => DialogType = type;
    }
}
