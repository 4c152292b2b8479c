/*
 * Three display choices: yes, no or automatic, in that order.
 */
namespace OutlookTemplateDesigner
{
    public enum DisplayScrollBarOption
    {
        Yes, No, Auto
    }
}
