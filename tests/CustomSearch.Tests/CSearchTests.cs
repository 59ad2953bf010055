/*
 * Drives a CSearch panel docked in a shown CFormTemplate. Each test fills the panel's result list
 * through SearchEngine.FindItem and PopulateListView, either in XML mode or against a tree of
 * CustomTreeNode objects. It then reads the rows back or fires the list's protected handlers by
 * reflection. The constructor wires OnListViewRowDblClick to record its arguments in opened, so
 * opening a row can be checked as a single string. xUnit builds a new instance per test, so each
 * test gets a fresh form and panel, and Dispose releases them.
 */
using System;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using System.Xml;
using custom_exception;
using custom_search;
using CustomTreeView;
using form_template;
using resource_handler;
using Xunit;

namespace CustomSearch.Tests
{
	// Runs the custom_search library through CSearch as a form hosts it (under Xvfb).
	public class CSearchTests : IDisposable
	{
		/// <summary>
		/// Three entries, two of them tagged VALVE. The first FIELD_NAME is escaped twice, and the
		/// tree test expects it to show as "Flow &amp; rate", so the list decodes it once more than
		/// the XML parser does. The search text "a &amp; b" matches the first two entries, ignoring
		/// case, and "valves" matches only the second.
		/// </summary>
		private const string SEARCH_CONTENT = "<SEARCH>" +
			"<SEARCH_XML TREE_NODE=\"PUMP\" FIELD_ID=\"F1\" FIELD_NAME=\"Flow &amp;amp; rate\">A &amp; B PUMPS</SEARCH_XML>" +
			"<SEARCH_XML TREE_NODE=\"VALVE\" FIELD_ID=\"F2\" GRID_NAME=\"G2\" FIELD_NAME=\"Gate\">A &amp; B VALVES</SEARCH_XML>" +
			"<SEARCH_XML TREE_NODE=\"VALVE\" FIELD_ID=\"F3\" FIELD_NAME=\"Other\">OTHER</SEARCH_XML>" +
			"</SEARCH>";

		private CFormTemplate form = new CFormTemplate();
		/// <summary>
		/// Built for Bottom docking, then set to Top with a fixed 200 px height in the constructor;
		/// the drag test measures from that height.
		/// </summary>
		private CSearch search = new CSearch(new CResourceHandler(), false, DockStyle.Bottom);
		private string opened;

		public CSearchTests()
		{
			this.form.Text = "Plant settings";
			this.form.ClientSize = new Size(500, 400);
			this.search.Dock = DockStyle.Top;
			this.search.Height = 200;
			this.search.OnListViewRowDblClick = delegate(CFormTemplate sender, string text, string tag, string id, string controlId)
			{
				// Joins the owning form's text, row text, tag, node ID and control id, e.g. "Plant
				// settings|Pump A|PUMP|3|F1".
				this.opened = string.Join("|", sender.Text, text, tag, id, controlId);
			};
			this.form.Controls.Add(this.search);
			// Showing the form creates the window handles, so list and resize-bar events behave as
			// they do on screen.
			this.form.Show();
		}

		public void Dispose()
		{
			this.form.Dispose();
		}

		private static T Find<T>(Control parent) where T : Control
		{
			foreach (Control child in parent.Controls)
			{
				// Depth-first: a child is checked before its own children and before later
				// siblings, so the first match in that order wins; null when nothing matches.
				T found = (child as T) ?? Find<T>(child);
				if (found != null)
				{
					return found;
				}
			}
			return null;
		}

		private static void Call(Control control, string method, EventArgs e)
		{
			// The parameter type is the runtime type of e, which selects the matching protected
			// overload, e.g. OnKeyPress(KeyPressEventArgs).
			control.GetType().GetMethod(method, BindingFlags.Instance | BindingFlags.NonPublic, null,
				new Type[] { e.GetType() }, null).Invoke(control, new object[] { e });
		}

		private static CustomTreeNode Node(string text, string tag, string id, params TreeNode[] children)
		{
			CustomTreeNode node = new CustomTreeNode();
			node.Text = text;
			node.Tag = tag;
			node.ID = id;
			node.Nodes.AddRange(children);
			return node;
		}

		private string[] Rows()
		{
			ListViewTemplate list = Find<ListViewTemplate>(this.search);
			string[] rows = new string[list.Items.Count];
			for (int i = 0; i < rows.Length; i++)
			{
				CListViewItem item = (CListViewItem)list.Items[i];
				// Row format: first column | second column, or empty when the item has only one |
				// TreeNodeTag | ControlId.
				rows[i] = item.SubItems[0].Text + "|" + (item.SubItems.Count > 1 ? item.SubItems[1].Text : "") +
					"|" + item.TreeNodeTag + "|" + item.ControlId;
			}
			return rows;
		}

		private void SearchTree(string text, TreeNode start)
		{
			XmlNodeList found = this.search.SearchEngine.FindItem(SEARCH_CONTENT, text);
			// "tree" is the scope word that the header label quotes, as the tree test's label text
			// shows.
			this.search.PopulateListView(this.form, found, start, "tree");
		}

		private static CustomTreeNode Plant()
		{
			// Pump A and Pump B carry tag PUMP, matching the first entry; "Line A & b" carries
			// VALVE and also contains the search text itself.
			return Node("Plant", "PLANT", "1",
				Node("Pumps", "PUMPS", "2", Node("Pump A", "PUMP", "3"), Node("Pump B", "PUMP", "4")),
				Node("Line A & b", "VALVE", "5"));
		}

		[Fact]
		public void XmlResultsListFormTextTagAndFieldIdOrTheNoMatchRow()
		{
			this.search.PopulateListView(this.form, this.search.SearchEngine.FindItem(SEARCH_CONTENT, "valves"), "XML");
			ListViewTemplate list = Find<ListViewTemplate>(this.search);
			Assert.Equal(View.Details, list.View);
			// In XML mode the first column is the form text and the control id is FIELD_ID, F2,
			// not the GRID_NAME that tree mode uses.
			Assert.Equal("Plant settings|VALVE|VALVE|F2", Rows()[0]);
			Assert.Equal("F2", list.Items[0].SubItems[2].Text);
			Assert.Single(list.Items);

			// No match switches the list to View.List with a single "No match found." row.
			this.search.PopulateListView(this.form, this.search.SearchEngine.FindItem(SEARCH_CONTENT, "nothing"), "XML");
			Assert.Equal(View.List, list.View);
			Assert.Single(list.Items);
			Assert.Equal("No match found.", list.Items[0].Text);
		}

		[Fact]
		public void TreeResultsListTagMatchesThenTextMatchesAndDoubleTheAmpersand()
		{
			SearchTree("a & b", Plant());
			// Tag matches come first in tree order, with the entry's FIELD_NAME and its GRID_NAME
			// when present, else FIELD_ID. The last row is the node whose own text contains "a &
			// b", with no field and no control id. VALVE entry F3 is absent because its text lacks
			// the search words.
			Assert.Equal(new string[] {
				"Pump A|Flow & rate|PUMP|F1", "Pump B|Flow & rate|PUMP|F1",
				"Line A & b|Gate|VALVE|G2", "Line A & b||VALVE|" }, Rows());
			// The label doubles the ampersand so WinForms does not read it as a mnemonic prefix.
			Assert.Equal("Search results for \"a && b\" in tree of Plant settings", Find<Label>(this.search).Text);
		}

		[Fact]
		public void OpeningARowHandsItToTheDelegateButNotTheNoMatchRow()
		{
			SearchTree("a & b", Plant());
			ListViewTemplate list = Find<ListViewTemplate>(this.search);
			list.Items[0].Selected = true;
			// Double-click opens the selected row; the delegate gets the node's ID, 3, from the
			// tree rather than from the list row.
			Call(list, "OnDoubleClick", EventArgs.Empty);
			Assert.Equal("Plant settings|Pump A|PUMP|3|F1", this.opened);
			list.Items[0].Selected = false;
			list.Items[2].Selected = true;
			// Enter, '\r', opens the selected row just as a double-click does.
			Call(list, "OnKeyPress", new KeyPressEventArgs('\r'));
			Assert.Equal("Plant settings|Line A & b|VALVE|5|G2", this.opened);

			this.opened = null;
			// On the "No match found." row, neither double-click nor Enter calls the delegate.
			SearchTree("nothing", Plant());
			list.Items[0].Selected = true;
			Call(list, "OnDoubleClick", EventArgs.Empty);
			Call(list, "OnKeyPress", new KeyPressEventArgs('\r'));
			Assert.Null(this.opened);
		}

		[Fact]
		public void CloseButtonHidesAndResizeBarDragResizesThePanel()
		{
			// Controls[1] is the resize bar in the panel's child order.
			Control bar = this.search.Controls[1];
			// Capture is set by hand around the synthetic events, as a real press would hold it.
			bar.Capture = true;
			Call(bar, "OnMouseDown", new MouseEventArgs(MouseButtons.Left, 1, 10, 1, 0));
			// The pointer goes from y 1 to y -39, 40 px up, so the height shrinks from 200 to 160.
			Call(bar, "OnMouseMove", new MouseEventArgs(MouseButtons.Left, 0, 10, -39, 0));
			Call(bar, "OnMouseUp", new MouseEventArgs(MouseButtons.Left, 1, 10, -39, 0));
			bar.Capture = false;
			Assert.Equal(160, this.search.Height);

			// The first Button in the panel is its close button.
			Find<Button>(this.search).PerformClick();
			Assert.False(this.search.Visible);
		}

		[Fact]
		public void TextWalkDescendsNestedChildrenAndClimbsFromTheLastChild()
		{
			// Group does not contain "node" and is skipped, but its grandchild "node a1" is found,
			// matching regardless of case; after that leaf the walk climbs back to Node B. No
			// entry matches "node", so every row is a text match.
			SearchTree("node", Node("Node root", "ROOT", "1",
				Node("Group", "GROUP", "2", Node("Node A", "A", "3", Node("node a1", "A1", "4"))),
				Node("Node B", "B", "5")));
			Assert.Equal(new string[] { "Node root||ROOT|", "Node A||A|", "node a1||A1|", "Node B||B|" }, Rows());
		}

		[Fact]
		public void TagWalkStopsAtAMatchingStartNode()
		{
			// The start node's own tag matches PUMP, so its child Pump A is not listed.
			SearchTree("a & b", Node("Pumps", "PUMP", "2", Node("Pump A", "PUMP", "3")));
			Assert.Equal(new string[] { "Pumps|Flow & rate|PUMP|F1" }, Rows());
		}

		[Fact]
		public void ErrorIdsAreKeptAndCarriedByTheCustomException()
		{
			// With an unclosed root element, FindItem throws a CCustomException carrying id 1625.
			CCustomException bad = Assert.Throws<CCustomException>(() => this.search.SearchEngine.FindItem("<SEARCH>", "x"));
			Assert.Equal(1625u, bad.ErrorID);
			XmlNodeList noFieldId = this.search.SearchEngine.FindItem("<S><SEARCH_XML TREE_NODE=\"T\">X</SEARCH_XML></S>", "x");
			// A SEARCH_XML without FIELD_ID is found without error and fails only when listed,
			// with id 1665.
			Assert.Equal(1665u, Assert.Throws<CCustomException>(() => this.search.PopulateListView(this.form, noFieldId, "XML")).ErrorID);

			// Rethrow of a CCustomException throws the same instance; a plain exception whose
			// Source is System.Xml has no error id and comes back wrapped, with ErrorID 0.
			Assert.Same(bad, Assert.Throws<CCustomException>(() => CCustomException.Rethrow(bad)));
			Exception plain = new Exception();
			plain.Source = "System.Xml";
			Assert.False(CCustomException.CheckErrorIDExsists(plain));
			Assert.Equal(0u, Assert.Throws<CCustomException>(() => CCustomException.Rethrow(plain)).ErrorID);
		}
	}
}
