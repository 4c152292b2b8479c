/*
 * Horizontal alignment choices, with Default first so it is the zero value.
 */
namespace OutlookTemplateDesigner
{
    public enum HorizontalAlignOption
    {
        Default, Left, Center, Right
    }
}
