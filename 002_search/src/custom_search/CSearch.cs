/*
 * Shows search hits for an open form as rows in a list view under a title bar with a close button,
 * framed by a border pane and a drag bar that resizes the hosting parent. Callers fill the rows
 * through a PopulateListView overload, either straight from XML result elements or by walking a
 * tree from a selected node and matching nodes by tag or by case-insensitive text. Each row keeps
 * its node tag and control id. Double-click or Enter in detail view hands these, the node ID and
 * the current form to the OnListViewRowDblClick delegate.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Xml;
using form_template;
using resource_handler;
using panel_template;
using custom_exception;
using CustomTreeNode = CustomTreeView.CustomTreeNode;

namespace custom_search
{
	public class CSearch : System.Windows.Forms.UserControl
	{
		/// <summary>
		/// Character code compared with KeyPressEventArgs.KeyChar, so only the Enter key (carriage
		/// return) opens the selected row.
		/// </summary>
		private const int ENTERKEY = 13;
    
    /// <summary>
    /// Resource key for the close button image, read through the resource handler in
    /// CreateTitleBar.
    /// </summary>
    private const string X_ICON = "X_ICON";
		private const string PIPE = "|";

    /// <summary>
    /// Entity strings used to decode field labels in AddToTheList and to escape the search text for
    /// the title. A doubled ampersand shows in a Label as one literal ampersand instead of marking
    /// a mnemonic.
    /// </summary>
    private const string AMPPERCENT_XML = "&amp;";
    private const string AMPPERCENT = "&";
    private const string LESSTHAN_XML = "&lt;";
    private const string GREATERTHAN_XML = "&gt;";
    private const string GREATERTHAN = ">";
    private const string LESSTHAN = "<";
    
    /// <summary>
    /// Pixel sizes: both detail columns are 150 wide, and the 20-pixel title bar has a 20x20 box on
    /// its right holding a 13x13 close button inset 3 pixels.
    /// </summary>
    private const int FILE_COLUMN_WIDTH = 400;
    private const int COLUMN_WIDTH = 150;
    private const int BUTTON_SIZE = 13;
    private const int TITLE_HEIGHT = 20;
    private const int BUTTON_OFFSET = 3;
    

    /// <summary>
    /// Resource keys for the title template, the column headers and the no-match row. TREE_NODE,
    /// FIELD_ID, FIELD_NAME and GRID_NAME are instead attribute names read from each XML result
    /// element.
    /// </summary>
    private const string LBL_CONTROL_TITLE = "LBL_CONTROL_TITLE";
    private const string COLUMN_HEADER_FILE = "COLUMN_HEADER_FILE";
    private const string COLUMN_HEADER_TREE = "COLUMN_HEADER_TREE";
    private const string COLUMN_HEADER_FIELD = "COLUMN_HEADER_FIELD";
    private const string NO_MATCH_FOUND = "NO_MATCH_FOUND";
    private const string TREE_NODE = "TREE_NODE";
    private const string FIELD_ID = "FIELD_ID";
    private const string FIELD_NAME = "FIELD_NAME";
    private const string GRID_NAME = "GRID_NAME";

    /// <summary>
    /// Placeholders in the LBL_CONTROL_TITLE template, replaced by the search text, the view name
    /// and the form's Text.
    /// </summary>
    public const string REPLACE_CHAR1 = "%1";
    public const string REPLACE_CHAR2 = "%2";
    public const string REPLACE_CHAR3 = "%3";
    
    private resource_handler.CResourceHandler resourceManager;


    private bool right2Left;
    /// <summary>
    /// Form whose results are shown. Each PopulateListView call sets it, and it is passed as sender
    /// when a row is opened.
    /// </summary>
    private CFormTemplate currentChildForm;
    private CSearchEngine searchEngn;
    private ListViewTemplate listView;
    private ColumnHeader columnHeader1;
    private ColumnHeader columnHeader2;
    
    private CPanelTemplate containerPane;

    private CPanelTemplate titlePane;
    private System.Windows.Forms.Label titlePaneheader;
    private System.Windows.Forms.Button closeButton;
    private CBorderPane WraperPane;
    private CResizeBarControl resizeBar;
    /// <summary>
    /// Screen Y coordinate that CResizeBarControl uses as the upper limit of a drag; a pointer at
    /// or above it keeps the last accepted point.
    /// </summary>
    public static int TopPosition;

    /// <summary>
    /// Shared by every instance and by CResizeBarControl for the bar's highlight line, shadow line
    /// and fill.
    /// </summary>
    private static Pen lightPen = new Pen(Color.FromKnownColor(System.Drawing.KnownColor.ControlLightLight));
    private static Pen darkPen = new Pen(Color.FromKnownColor(System.Drawing.KnownColor.ControlDark));
    static private Brush plainBrush = Brushes.LightGray;

		/// <summary>
		/// Receives the form, the row text, the node tag, the node ID taken from the row's Tag, and
		/// the control id when a row is opened. Nothing is raised while it is null.
		/// </summary>
		public delegate void ListViewRowDblClick(CFormTemplate sender, string nodeText,string nodeTage,string nodeId,String controlId);
		public ListViewRowDblClick OnListViewRowDblClick;
		///<summary>
		///  Gets the light pen
		///</summary>
		///<returns>Returns the lightPen</returns>
		public static Pen LightPen
		{
			get
			{
				return CSearch.lightPen;
			}
		}
    public static Pen DarkPen
		{
			get
			{
				return CSearch.darkPen;
			}
		}
    public static Brush PlainBrush
		{
			get
			{
				return CSearch.plainBrush;
			}
		}
		/// <summary>
		/// The engine whose SearchValue both PopulateListView overloads and LoadData read. Only the
		/// parameterised constructor creates it.
		/// </summary>
		public CSearchEngine SearchEngine
		{	
			get 
			{
				return(this.searchEngn);
			}
		}
		/// <summary>
		/// Pushes the font to the child controls. The null checks matter because
		/// InitializeComponent sets Font before the list, title bar and button exist.
		/// </summary>
		public override Font Font
		{       
			get
			{
				return base.Font;
			}
			set
			{
				base.Font = value;               
				if(listView != null)
				{
					listView.Font = value;
				}
				if(titlePane != null)
				{
					titlePane.Font = value;    
				}
				if(titlePaneheader != null)
				{
					titlePaneheader.Font = value;    
				}
				if(closeButton  != null)
				{
					closeButton.Font = value;
				}
			}

		}

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		

		public CSearch()
		{
			try
			{
				// This call is required by the Windows.Forms Designer.
				InitializeComponent();
				this.Font = this.Parent.Font;
			}
			catch (Exception ex)
			{
				ex.ToString();
			}
		}

		/// <summary>
		/// Builds the control tree: containerPane holds the title bar docked top and the list
		/// filling the rest, CBorderPane frames containerPane, and the drag bar docks along the
		/// bottom. resourceMgr is stored before CreateTitleBar because that method reads the close
		/// icon from it.
		/// </summary>
		public CSearch(resource_handler.CResourceHandler resourceMgr,bool rightToLeft,DockStyle ds)
		{
			try
			{
				// This call is required by the Windows.Forms Designer.
				InitializeComponent();
				this.searchEngn = new CSearchEngine();
				this.currentChildForm = null;
				this.right2Left = rightToLeft;
				this.resourceManager = resourceMgr;
				this.containerPane = new CPanelTemplate();
				//Create title bar control.
				this.CreateTitleBar();
				//Create list view control.
        this.listView = new ListViewTemplate();
        this.columnHeader1 = new ColumnHeader();
        this.columnHeader2 = new ColumnHeader();
        // Add order drives docking: the title pane, added second, is docked first, so the
        // Fill-docked list takes only the space left below it.
        this.containerPane.Controls.AddRange(new Control[] { listView, titlePane });
        this.titlePane.Dock = DockStyle.Top;
        this.listView.Dock  = DockStyle.Fill;
        resizeBar = new CResizeBarControl(DockStyle.Bottom);
        WraperPane = new CBorderPane(containerPane);
        WraperPane.Dock = DockStyle.Fill;
        // The resize bar, added second, claims the bottom strip first, and the border pane fills
        // what remains.
        this.Controls.AddRange(new Control[] { WraperPane, resizeBar });
				
				//Check to remove the Delegate, if it is already binded.
        this.listView.DoubleClick -= new EventHandler(this.ListViewDblClick);
				this.listView.DoubleClick += new EventHandler(this.ListViewDblClick);
        this.listView.KeyPress -= new KeyPressEventHandler(this.ListViewKeyPress);
				this.listView.KeyPress += new KeyPressEventHandler(this.ListViewKeyPress);
        // Double buffering with all painting done in WM_PAINT reduces flicker on redraw.
        this.SetStyle(System.Windows.Forms.ControlStyles.DoubleBuffer, true);
        this.SetStyle(System.Windows.Forms.ControlStyles.AllPaintingInWmPaint, true);

			}
			catch (Exception ex)
			{
				CCustomException.Rethrow(ex);
			}
		}

		/// <summary>
		/// Builds the 20-pixel title bar: a Label fills it and a fixed 20x20 panel docked right
		/// holds the close button. With BUTTON_SIZE 13 the button's Top is (20-13)/2 = 3, and its
		/// Left is the container's Right of 20 minus 13 minus 3 = 4.
		/// </summary>
		private void CreateTitleBar()
		{
			//Panel.
      titlePane = new CPanelTemplate();
      titlePane.Height = TITLE_HEIGHT;
      titlePane.BorderStyle = BorderStyle.FixedSingle;
      titlePane.TabStop = false;
      //Title bar.
			titlePaneheader  = new System.Windows.Forms.Label();
			titlePaneheader.TextAlign = ContentAlignment.MiddleLeft;
			//Button.
			Panel buttonContainer = new System.Windows.Forms.Panel();
			buttonContainer.Width = TITLE_HEIGHT;
			buttonContainer.Height = TITLE_HEIGHT;
      buttonContainer.TabStop = false;
      closeButton = new System.Windows.Forms.Button();
      closeButton.Height = BUTTON_SIZE;
      closeButton.Width = BUTTON_SIZE;
      buttonContainer.Controls.Add(closeButton);
      closeButton.Top = (buttonContainer.Height - closeButton.Height)/2;
      closeButton.Left = buttonContainer.Right - closeButton.Width - BUTTON_OFFSET;
      closeButton.Image = (Image)this.resourceManager.GetObject(X_ICON);
      closeButton.TabStop = false;
      // The Label is added before the button container, so the Right-docked container is laid out
      // first and the Label fills the rest.
      this.titlePane.Controls.AddRange(new Control[] { titlePaneheader, buttonContainer});
      buttonContainer.Dock          = DockStyle.Right;
      titlePaneheader.Dock          = DockStyle.Fill;
      this.closeButton.Click -= new EventHandler(this.CloseClick); 
      this.closeButton.Click += new EventHandler(this.CloseClick);
		}
		
		/// <summary>
		/// Switches to List view with a single no-match row. The double-click and Enter handlers
		/// ignore List view, so this row never opens anything.
		/// </summary>
		private void SetListViewTypeList(string viewName)
		{
			this.listView.View = View.List;
			this.listView.FullRowSelect = true;
			ListViewItem lvi = new ListViewItem(string.Empty,0);
			string noMatchFound = resourceManager.GetString(NO_MATCH_FOUND);
			lvi.Text = noMatchFound;
			listView.Items.Add(lvi);
		}

    /// <summary>
    /// Re-adds the two column headers on every call because ListView.Clear in PopulateListView
    /// removes columns as well as items. ListViewTemplate then stretches the last column on each
    /// paint.
    /// </summary>
    private void SetListViewTypeDetail()
    {
      this.columnHeader1.Width = CSearch.COLUMN_WIDTH;
      this.columnHeader2.Width = CSearch.COLUMN_WIDTH;
      this.listView.IsLastColumAutoSize = true;
      listView.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
                                                          columnHeader1,
                                                          columnHeader2});

      this.listView.View = System.Windows.Forms.View.Details;
      this.listView.MultiSelect = false;
      this.listView.FullRowSelect = true;
      columnHeader1.Text = resourceManager.GetString(COLUMN_HEADER_TREE);
      columnHeader2.Text = resourceManager.GetString(COLUMN_HEADER_FIELD);
          
    }
    /// <summary>
    /// Fills rows straight from XML results without touching a tree. Each element needs TREE_NODE
    /// and FIELD_ID attributes, and each row shows the form's Text, the tag and the id. Null or
    /// empty results leave only the no-match row in List view.
    /// </summary>
    public void PopulateListView(CFormTemplate currentArchive,XmlNodeList findResult,string viewName)
    {
      try
      {
          //Clear Items of the list
          listView.Clear();
          //set the values of the current Child Form
          this.currentChildForm = currentArchive;
          
          //Assign values of report header.
          string lblTitle = resourceManager.GetString(LBL_CONTROL_TITLE);
          // Doubles every &, so a search value holding it shows as one literal & in the Label.
          string srcText = this.SearchEngine.SearchValue.Replace(AMPPERCENT, AMPPERCENT+AMPPERCENT);
          lblTitle = lblTitle.Replace(REPLACE_CHAR1,srcText);
          lblTitle = lblTitle.Replace(REPLACE_CHAR2,viewName);
          lblTitle = lblTitle.Replace(REPLACE_CHAR3,currentArchive.Text);
          titlePaneheader.Text     = lblTitle;
    
          if ((findResult == null)||(findResult.Count <= 0))
          {
            SetListViewTypeDetail();
            SetListViewTypeList(viewName);
            return;
          }   
          else
          {
            SetListViewTypeDetail();
            for(int i = 0;i < findResult.Count;i++)
            {
              CListViewItem lvi = new CListViewItem();
              lvi.Text                = currentArchive.Text;
              string treeNodeTag      = findResult[i].Attributes[TREE_NODE].Value;
              string controlId        = findResult[i].Attributes[FIELD_ID].Value;
              lvi.SubItems.Add(treeNodeTag);
              lvi.TreeNodeTag         = treeNodeTag;
              lvi.SubItems.Add(controlId);
              lvi.ControlId           = controlId;
              
              this.listView.Items.Add(lvi);
            }
          }
       }
       catch(Exception ex)
       {
         // Prefixes the numeric id and a pipe to Source unless the exception already carries an
         // error id, then rethrows through CCustomException.
         if(!CCustomException.CheckErrorIDExsists(ex))
         {
           ex.Source = 1665u.ToString()+PIPE+ex.Source;
         }
         CCustomException.Rethrow(ex);
       }
		}
    /// <summary>
    /// Resets every column except the last two to COLUMN_WIDTH. With the two columns built by
    /// SetListViewTypeDetail, columCount-2 is 0, so only Invalidate runs.
    /// </summary>
    public void SetListColumWidth()
    {
      int columCount = this.listView.Columns.Count;
      if (columCount > 0)
      {
        for (int i=0;i<columCount-2;i++)
        {
          this.listView.Columns[i].Width = CSearch.COLUMN_WIDTH;
        }
        this.listView.Invalidate(); 
      }
    }
    /// <summary>
    /// Carries one result's node tag, its control id (a grid name when present, otherwise the field
    /// id) and its display label into LoadData and AddToTheList.
    /// </summary>
    struct FieldInfo
    {
      public string treeNodeTag;
      public string fieldIdId;
      public string fieldLabel;
    }
    /// <summary>
    /// Clears all three members so that values from the previous result do not carry into the next
    /// row.
    /// </summary>
    private void ReInitStructMember(ref FieldInfo fi)
    {
      fi.fieldIdId = string.Empty;
      fi.treeNodeTag = string.Empty;
      fi.fieldLabel = string.Empty;
    }
    /// <summary>
    /// Fills rows by walking the tree below sender, which must be a CustomTreeNode with a non-null
    /// Tag. Each XML result is matched to nodes by tag. A final pass from sender then adds nodes
    /// whose text contains the search value. With no results only that text pass runs, and an empty
    /// list becomes the no-match row.
    /// </summary>
    public void PopulateListView(CFormTemplate currentArchive,XmlNodeList findResult,object sender,string viewName)
    {
      try
      {
        this.listView.SuspendLayout();
        CustomTreeNode selectedNode     = (CustomTreeView.CustomTreeNode)sender;
        //Structure to hold the field information 
        FieldInfo              fi       = new FieldInfo();
        
        //Clear Items of the list
        listView.Clear();
        
        fi.fieldIdId   = string.Empty;
        fi.treeNodeTag = string.Empty;
        fi.fieldLabel  = string.Empty;       
        fi.treeNodeTag = string.Empty;
        //set the values of the current Child Form
        this.currentChildForm = currentArchive;
          
        //Assign values of report header.
        string lblTitle = resourceManager.GetString(LBL_CONTROL_TITLE);
        // Doubles every &, so "A&B" in the search value shows literally as A&B instead of
        // underlining B.
        string srcText = this.SearchEngine.SearchValue.Replace(AMPPERCENT,AMPPERCENT+AMPPERCENT);
        lblTitle = lblTitle.Replace(REPLACE_CHAR1,srcText);
        lblTitle = lblTitle.Replace(REPLACE_CHAR2,viewName);
        lblTitle = lblTitle.Replace(REPLACE_CHAR3,currentArchive.Text);
        this.titlePaneheader.Text     = lblTitle;

        if ((findResult == null)||(findResult.Count <= 0))
        {
          SetListViewTypeDetail();
						// The text pass adds the start node itself only when its tag equals this
						// value. That is always true here, so the start node is judged by its text
						// alone.
						fi.treeNodeTag = selectedNode.Tag.ToString();
            LoadData(fi,selectedNode,false);
            if(listView.Items.Count <= 0)
            {
								SetListViewTypeList(viewName);
						}
          this.listView.ResumeLayout();
          return;
        }   
        else
        {
          SetListViewTypeDetail();
          for(int i = 0; i < findResult.Count; i++)
          {
            ReInitStructMember(ref fi);
					  fi.fieldLabel  = findResult[i].Attributes[FIELD_NAME].Value;
            fi.treeNodeTag = findResult[i].Attributes[TREE_NODE].Value;
						// GRID_NAME takes priority over FIELD_ID as the row's control id.
						// FIELD_NAME, TREE_NODE and one of those two must be present, or reading
						// Value throws and the exception is rethrown.
						if(findResult[i].Attributes[GRID_NAME] != null)
						{
							fi.fieldIdId   = findResult[i].Attributes[GRID_NAME].Value;
						}
						else
						{
						  fi.fieldIdId   = findResult[i].Attributes[FIELD_ID].Value;
						}
            // Tag mode adds one row for each node whose tag equals the result's TREE_NODE,
            // labelled with FIELD_NAME.
            LoadData(fi,selectedNode,true);
          }
				  // Clearing first gives the text-pass rows an empty label and control id. Because
				  // fi is a struct passed by value, clearing inside LoadData never reaches this
				  // copy.
				  ReInitStructMember(ref fi);
					fi.treeNodeTag = selectedNode.Tag.ToString();
        	LoadData(fi,selectedNode,false);
        }
        this.listView.ResumeLayout();
    }
    catch(Exception ex)
    {
      this.listView.ResumeLayout();
      if(!CCustomException.CheckErrorIDExsists(ex))
      {
        ex.Source = 1665u.ToString()+PIPE+ex.Source;
      }
      CCustomException.Rethrow(ex);
    }
	}
    /// <summary>
    /// Walks the subtree under rootNode without recursion, with currentNode always the parent of
    /// nextNode. A node with children is descended into, and a childless node moves to its next
    /// sibling. After a last child, the walk climbs to the nearest ancestor that has a next
    /// sibling. In tag mode a matching rootNode ends the call at once.
    /// </summary>
    private void LoadData(FieldInfo fi, CustomTreeNode rootNode, Boolean searchByTag)
    {
        if(searchByTag)
        {
            if(rootNode.Tag.ToString() == fi.treeNodeTag)
			{
                AddToTheList(fi,rootNode);
                return;
            }
        }

        if(!searchByTag)
		{
             if(rootNode.Tag.ToString() == fi.treeNodeTag)
			 {
                    string nodeText = rootNode.Text.ToUpper();
                    string srcText = searchEngn.SearchValue.ToUpper();
                    // Case-insensitive containment: both strings are upper-cased, so "Pump"
                    // matches "um". An empty search value matches every node because IndexOf of an
                    // empty string returns 0.
                    if(nodeText.IndexOf(srcText) >= 0)
              {
                AddToTheList(fi,rootNode);
              }
            }
        }

        CustomTreeNode currentNode = rootNode;
        CustomTreeNode nextNode    = (CustomTreeNode)rootNode.FirstNode;
        // When rootNode has no children, FirstNode is null and nothing past the root is examined.
        while(nextNode != null && nextNode != currentNode)
        {
            bool lastNodeReached = false;
            //Condition to get the tree node.
            string nodeText            = nextNode.Text.ToUpper();
            string srcText             = searchEngn.SearchValue.ToUpper();
            if(searchByTag && nextNode.Tag.ToString() == fi.treeNodeTag)
            {
                AddToTheList(fi,nextNode);
                if(nextNode.Nodes.Count > 0)
                {
                    currentNode = nextNode;
                    nextNode = (CustomTreeNode)(nextNode.FirstNode);
                    continue;
                }
                else
                {
                    if(nextNode == currentNode.LastNode)
                        lastNodeReached = true;
                    else
                        nextNode = (CustomTreeNode) nextNode.NextNode;
                }
            }
            else if(!searchByTag && nodeText.IndexOf(srcText) >= 0)
            {
				          //Structure to hold the field information 
                  ReInitStructMember(ref fi);
                  // Text-mode rows get an empty label and control id because fi was cleared just
                  // above.
                  AddToTheList(fi,nextNode);
                  if(nextNode.Nodes.Count > 0)
                  {
                    currentNode = nextNode;
                    nextNode = (CustomTreeNode)(nextNode.FirstNode);
                    continue;
                  }
                  else
                  {
                    if(nextNode == currentNode.LastNode)
                      lastNodeReached = true;
                    else
                      nextNode = (CustomTreeNode) nextNode.NextNode;
                  }
            }
            else if(nextNode.Nodes.Count > 0)
            {
                currentNode = nextNode;
                nextNode = (CustomTreeNode)(nextNode.FirstNode);
                continue;
            }
            else
            {
                if(nextNode == currentNode.LastNode)
                    lastNodeReached = true;
                else
                    nextNode = (CustomTreeNode) nextNode.NextNode;
            }   

            // Each climbing step makes the finished parent the new nextNode; reaching rootNode's
            // last child means every branch is done. Example: for root with children A (child a1)
            // and B, after a1 the walk climbs to A, then moves to B. When B is finished, it is
            // root's last child, so the call returns.
            if(lastNodeReached)
            {
                //Process Next Node, if final node is reached.
                while(nextNode != currentNode && nextNode == currentNode.LastNode)
                {
                    if(nextNode ==(CustomTreeNode)rootNode.LastNode)
                    {
                        return;
                    }
                    nextNode = currentNode;
                    currentNode = (CustomTreeNode)(currentNode.Parent);
                }
                if(nextNode != currentNode)
                    //Reset the next nodes.
                    nextNode = (CustomTreeNode)(nextNode.NextNode);
            }
        }
    }
		/// <summary>
		/// Decodes &amp;amp; first, then &amp;lt; and &amp;gt;, so "a &amp;amp;lt; b" ends as "a
		/// &lt; b". The row shows the node text and label, and keeps the node's tag in TreeNodeTag
		/// and its ID in Tag for CallDelegateToSelect.
		/// </summary>
		private void AddToTheList(FieldInfo fi,CustomTreeNode tn)
		{
			string fldLabel = fi.fieldLabel;
			fldLabel = fldLabel.Replace(AMPPERCENT_XML,AMPPERCENT);
			fldLabel = fldLabel.Replace(LESSTHAN_XML,LESSTHAN);
			fldLabel = fldLabel.Replace(GREATERTHAN_XML,GREATERTHAN);
			CListViewItem lvi = new CListViewItem();
			lvi.Text         = tn.Text;
			lvi.SubItems.Add(fldLabel);
			lvi.ControlId    = fi.fieldIdId;
			lvi.TreeNodeTag  = tn.Tag.ToString();
			lvi.Tag          = tn.ID;
			this.listView.Items.Add(lvi);
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if(disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}
		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.Font = new System.Drawing.Font("Arial Unicode MS", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
			this.Name = "CSearch";
		}
		#endregion
		/// <summary>
		/// Returns the opposite side for the four edge styles; for example Left gives Right. Fill
		/// and None come back unchanged.
		/// </summary>
		public static DockStyle GetControlDockStyle(DockStyle ds)
		{
			switch(ds)
			{
				case System.Windows.Forms.DockStyle.Left   : return System.Windows.Forms.DockStyle.Right;
				case System.Windows.Forms.DockStyle.Top    : return System.Windows.Forms.DockStyle.Bottom;
				case System.Windows.Forms.DockStyle.Right  : return System.Windows.Forms.DockStyle.Left;
				case System.Windows.Forms.DockStyle.Bottom : return System.Windows.Forms.DockStyle.Top;
				default                                    : return ds;
			}
		}
		#region Event Handlers
		/// <summary>
		/// Only hides the panel. Its rows and currentChildForm remain for when it is shown again.
		/// </summary>
		private void CloseClick(Object sender, System.EventArgs e)
		{
			this.Hide();
		}
		/// <summary>
		/// Rows open only in Details view, so the no-match row shown in List view is ignored.
		/// </summary>
		private void ListViewDblClick(Object sender,System.EventArgs e)
		{
			if(listView.View == View.Details)
			{
				this.CallDelegateToSelect();
			}
		}
		private void ListViewKeyPress(Object sender,System.Windows.Forms.KeyPressEventArgs e)
		{
			if(listView.View == View.Details)
			{
				if(e.KeyChar == CSearch.ENTERKEY)
				{
					this.CallDelegateToSelect();
				}
			}
		}

		/// <summary>
		/// Acts only when a handler is attached and a row is selected; MultiSelect is off, so the
		/// first selected row is the only one. Custom exceptions pass through unchanged. Others get
		/// the numeric id prefixed to Source and are rethrown.
		/// </summary>
		private void CallDelegateToSelect()
		{
			try
			{
				if(this.OnListViewRowDblClick!=null)
				{
					if(listView.SelectedItems.Count > 0) 
					{
						CListViewItem item = (CListViewItem)listView.SelectedItems[0];
						OnListViewRowDblClick(currentChildForm,item.Text,item.TreeNodeTag,Convert.ToString(item.Tag),item.ControlId);
					}
				}
			}
			catch(CCustomException cex)
			{
				throw cex;
			}
			catch(Exception ex)
			{
				if(!CCustomException.CheckErrorIDExsists(ex))
				{
					ex.Source = 1637u.ToString()+PIPE+ex.Source;
				}
				CCustomException.Rethrow(ex);
			}
		}
		#endregion
	}
  
  #region CResizeBarControl class
  /// <summary>
  /// Resizer bar control.
  /// </summary>
  partial class CResizeBarControl : System.Windows.Forms.UserControl
  {
    private const int FIXED_LENGTH = 4;
    private const int END_POINT  = 350;
    private const int MIN_CLIENTHEIGHT  = 10;
    /// <summary>
    /// Screen points of the press, the latest end and the last accepted position during a drag.
    /// size is the parent's client size at the press, which ResizeOnMouseUp adds the drag distance
    /// to.
    /// </summary>
    private Point startPoint, endPoint;
    private Size size;
    private Point previousPoint;
    private Rectangle rectDragImage = new Rectangle();
    
		/// <summary>
		/// Starts a drag by setting all three points to the press position in screen coordinates. A
		/// click with no movement leaves startPoint equal to endPoint, so ResizeOnMouseUp changes
		/// nothing.
		/// </summary>
		protected override void OnMouseDown(System.Windows.Forms.MouseEventArgs e)
		{
      startPoint = endPoint = previousPoint = this.PointToScreen(new Point(e.X, e.Y));
      size = this.Parent.ClientSize;
      
			base.OnMouseDown(e);
		}
		/// <summary>
		/// Shows the split cursor that matches the dock direction. While Capture is true it clamps
		/// endPoint: above CSearch.TopPosition the last accepted point is kept, and at or below the
		/// parent's bottom edge Y is pulled to 10 pixels above it. Example: with the parent bottom
		/// at screen Y 600 and the pointer at 620, endPoint.Y becomes 590.
		/// </summary>
		protected override void OnMouseMove(System.Windows.Forms.MouseEventArgs e)
		{
      try
      {
        this.Parent.SuspendLayout();
        this.SuspendLayout();
        if(this.Dock == DockStyle.Top || this.Dock == DockStyle.Bottom)
        {
          this.Cursor = System.Windows.Forms.Cursors.HSplit;
        }
        else
        {
          this.Cursor = System.Windows.Forms.Cursors.VSplit;
        }
        if(this.Capture == true)
        {
            Size hostSize              = this.ClientSize;
            Rectangle parentRectangle  = this.Parent.RectangleToScreen(this.Parent.ClientRectangle);
            Point pos                  = this.PointToScreen(new Point(e.X,e.Y));
  
            endPoint                   = pos;
            if(pos.Y <= CSearch.TopPosition)
            {
              endPoint = previousPoint;
              if(endPoint.Y >= parentRectangle.Bottom || parentRectangle.Bottom < endPoint.Y)
              {
                endPoint.Y = parentRectangle.Bottom - MIN_CLIENTHEIGHT;
            		previousPoint = endPoint;
            	}
            }
            else if(pos.Y >= parentRectangle.Y+parentRectangle.Height)
            {
              endPoint.Y = parentRectangle.Y + parentRectangle.Height - MIN_CLIENTHEIGHT;
              previousPoint = endPoint;
            }
            else
            {
              previousPoint = pos;
            } 
  
  
          // Paints drag feedback on the bar itself with a new Graphics and brush. Both are
          // disposed here because no paint event owns them.
          Graphics gr = this.CreateGraphics();
          SolidBrush br = new SolidBrush(Color.Gray);
          Point[] startPts = new System.Drawing.Point[2];
          Point[] endPts = new System.Drawing.Point[2];
          Rectangle rect = new Rectangle();
          
          endPts[0].Y = endPts[1].Y = endPoint.Y;
          startPts[1].X = endPts[1].X = hostSize.Width;
          rect.Width = hostSize.Width;
          rect.Height = hostSize.Height -2;
          rect.X = 0;
          rect.Y = 1;
  
          gr.DrawLine(CSearch.LightPen, startPts[0], startPts[1]);
          gr.DrawLine(CSearch.DarkPen, endPts[0], endPts[1]);
          gr.FillRectangle(br,rect);
          br.Dispose();
          gr.Dispose();
        }
				base.OnMouseMove(e);
        this.ResumeLayout();
        this.Parent.ResumeLayout();
      }
      catch(Exception ex)
      {
        ex.ToString();
      }
		}
		protected override void OnMouseUp(System.Windows.Forms.MouseEventArgs e)
		{
      try
      {
        ResizeOnMouseUp(e);
        base.OnMouseUp(e);
      }
      catch(Exception ex)
      {
        ex.ToString();
      }
		}
		/// <summary>
		/// Paints the bar through DrawResizeBar on each repaint, replacing any drag feedback drawn
		/// during OnMouseMove.
		/// </summary>
		protected override void OnPaint(System.Windows.Forms.PaintEventArgs pe)
		{
      try
      {
        this.Parent.SuspendLayout();
        DrawResizeBar(pe);
        base.OnPaint(pe);
        this.Parent.ResumeLayout();
      }
      catch(Exception ex)
      {
        ex.ToString();
      }

    }
		//Methods
		private void ResizeOnMouseUp(System.Windows.Forms.MouseEventArgs e)
		{
			if(this.Capture == true)
			{
				// Example for a bar docked Bottom: dragging from Y 500 to Y 450 gives heightDiff
				// -50. The parent's Top moves up 50 and its client height becomes the pressed
				// height minus 50. When docked Top or Left, the differences are negated first.
				// Left or Right docking changes only the width.
				if(startPoint != endPoint)
				{
          int widthDiff = endPoint.X - startPoint.X;
          int heightDiff = endPoint.Y - startPoint.Y;
					if(this.Dock == DockStyle.Top || this.Dock == DockStyle.Left)
					{
						widthDiff = -widthDiff;
						heightDiff = -heightDiff;
					}
          if(this.Dock == DockStyle.Top || this.Dock == DockStyle.Bottom)
          {
            this.Parent.Top = this.Parent.Top + heightDiff;
        		this.Parent.ClientSize = new Size(size.Width, size.Height + heightDiff);
          }
          else
          {
        		this.Parent.ClientSize = new Size(size.Width + widthDiff,size.Height);
          }
				}
    		this.Parent.Refresh();
			}
		}
		/// <summary>
		/// Draws a raised edge. A horizontal bar gets a light line along row 0, a dark line along
		/// the bottom row and a fill between them; with a client height of 4 that is light at Y 0,
		/// fill at Y 1 and 2, and dark at Y 3. A vertical bar uses the left and right columns the
		/// same way.
		/// </summary>
		private void DrawResizeBar(System.Windows.Forms.PaintEventArgs pe)
		{
      Point[] startPts = new System.Drawing.Point[2];
      Point[] endPts = new System.Drawing.Point[2];
      Rectangle rect = new Rectangle();
      Size hostSize = this.ClientSize;
      if(this.Dock == DockStyle.Top || this.Dock == DockStyle.Bottom)
      {
        endPts[0].Y = endPts[1].Y = hostSize.Height - 1;
        startPts[1].X = endPts[1].X = hostSize.Width;
        rect.Width = hostSize.Width;
        rect.Height = hostSize.Height -2;
        rect.X = 0;
        rect.Y = 1;
        pe.Graphics.FillRectangle(CSearch.PlainBrush,rect);
      }
      else if(this.Dock == DockStyle.Left || this.Dock == DockStyle.Right)
      {
				endPts[1].X = endPts[0].X = hostSize.Width - 1;
        startPts[1].Y = endPts[1].Y = hostSize.Height;
        rect.Width = hostSize.Width -2;
        rect.Height = hostSize.Height;
        rect.X = 1;
        rect.Y = 0;

      }
      pe.Graphics.DrawLine(CSearch.LightPen, startPts[0], startPts[1]);
      pe.Graphics.DrawLine(CSearch.DarkPen, endPts[0], endPts[1]);
      pe.Graphics.FillRectangle(CSearch.PlainBrush,rect);
		}
  }
  #endregion

  #region ListViewTemplate class
  /// <summary>
  /// List view that can mirror its layout right to left and can stretch its last column on every
  /// paint.
  /// </summary>
  public class ListViewTemplate:System.Windows.Forms.ListView
  {
    public const int WS_EX_LAYOUTRTL = 0x400000;
    public const int WS_EX_NOINHERITLAYOUT = 0x100000;
    private const int WM_PAINT = 0x000F;
    private const int AUTOSIZE_LASTCOL = -2;
    public bool IsLastColumAutoSize;
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
    private bool rigthToLeft = false;
		public ListViewTemplate()
		{
      this.IsLastColumAutoSize = false;
		}
		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
    [DefaultValue(false) , System.ComponentModel.DescriptionAttribute("Change to the right-to-left layout."),System.ComponentModel.BrowsableAttribute(true) ,System.ComponentModel.LocalizableAttribute(true),System.ComponentModel.CategoryAttribute("Appearance")]
    public bool Mirrored
    {
      get 
      { 
        return rigthToLeft;
      }
      set
      {
        // Raises RightToLeftChanged on every set, even when the value is unchanged. CreateParams
        // reads Mirrored when the window is created.
        if(rigthToLeft != value)
        {          
          rigthToLeft = value;
        }
        base.OnRightToLeftChanged(EventArgs.Empty);
      }
    }
    /// <summary>
    /// Adds WS_EX_LAYOUTRTL to the extended window style when Mirrored is set, so the native
    /// control lays itself out right to left.
    /// </summary>
    protected override CreateParams CreateParams
    {
      get
      {
        CreateParams createParams = base.CreateParams;
        if (Mirrored)
        {
          createParams.ExStyle = createParams.ExStyle | WS_EX_LAYOUTRTL;
        }
        return createParams;
      }
    }
    /// <summary>
    /// Before each WM_PAINT in Details view with at least one column, sets the last column's width
    /// to -2. The list view treats -2 on the last column as filling the remaining width, so that
    /// column follows resizes.
    /// </summary>
    protected override void WndProc(ref Message m) 
    {
      if(IsLastColumAutoSize)
      {
        switch(m.Msg)
        {
          case WM_PAINT :
            if(this.View == View.Details && this.Columns.Count > 0)
            {
              this.Columns[Columns.Count - 1].Width = AUTOSIZE_LASTCOL;
            }
            break;
        }
      }
      base.WndProc(ref m);
    }
  }
  #endregion
}
