/*
 * A tree view that reports only leaf choices to a drop-down host. ValueChanged fires when a leaf
 * is selected. FinishEditing fires on a leaf double-click, on Enter with the selected node, and on
 * Escape with null.
 */
using System;
using System.Windows.Forms;
using AT.STO.UI.Win;


namespace Search
{
    class DropDownTree : TreeView, IDropDownAware
    {
        #region IDropDownAware Members

        public event DropDownValueChangedEventHandler FinishEditing;

        public event DropDownValueChangedEventHandler ValueChanged;

        public object Value
        {
            get
            {
                return SelectedNode;
            }
            set
            {
                // Values that are not DropDownNode, including null, are ignored and the current
                // selection stays.
                if (value is DropDownNode)
                {
                        SelectedNode = (value as DropDownNode);
                }
            }
        }

        #endregion

        public DropDownTree()
        { }

        protected override void OnAfterSelect(TreeViewEventArgs e)
        {
            base.OnAfterSelect(e);
            // Nodes with children act as branches only, so selecting one raises nothing.
            if (ValueChanged != null && e.Node.Nodes.Count == 0)
            {
                ValueChanged(this, new DropDownValueChangedEventArgs(e.Node));
            }
        }

        protected override void OnDoubleClick(EventArgs e)
        {
            base.OnDoubleClick(e);
            // Double-click args carry no position, so the node under the cursor is found instead.
            // Empty space gives null and raises nothing.
            TreeNode nn = HitTest(PointToClient(Cursor.Position)).Node;
            if (FinishEditing != null && nn != null && nn.Nodes.Count == 0)
            {
                FinishEditing(this, new DropDownValueChangedEventArgs(nn));
            }
        }

        protected override void OnKeyUp(KeyEventArgs e)
        {
            base.OnKeyUp(e);
            if (FinishEditing != null)
            {
                switch (e.KeyCode)
                {
                    case Keys.Enter: FinishEditing(this, new DropDownValueChangedEventArgs(Value)); break;
                    case Keys.Escape: FinishEditing(this, new DropDownValueChangedEventArgs(null)); break;
                }
            }
        }
    }
}
