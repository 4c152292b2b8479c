/*
 * Seven numbered size steps, followed by NA as the last value.
 */
namespace OutlookTemplateDesigner
{
    public enum FontSize
    {
        One, Two, Three, Four, Five, Six, Seven, NA
    }
}
