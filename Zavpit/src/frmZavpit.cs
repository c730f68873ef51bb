/*
 * Holds one plan at a time: it either reads a DataSetZavpit from XML or builds a default one,
 * wraps it in a Property root, and shows that root's nodes in a TreeView whose node names are the
 * nodes' IDs. Selecting a tree node puts the matching model node into the property editor.
 * Double-clicking it opens a day, meals or report window as an MDI child. Any row change or
 * deletion in any table of the loaded data posts one rebuild of the tree through BeginInvoke, and
 * the rebuild keeps the expanded nodes and the selection by ID. Saving writes the root's data,
 * with its schema, to the file it came from or to one chosen in a dialog.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using dbZavpit;

namespace Zavpit
{
    /// <summary>
    /// The main window: the plan's tree with the properties of its selected node on the left, the
    /// editors and reports that a double-click opens beside it, a menu to open and save the plan,
    /// and a status line.
    /// </summary>
    public class frmZavpit : Form
    {
        readonly TreeView tree = new TreeView { Dock = DockStyle.Fill, HideSelection = false, ShowNodeToolTips = true };
        readonly ctlProperty property = new ctlProperty { Dock = DockStyle.Bottom, Height = 320 };
        readonly Panel panel = new Panel { Dock = DockStyle.Left, Width = 260, Tag = "texture_second" };
        readonly ToolStripStatusLabel status = new ToolStripStatusLabel { Spring = true, TextAlign = ContentAlignment.MiddleLeft };
        /// <summary>
        /// The model of the loaded plan, replaced by SetPlan; the tree's select, drag and
        /// double-click handlers resolve node names against it.
        /// </summary>
        Property root;
        /// <summary>
        /// The file Save writes to; it is null for a new plan, so the first save asks for a path,
        /// and it stays set after a failed write.
        /// </summary>
        string fileName;
        /// <summary>
        /// True while a FillTree call is posted and has not run yet, so a burst of row changes
        /// redraws the tree only once.
        /// </summary>
        bool treePending;

        public frmZavpit(string file)
        {
            Text = "Завпит";
            IsMdiContainer = true;
            Size = new Size(1200, 800);
            var menu = new MenuStrip();
            var fileMenu = new ToolStripMenuItem("&Файл");
            fileMenu.DropDownItems.Add("&Открыть…", null, (s, e) => OpenFile());
            fileMenu.DropDownItems.Add("&Сохранить", null, (s, e) => Save());
            menu.Items.Add(fileMenu);
            var statusStrip = new StatusStrip();
            statusStrip.Items.Add(status);
            panel.Controls.Add(tree);
            panel.Controls.Add(property);
            Controls.Add(panel);
            Controls.Add(menu);
            Controls.Add(statusStrip);
            MainMenuStrip = menu;
            tree.AfterSelect += (s, e) => property.Root = Global.GetSelectObject(e.Node.Name, root);
            tree.MouseMove += (s, e) => Global.MouseMove4Drag(s, e, tree, root);
            tree.NodeMouseDoubleClick += (s, e) => Open(Global.GetSelectObject(e.Node.Name, root));
            Load += (s, e) => { Global.SetTotalStyle(this); SetGlobalSize(); };
            Resize += (s, e) => SetGlobalSize();
            // This runs before the window has a handle: SetPlan fills the tree directly, and
            // RequestTree ignores row changes until the handle exists.
            if (file == null) NewPlan();
            else Open(file);
        }

        void SetGlobalSize()
        {
            Global.Width = ClientSize.Width;
            // Leaves the height between the menu and the status line, less a 10-pixel margin; a
            // client area 761 high with a 24-pixel menu and a 22-pixel status label gives 705.
            Global.Height = ClientSize.Height - MainMenuStrip.Height - status.Height - 10;
            Global.SubWidth = panel.Width;
        }

        /// <summary>
        /// A new plan: one day from today, one shift, one person, units "гр" and "шт".
        /// </summary>
        void NewPlan()
        {
            var data = new DataSetZavpit();
            data.tblUnit.Rows.Add(null, "гр");
            data.tblUnit.Rows.Add(null, "шт");
            data.tblGangs.Rows.Add(1, "");
            data.tblDays.Rows.Add(null, "");
            data.tblProperty.Rows.Add("Новая раскладка", 1, DateTime.Today);
            SetPlan(data, null);
        }

        void Open(string file)
        {
            try
            {
                var data = new DataSetZavpit();
                // The whole file is read into a new data set before SetPlan, so a file that fails
                // to load leaves the current plan and its windows as they were.
                data.ReadXml(file);
                SetPlan(data, file);
                PrintMessage("Открыт файл " + file);
            }
            catch (Exception e)
            {
                // A new plan is made only when none was loaded yet, as at start-up with a bad
                // file, so the tree still gets a root.
                if (root == null) NewPlan();
                PrintError("Невозможно открыть файл " + file, e);
            }
        }

        void OpenFile()
        {
            using (var dialog = new OpenFileDialog { Filter = "Раскладка (*.xml)|*.xml|Все файлы|*.*" })
                if (dialog.ShowDialog(this) == DialogResult.OK) Open(dialog.FileName);
        }

        void Save()
        {
            if (fileName == null)
                using (var dialog = new SaveFileDialog { Filter = "Раскладка (*.xml)|*.xml", DefaultExt = "xml" })
                {
                    // Cancelling leaves fileName null and writes nothing.
                    if (dialog.ShowDialog(this) != DialogResult.OK) return;
                    fileName = dialog.FileName;
                }
            try
            {
                // WriteSchema writes the table definitions inline, ahead of the rows.
                root.Data.WriteXml(fileName, XmlWriteMode.WriteSchema);
                PrintMessage("Сохранён файл " + fileName);
            }
            catch (Exception e) { PrintError("Невозможно сохранить файл " + fileName, e); }
        }

        void SetPlan(DataSetZavpit data, string file)
        {
            // The open windows hold nodes of the previous plan, so they are closed before the root
            // is replaced.
            foreach (Form child in MdiChildren) child.Close();
            root = new Property(data);
            fileName = file;
            // The tree follows the data: every change redraws it once the change is over.
            foreach (DataTable table in data.Tables)
            {
                // Handlers go only on the new data set; RowChanged is also raised for added rows.
                table.RowChanged += (s, e) => RequestTree();
                table.RowDeleted += (s, e) => RequestTree();
            }
            FillTree();
            // Setting the selection raises AfterSelect, which puts the root's properties into the
            // editor.
            tree.SelectedNode = tree.Nodes[0];
        }

        void RequestTree()
        {
            // BeginInvoke needs a window handle, and a call that is already pending will draw the
            // latest data anyway, so in both cases nothing is posted.
            if (treePending || !IsHandleCreated) return;
            treePending = true;
            BeginInvoke((MethodInvoker)FillTree);
        }

        void FillTree()
        {
            // Cleared first, so a change made while the tree is being rebuilt posts another
            // refill.
            treePending = false;
            string selected = tree.SelectedNode == null ? null : tree.SelectedNode.Name;
            // Expansion and selection are keyed by node Name, which holds the model node's ID,
            // because every TreeNode is replaced below.
            var expanded = new HashSet<string>(All(tree.Nodes).Where(n => n.IsExpanded).Select(n => n.Name));
            tree.BeginUpdate();
            tree.Nodes.Clear();
            tree.Nodes.Add(NewTreeNode(root));
            foreach (TreeNode node in All(tree.Nodes))
                if (expanded.Contains(node.Name) || node.Level == 0) node.Expand();
            TreeNode[] found = selected == null ? new TreeNode[0] : tree.Nodes.Find(selected, true);
            // If the selected ID no longer exists, no node is reselected.
            if (found.Length > 0) tree.SelectedNode = found[0];
            tree.EndUpdate();
        }

        static TreeNode NewTreeNode(Node node)
        {
            // Builds the whole subtree at once by recursing through Children; the ID in Name is
            // what GetSelectObject and Nodes.Find look up.
            return new TreeNode(node.ToString(), node.Children.Select(NewTreeNode).ToArray()) { Name = node.ID, ToolTipText = node.ToolTip };
        }

        static IEnumerable<TreeNode> All(TreeNodeCollection nodes)
        {
            // Yields nodes depth-first, each parent before its children.
            foreach (TreeNode node in nodes)
            {
                yield return node;
                foreach (TreeNode child in All(node.Nodes)) yield return child;
            }
        }

        /// <summary>
        /// A day or its meal opens the day's three meals; the menu folder or a dish, the meals
        /// editor; any other node, its report.
        /// </summary>
        void Open(Node node)
        {
            if (node == null) return;
            if (node is Day || node is Ration)
            {
                // A Ration is taken to its parent day, so a day and any of its meals open the same
                // three-column view.
                OpenDay((Day)(node as Day ?? node.Parent));
                return;
            }
            // && binds tighter than ||: a Meal opens the meals editor wherever it is, while a node
            // named Меню does so only directly under the root.
            frmEditor form = node is Meal || node.Name == "Меню" && node.Parent == root ? new frmEditorMeals() : (frmEditor)new frmReport();
            form.Root = node;
            form.MdiParent = this;
            form.Show();
        }

        void OpenDay(Day day)
        {
            var form = new Form { Text = day.Name, FormBorderStyle = FormBorderStyle.None, MdiParent = this };
            var table = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 3, RowCount = 1 };
            var lists = new List<ctlProductList>();
            foreach (var meal in new[] { "breakfast", "dinner", "supper" })
            {
                table.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 33.3f));
                // The list reads its meal key from Tag, the same key GetRation takes for the box's
                // title.
                var list = new ctlProductList { Dock = DockStyle.Fill, Tag = meal };
                var box = new GroupBox { Dock = DockStyle.Fill, Text = day.GetRation(meal).Name, Tag = "texture_second" };
                box.Controls.Add(list);
                table.Controls.Add(box);
                lists.Add(list);
                // A change in any one list refreshes all three, because one drop, such as a whole
                // day, can add rows to several meals.
                list.OnChange += changed => lists.ForEach(l => l.RefreshData());
            }
            form.Controls.Add(table);
            Global.SetSize(form);
            Global.SetTotalStyle(form);
            form.Show();
            // The lists fill their grids once these are shown.
            foreach (ctlProductList list in lists) list.Root = day;
        }

        public void PrintMessage(string message)
        {
            status.Text = message;
        }

        public void PrintError(string message, Exception e)
        {
            // The exception's message follows the text after a space, for example after a failed
            // open or save.
            status.Text = message + " " + e.Message;
        }
    }
}
