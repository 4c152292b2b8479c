/*
 * Signatures for find and replace operations, each taking the search text plus whole-word and case
 * flags; replace-all returns an int, and reset takes nothing.
 */
namespace OutlookTemplateDesigner
{
    internal delegate bool FindFirstDelegate(string findText, bool matchWhole, bool matchCase);
    internal delegate bool FindNextDelegate(string findText, bool matchWhole, bool matchCase);
    internal delegate int FindReplaceAllDelegate(string findText, string replaceText, bool matchWhole, bool matchCase);
    internal delegate bool FindReplaceOneDelegate(string findText, string replaceText, bool matchWhole, bool matchCase);
    internal delegate void FindReplaceResetDelegate();
}
