/*
 * Remembers the slide shown in PowerPoint's active window. The constructor takes it from the given
 * presentation's application, and ActiveSlide fills it from the shared host only while it is still
 * null. After that, the same slide is returned even if another slide becomes active.
 */
using System.Windows.Forms;
using Microsoft.Office.Core;
using Microsoft.Office.Interop.PowerPoint;

namespace PowerPointTemplateDesigner
{
    internal class PowerPointHelper
    {
        #region Private

        private Slide _slide;
        #endregion


        #region Internal methods

        internal Slide ActiveSlide()
        {
            if (_slide == null && Connect.office.GetPowerPoint().ActiveWindow != null)
                _slide = (Slide)Connect.office.GetPowerPoint().ActiveWindow.View.Slide;

            return _slide;
        }

        #endregion

        /// <summary>
        /// With a null presentation or no active window, _slide stays null until ActiveSlide finds
        /// one.
        /// </summary>
        internal PowerPointHelper(Presentation Presentation)
        {
            if (Presentation != null)
            {
                if (Presentation.Application.ActiveWindow == null)
                    return;

                _slide = (Slide)Presentation.Application.ActiveWindow.View.Slide;
            }
        }
    }
}
