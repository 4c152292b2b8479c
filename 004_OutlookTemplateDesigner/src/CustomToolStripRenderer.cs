using System.Windows.Forms;

namespace OutlookTemplateDesigner
{
  /// <summary>
  /// The flat look of the ribbon's tool strips: square edges and no border.
  /// </summary>
  public class CustomToolStripRenderer : ToolStripProfessionalRenderer
  {
    public CustomToolStripRenderer()
    {
      RoundedEdges = false;
    }

    protected override void OnRenderToolStripBorder(ToolStripRenderEventArgs e)
    {
    }
  }
}
