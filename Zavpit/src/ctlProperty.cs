/*
 * Shows the assigned Node in a PropertyGrid. After each edit it calls Root.Fill, and if that
 * throws it opens the collapsed lower panel to show the error.
 */
using System;
using System.Windows.Forms;

namespace Zavpit
{
    public partial class ctlProperty : UserControl
    {
        private Node root;

        public ctlProperty()
        {
            InitializeComponent();
        }

        public Node Root
        {
            get { return root; }
            // A non-null value binds the grid and captions the box with its ToolTip. Null only
            // clears the field, so the grid keeps the old object.
            set { if (value != null)
                {
                    root = value;
                    propertyGrid.SelectedObject = root;
                    groupBoxProperty.Text = Root.ToolTip;
                }
                else
                    root = value; }
        }

        private void propertyGrid_PropertyValueChanged(object s, PropertyValueChangedEventArgs e)
        {
            try { Root.Fill(); }
            catch (System.Exception ex) { PrintError(Root, ex); }
        }

        private void ctlProperty_Load(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// The error panel is never collapsed again here.
        /// </summary>
        private void PrintError(Node sender, System.Exception ex)
        {
            splitContainer1.Panel2Collapsed = false;
            errorPanelProperty.PrintError(ex);
        }
    }
}
