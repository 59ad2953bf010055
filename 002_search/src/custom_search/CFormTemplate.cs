using System.Windows.Forms;

namespace form_template
{
	/// <summary>
	/// Form whose search results CSearch shows; its Text goes into the title and the rows.
	/// </summary>
	public class CFormTemplate : Form
	{
	}
}
