using System.Windows.Forms;
using dbZavpit;

namespace Zavpit
{
    /// <summary>
    /// The base of the editor and report forms: the node they show, and its data bound to
    /// bindingSourceData and bindingSourceReports.
    /// </summary>
    public partial class frmEditor : Form
    {
        Node root;
        DataSetZavpit data;

        public frmEditor()
        {
            InitializeComponent();
        }

        public virtual Node Root
        {
            get { return root; }
            set
            {
                root = value;
                if (value == null) return;
                Data = value.Data;
                bindingSourceData.DataSource = value.Data;
                bindingSourceReports.DataSource = value.Report;
            }
        }

        protected virtual DataSetZavpit Data
        {
            get { return data; }
            set { data = value; }
        }
    }
}
