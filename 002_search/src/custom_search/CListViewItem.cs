using System.Windows.Forms;

namespace custom_search
{
	#region CListViewItem class
	/// <summary>
	/// Specialized CList view item holds data from configatron file.
	/// </summary>
	public class CListViewItem : ListViewItem
	{
		#region constructor(s)
		public CListViewItem()
		{
			this.nodeTag = string.Empty;
			this.id = string.Empty;
		}
		#endregion

		#region property(s)
		/// <summary>
		/// Tag value of Node to which the list view item belongs.
		/// </summary>
		private string nodeTag;
		public string TreeNodeTag
		{
			get
			{
				return nodeTag;
			}
			set
			{
				nodeTag = value;
			}
		}

		/// <summary>
		/// Database  control id of the view item.
		/// </summary>
		private string id;
		public string ControlId
		{
			get
			{
				return id;
			}
			set
			{
				id = value;
			}
		}
		#endregion
	}
	#endregion
}
