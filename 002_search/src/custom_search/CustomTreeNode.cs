using System.Windows.Forms;

namespace CustomTreeView
{
	/// <summary>
	/// Tree node that carries an ID; CSearch keeps it in the Tag of the rows it adds for the node.
	/// </summary>
	public class CustomTreeNode : TreeNode
	{
		private string id;
		public string ID
		{
			get
			{
				return this.id;
			}
			set
			{
				this.id = value;
			}
		}
	}
}
