using System.Windows.Forms;

namespace panel_template
{
	/// <summary>
	/// Panel that CSearch uses for its title bar and for the pane holding the list view.
	/// </summary>
	public class CPanelTemplate : Panel
	{
	}
}
