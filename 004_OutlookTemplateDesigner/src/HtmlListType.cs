/*
 * Two list kinds; Ordered comes first and so is the zero value.
 */
namespace OutlookTemplateDesigner
{
    public enum HtmlListType
    {
        Ordered, Unordered
    }
}
