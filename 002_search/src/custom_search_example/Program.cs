/*
 * Example for the custom_search library: a CFormTemplate holding a tree of CustomTreeNodes, a search
 * box and a CSearch panel. "Find in XML" lists the XML results of the typed text, "Find in tree" walks
 * the tree from the selected node (the root when none is selected). Opening a row shows what
 * OnListViewRowDblClick receives in the line at the bottom.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Xml;
using custom_search;
using form_template;
using resource_handler;
using CustomTreeView;

namespace custom_search_example
{
	public class ExampleForm : CFormTemplate
	{
		/// <summary>
		/// One SEARCH_XML element per field. Its text is upper case because FindItem upper-cases the
		/// search text; FIELD_NAME holds the label still XML-encoded, as AddToTheList decodes it.
		/// </summary>
		private const string SEARCH_CONTENT = "<SEARCH>" +
			"<SEARCH_XML TREE_NODE=\"PUMP\" FIELD_ID=\"F1\" FIELD_NAME=\"Flow rate\">FLOW RATE</SEARCH_XML>" +
			"<SEARCH_XML TREE_NODE=\"VALVE\" FIELD_ID=\"F2\" GRID_NAME=\"G2\" FIELD_NAME=\"Pressure &amp;amp; flow\">PRESSURE &amp; FLOW</SEARCH_XML>" +
			"</SEARCH>";

		private TextBox searchBox = new TextBox();
		private TreeView tree = new TreeView();
		private Label openedLabel = new Label();
		private CSearch search;

		public ExampleForm()
		{
			this.Text = "Plant settings";
			this.ClientSize = new Size(640, 480);

			Panel searchBar = new Panel();
			searchBar.Dock = DockStyle.Top;
			searchBar.Height = 30;
			this.searchBox.SetBounds(5, 5, 200, 20);
			Button xmlButton = new Button();
			xmlButton.Text = "Find in XML";
			xmlButton.SetBounds(210, 3, 110, 24);
			xmlButton.Click += new EventHandler(this.FindInXmlClick);
			Button treeButton = new Button();
			treeButton.Text = "Find in tree";
			treeButton.SetBounds(325, 3, 110, 24);
			treeButton.Click += new EventHandler(this.FindInTreeClick);
			searchBar.Controls.AddRange(new Control[] { this.searchBox, xmlButton, treeButton });

			CustomTreeNode root = NewNode("Plant", "PLANT", "1");
			CustomTreeNode pumps = NewNode("Pumps", "PUMPS", "2");
			pumps.Nodes.Add(NewNode("Pump A", "PUMP", "3"));
			pumps.Nodes.Add(NewNode("Pump B", "PUMP", "4"));
			CustomTreeNode valves = NewNode("Valves & Taps", "VALVES", "5");
			valves.Nodes.Add(NewNode("Valve 1", "VALVE", "6"));
			root.Nodes.AddRange(new TreeNode[] { pumps, valves });
			this.tree.Nodes.Add(root);
			this.tree.ExpandAll();
			this.tree.HideSelection = false;
			this.tree.Dock = DockStyle.Fill;

			this.openedLabel.Dock = DockStyle.Bottom;
			this.openedLabel.Height = 40;
			this.openedLabel.UseMnemonic = false;

			this.search = new CSearch(new CResourceHandler(), false, DockStyle.Bottom);
			this.search.Dock = DockStyle.Top;
			this.search.Height = 220;
			this.search.OnListViewRowDblClick = new CSearch.ListViewRowDblClick(this.RowOpened);
			// Docked last to first: the search bar on top, the panel below it, the line at the bottom.
			this.Controls.AddRange(new Control[] { this.tree, this.openedLabel, this.search, searchBar });
		}

		private static CustomTreeNode NewNode(string text, string tag, string id)
		{
			CustomTreeNode node = new CustomTreeNode();
			node.Text = text;
			node.Tag = tag;
			node.ID = id;
			return node;
		}

		private void FindInXmlClick(object sender, EventArgs e)
		{
			XmlNodeList found = this.search.SearchEngine.FindItem(SEARCH_CONTENT, this.searchBox.Text);
			this.search.PopulateListView(this, found, "XML");
			this.search.Show();
		}

		private void FindInTreeClick(object sender, EventArgs e)
		{
			XmlNodeList found = this.search.SearchEngine.FindItem(SEARCH_CONTENT, this.searchBox.Text);
			TreeNode start = (this.tree.SelectedNode != null) ? this.tree.SelectedNode : this.tree.Nodes[0];
			this.search.PopulateListView(this, found, start, "tree");
			this.search.Show();
		}

		private void RowOpened(CFormTemplate sender, string nodeText, string nodeTag, string nodeId, string controlId)
		{
			this.openedLabel.Text = "OnListViewRowDblClick: form \"" + sender.Text + "\", text \"" + nodeText +
				"\", tag \"" + nodeTag + "\", node ID \"" + nodeId + "\", control id \"" + controlId + "\"";
			Console.WriteLine(this.openedLabel.Text);
		}

		[STAThread]
		static void Main()
		{
			Application.Run(new ExampleForm());
		}
	}
}
