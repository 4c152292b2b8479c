/*
 * Named font sizes from xxSmall to xxLarge, after Default at zero.
 */
namespace OutlookTemplateDesigner
{
    public enum HtmlFontSize
    {
        Default, xxSmall, xSmall, Small, Medium, Large, xLarge, xxLarge
    }
}
