// Stand-in for Excel (Microsoft.Office.Interop.Excel): the application, workbooks, names and ranges.
using System;
using System.Collections;

namespace Microsoft.Office.Interop.Excel
{
    public class Workbook { }
    public class Range { }
}
