/*
 * Holds fixed name lists and enums that map between display text, Access-style view and object
 * names, and the element, attribute and control-type names used in the XML and the tree view. The
 * lists have no link to the enums in code, but their order lines up with them position by
 * position, so reordering one side breaks that pairing. Several enum member names are also matched
 * as text elsewhere, such as against a control's type string, so renaming a member changes what
 * matches.
 */
using System.Collections.Generic;

namespace OutlookTemplateDesigner
{
    static class NamedItems
    {
        /// <summary>
        /// Thirteen entries in the same order as TVNodes, which starts at 1: index 0 "Table" pairs
        /// with TVNodes.Table = 1, so an entry's index is its enum value minus one.
        /// </summary>
        static internal List<string> TVNodeNames = new List<string>()
        {
            "Table",
            "Query",
            "Form",
            "Control",
            "Label",
            "Value",
            "Display Value",
            "Bound Value",
            "Label and Value",
            "Optional Space",
            "Optional Carriage Return",
            "Image",
            "Label and Image"
        };

        /// <summary>
        /// Eight entries that line up with CurrentView and AcCurrentView from Design (0) to Layout
        /// (7); CurrentView.NotDefined has no entry.
        /// </summary>
        static internal List<string> AccessCurrentView = new List<string> { 
            "Design",
            "Form",
            "Datasheet",
            "PivotTable",
            "PivotChart",
            "Preview",
            "Report",
            "Layout"
        };

        static internal List<string> AccessObjectTypes = new List<string> {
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
        };

        /// <summary>
        /// Values 0 to 7 equal the AcCurrentView values at the same position, so a cast between the
        /// two keeps the view; NotDefined sits outside that range at -1.
        /// </summary>
        internal enum CurrentView
        {
            NotDefined = -1,
            Design,
            FormBrowse,
            Datasheet,
            PivotTable,
            PivotChart,
            Preview,
            ReportBrowse,
            Layout
        }

        internal enum AcCurrentView
        {
            acCurViewDesign,
            acCurViewFormBrowse,
            acCurViewDatasheet,
            acCurViewPivotTable,
            acCurViewPivotChart,
            acCurViewPreview,
            acCurViewReportBrowse,
            acCurViewLayout
        }

        internal enum AcDefView
        {
            acDefViewSingle,
            acDefViewContinuous,
            acDefViewDatasheet,
            acDefViewPivotTable,
            acDefViewPivotChart,
            acDefViewSplitForm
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
        /// NodeDropper compares Table.ToString() to a control's type string with exact case, so
        /// member names here are part of the data format.
        /// </summary>
        internal enum XMLNodes
        {
            NotDefined,
            Table,
            Query,
            Form,
            Stucture,
            Sections,
            Section,
            Controls,
            Control,
            Data,
            Records,
            Record,
            DisplayValue,
            BoundValue,
            Page,
            Image,
            RichText,
            PlainText
        }

        internal enum XMLAttributes
        {
            Name,
            Caption,
            ControlType,
            CurrentView,
            Number,
            HasRecordset,
            ControlSource,
            DefaultView,
            Section,
            SelTop,
            Image,
            TextFormat
        }

        /// <summary>
        /// Numbering starts at 1. NodeDropper lowercases the CheckBox and Attachment names and
        /// compares them to the control type, so these names must keep their spelling.
        /// </summary>
        internal enum XMLControlTypes
        {
            TextBox=1,
            ComboBox,
            ListBox,
            OptionGroup,
            BoundObjectFrame,
            CheckBox,
            ToggleButton,
            OptionButton,
            Subform,
            TabControl,
            CustomControl,
            Attachment
        }

        internal enum TVNodes
        {
            Table=1,
            Query,
            Form,
            Control,
            Label,
            Value,
            DisplayValue,
            BoundValue,
            LabelAndValue,
            OptionalSpace,
            OptionalCarriageReturn,
            Image,
            LabelAndImage
        }

        internal enum FormRecordset
        {
            NoRecordset,
            HasRecordset
        }

        internal enum FormDefaultView
        {
            SingleForm,
            ContinuousForm,
            Datasheet,
            PivotTable,
            PivotChart,
            SplitForm
        }
    }
}
