/*
 * Heading levels whose numeric values equal their level, one to five.
 */
namespace OutlookTemplateDesigner
{
    public enum HtmlHeadingType
    {
        H1 = 1, H2 = 2, H3 = 3, H4 = 4, H5 = 5
    }
}
