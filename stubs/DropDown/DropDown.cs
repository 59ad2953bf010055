/*
 * Stand-in for the AT.STO.UI.Win drop-down control library, which no registry serves. It holds only
 * what the Search program calls: a control that implements IDropDownAware is shown in a pop-up under
 * a box holding the chosen value; the control's ValueChanged becomes the box's value and its
 * FinishEditing closes the pop-up.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace AT.STO.UI.Win
{
    public delegate void DropDownValueChangedEventHandler(object sender, DropDownValueChangedEventArgs e);

    public class DropDownValueChangedEventArgs : EventArgs
    {
        private object _value;

        public DropDownValueChangedEventArgs(object value)
        {
            _value = value;
        }

        public object Value
        {
            get { return _value; }
        }
    }

    /// <summary>
    /// A control that can be shown in the pop-up of a DropDownCombo.
    /// </summary>
    public interface IDropDownAware
    {
        event DropDownValueChangedEventHandler FinishEditing;
        event DropDownValueChangedEventHandler ValueChanged;
        object Value { get; set; }
    }

    /// <summary>
    /// A tree node with an id.
    /// </summary>
    public class DropDownNode : TreeNode
    {
        private long _id;

        public DropDownNode(long id, string text) : base(text)
        {
            _id = id;
        }

        public long Id
        {
            get { return _id; }
        }

        public override string ToString()
        {
            return Text;
        }
    }

    /// <summary>
    /// A read-only box with a button; the button opens TControl in a pop-up under the box.
    /// </summary>
    public class DropDownCombo<TControl, TValue> : UserControl
        where TControl : Control, IDropDownAware, new()
        where TValue : class
    {
        private TextBox _box = new TextBox();
        private Button _button = new Button();
        private ToolStripDropDown _popup = new ToolStripDropDown();
        private ToolStripControlHost _host;
        private TControl _control = new TControl();
        private TValue _value;

        public event DropDownValueChangedEventHandler ValueChanged;

        public DropDownCombo()
        {
            _box.ReadOnly = true;
            _box.BackColor = SystemColors.Window;
            _box.Dock = DockStyle.Fill;
            _button.Text = "▼";
            _button.Width = 22;
            _button.Dock = DockStyle.Right;
            _button.Click += delegate { ShowDropDown(); };
            Controls.Add(_box);
            Controls.Add(_button);
            _host = new ToolStripControlHost(_control);
            _host.AutoSize = false;
            _host.Margin = Padding.Empty;
            _popup.Padding = Padding.Empty;
            _popup.Items.Add(_host);
            _control.ValueChanged += Control_ValueChanged;
            _control.FinishEditing += delegate { _popup.Close(); };
            // Under Mono the keyboard reaches no control after the pop-up closes unless one takes focus.
            _popup.Closed += delegate { _box.Focus(); };
        }

        public TControl DropDownControl
        {
            get { return _control; }
        }

        /// <summary>
        /// The chosen value; setting it raises no ValueChanged.
        /// </summary>
        public TValue Value
        {
            get { return _value; }
            set
            {
                _value = value;
                _box.Text = value != null ? value.ToString() : string.Empty;
                if (value != null) _control.Value = value;
                // A cleared box lets the same tree node be chosen again.
                else if (_control is TreeView) (_control as TreeView).SelectedNode = null;
            }
        }

        public void ShowDropDown()
        {
            Size size = _control.Size;
            _host.Size = size;
            _popup.Show(this, new Point(0, Height));
            // Under Mono the hosted control lays itself out again only on a resize.
            _control.Size = new Size(size.Width, size.Height - 1);
            _control.Size = size;
            _control.Focus();
        }

        private void Control_ValueChanged(object sender, DropDownValueChangedEventArgs e)
        {
            Value = e.Value as TValue;
            if (ValueChanged != null) ValueChanged(this, new DropDownValueChangedEventArgs(_value));
        }
    }
}
