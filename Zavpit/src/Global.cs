/*
 * Static helpers shared by the WinForms screens. They gather the rows a user has picked in a grid
 * and start drags from grids or trees. They find a Node by ID in a tree, restyle whole control
 * trees from the saved settings, and size forms from the stored screen fields. They also make
 * random light colors and build a context menu that deletes bound grid rows. SetSize reads Width,
 * SubWidth and Height, so those fields must be set before it is called.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Zavpit
{
    public static class Global
    {
        /// <summary>
        /// One generator shared by every NewColorBytes call. Its seed is the current tick count
        /// cast to int.
        /// </summary>
        static Random rnd = new Random((int)DateTime.Now.Ticks);

        /// <summary>
        /// SetSize reads these fields. They stay 0 until something assigns them.
        /// </summary>
        public static int Width, SubWidth, Height;

        /// <summary>
        /// Each read builds a new menu with a single delete item. The handler is attached to the
        /// strip's Click, not the item's, so the sender is the strip, and DeleteDataGridViewRow
        /// needs that to reach SourceControl.
        /// </summary>
        public static ContextMenuStrip ContextDataGridViewMenu
        {
            get
            {
                ContextMenuStrip c = new ContextMenuStrip();
                var toolStripDelete = new ToolStripMenuItem("Удалить");
                toolStripDelete.Image = Properties.Resources.delete;
                c.Items.AddRange(new ToolStripItem[] { toolStripDelete });
                c.Click += new EventHandler(DeleteDataGridViewRow);
                return c;
            }
        }

        /// <summary>
        /// Gives the named column all the width the other visible columns leave, minus 60. Example:
        /// grid width 800 with other columns of 200 and 150 gives 800 - 350 - 60 = 390. Any
        /// exception, such as no column with that name, is swallowed and widths stay as they were.
        /// </summary>
        public static void ResizeColumns(DataGridView grid, string Name)
        {
            try
            {
                int w = 0;
                for (int i = 0; i < grid.ColumnCount; i++)
                    if (grid.Columns[i].Visible && grid.Columns[i].Name != Name) w += grid.Columns[i].Width;
                grid.Columns[Name].Width = grid.Width - w - 60;
            }
            catch { }
        }

        /// <summary>
        /// Whole selected rows come first. Otherwise each distinct row touched by a selected cell
        /// is taken once, in the order first seen. The result is an empty array when nothing is
        /// selected, and null if anything throws.
        /// </summary>
        public static DataGridViewRow[] GetSelectedRows(DataGridView grid)
        {
            try
            {
                // The array holds at least one slot so CopyTo or the later resize always has an
                // array to work on.
                DataGridViewRow[] rs = new DataGridViewRow[Math.Max(1, grid.SelectedRows.Count)];
                if (grid.SelectedRows.Count > 0) grid.SelectedRows.CopyTo(rs, 0);
                else
                {
                    var l = new List<int>();
                    foreach (DataGridViewCell cel in grid.SelectedCells)
                        if (!l.Contains(cel.RowIndex)) l.Add(cel.RowIndex);
                    // The array shrinks to the number of distinct rows. With no selected cells its
                    // length becomes 0.
                    Array.Resize(ref rs, l.Count);
                    int i = 0;
                    foreach (var item in l)
                    {
                        rs[i] = grid.Rows[item];
                        i++;
                    }
                }
                return rs;
            }
            catch (Exception)
            {
                return null;
            }
        }

        /// <summary>
        /// Uses the same row gathering as GetSelectedRows, but has no exception guard. The gathered
        /// array, possibly empty, becomes the drag data with the Link effect. Only the left button
        /// starts a drag.
        /// </summary>
        public static void MouseMove4Drag(object sender, MouseEventArgs e, DataGridView grid)
        {
            if (e.Button == MouseButtons.Left)
            {
                DataGridViewRow[] rs = new DataGridViewRow[Math.Max(1, grid.SelectedRows.Count)];
                if (grid.SelectedRows.Count > 0) grid.SelectedRows.CopyTo(rs, 0);
                else
                {
                    var l = new List<int>();
                    foreach (DataGridViewCell cel in grid.SelectedCells)
                        if (!l.Contains(cel.RowIndex)) l.Add(cel.RowIndex);
                    Array.Resize(ref rs, l.Count);
                    int i = 0;
                    foreach (var item in l)
                    {
                        rs[i] = grid.Rows[item];
                        i++;
                    }
                }
                grid.DoDragDrop(rs, DragDropEffects.Link);
            }
        }

        /// <summary>
        /// The selected TreeNode's Name is taken as a Node ID and looked up from Root. A drag
        /// starts only when a match is found.
        /// </summary>
        public static void MouseMove4Drag(object sender, MouseEventArgs e, TreeView tree, Node Root)
        {
            if (e.Button == MouseButtons.Left && tree.SelectedNode != null)
            {
                string key = tree.SelectedNode.Name;
                Node n = GetSelectObject(key, Root);
                if (n != null)  tree.DoDragDrop(n, DragDropEffects.Link);
            }
        }

        /// <summary>
        /// Depth-first, pre-order search that returns the first node whose ID equals key. It
        /// returns null for a null node or when nothing matches.
        /// </summary>
        public static Node GetSelectObject(string key, Node node)
        {
            Node n = null;
            if (node == null) return null;
            if (key == node.ID) return node;
            if (node.Children != null)
                for (int i = 0; i < node.Children.Count; i++)
                {
                    n = GetSelectObject(key, node.Children[i]);
                    if (n != null) return n;
                }
            return n;
        }

        public static int GetSelectID(DataGridView grid)
        {
            int id = 0;
            var rows = Global.GetSelectedRows(grid);
            // The value is the "Id" cell of the first gathered row, cast to int. It is 0 when no
            // row or cell is selected, or the row has no Id yet.
            if (rows != null && rows.Length > 0 && rows[0].Cells["Id"].Value is int) id = (int)rows[0].Cells["Id"].Value;
            return id;
        }
        #region Цвета размеры

        /// <summary>
        /// A texture is chosen from Tag only when BackColor is not Transparent. Tags other than the
        /// two texture names, "NoTexture" included, leave the background alone. The method then
        /// recurses into child controls, tab pages and tool strip items, and adds colors for some
        /// control types.
        /// </summary>
        public static void SetTotalStyle(System.Windows.Forms.Control cel)
        {
            if (cel.BackColor.Name != "Transparent")
                if (cel.Tag != null)
                    if (cel.Tag.ToString() != "NoTexture")
                        switch (cel.Tag.ToString())
                        {
                            case "texture_main":
                                cel.BackgroundImage = Properties.Resources.texture_main;
                                break;
                            case "texture_second":
                                cel.BackgroundImage = Properties.Resources.texture_second;
                                break;
                            default:
                                break;
                        }
            cel.ForeColor = Zavpit.Properties.Settings.Default.FontColor;
            var s = cel.Font.Style;
            var f = cel.Font.Size;
            // Assigning the settings font first and then rebuilding from its family keeps the
            // control's own size and style. Only the family changes.
            cel.Font = Zavpit.Properties.Settings.Default.FontStyle;
            cel.Font = new Font(cel.Font.FontFamily, f, s);
            foreach (Control a in cel.Controls) SetTotalStyle(a);

            TabControl tabControl = cel as TabControl;
            if (tabControl != null)
                foreach (TabPage a in tabControl.TabPages) SetTotalStyle(a);

            DataGridView dgv = cel as DataGridView;
            if (dgv != null)
            {
                dgv.BackgroundColor = Zavpit.Properties.Settings.Default.BackColor;
                dgv.RowHeadersDefaultCellStyle.BackColor = dgv.BackgroundColor;
                dgv.RowHeadersDefaultCellStyle.SelectionBackColor = dgv.BackgroundColor;
                dgv.ColumnHeadersDefaultCellStyle.BackColor = dgv.BackgroundColor;
                dgv.ColumnHeadersDefaultCellStyle.ForeColor = Zavpit.Properties.Settings.Default.FontColor;
                dgv.ColumnHeadersDefaultCellStyle.SelectionBackColor = dgv.BackgroundColor;
                dgv.RowsDefaultCellStyle.SelectionBackColor = Zavpit.Properties.Settings.Default.FontColor;
            }
            PropertyGrid grid = cel as PropertyGrid;
            if (grid != null)
            {
                grid.HelpBackColor = Zavpit.Properties.Settings.Default.BackColor;
                grid.BackColor = Zavpit.Properties.Settings.Default.BackColor;
                grid.CommandsBackColor = grid.BackColor;
            }
            Form f1 = cel as Form;
            if (f1 != null)
            {
                f1.Icon = Zavpit.Properties.Resources.zavpit;
            }
            ToolStrip t = cel as ToolStrip;
            if (t != null)
                foreach (ToolStripItem a in t.Items) SetTotalStyle(a);
            ProgressBar bar = cel as ProgressBar;

            if (bar != null)
            {
                bar.BackColor = Zavpit.Properties.Settings.Default.BackColor;
                bar.ForeColor = Zavpit.Properties.Settings.Default.FontColor;
            }
        }

        /// <summary>
        /// Does the same texture and font steps for a tool strip item, without recursion.
        /// </summary>
        public static void SetTotalStyle(System.Windows.Forms.ToolStripItem cel)
        {
            if (cel.BackColor.Name != "Transparent")
                if (cel.Tag != null)
                    if (cel.Tag.ToString()!= "NoTexture")
                    switch (cel.Tag.ToString())
                    {
                        case "texture_main":
                            cel.BackgroundImage = Properties.Resources.texture_main;
                            break;
                        case "texture_second":
                            cel.BackgroundImage = Properties.Resources.texture_second;
                            break;
                        default:
                            break;
                    }
            cel.ForeColor = Zavpit.Properties.Settings.Default.FontColor;
            var s = cel.Font.Style;
            var f = cel.Font.Size;
            cel.Font = Zavpit.Properties.Settings.Default.FontStyle;
            cel.Font = new Font(cel.Font.FontFamily, f, s);
        }

        /// <summary>
        /// Puts the form at the top left corner. Example: Width 1280 and SubWidth 300 give a width
        /// of 960.
        /// </summary>
        public static void SetSize(Form f)
        {
            f.Left = 0;
            f.Top = 0;
            f.Width = Width - SubWidth - 20;
            f.Height = Height - 1;
        }
        #endregion
        /// <summary>
        /// Each channel is drawn from 200 to 254, because the upper bound is exclusive. That keeps
        /// the color light.
        /// </summary>
        public static byte[] NewColorBytes()
        {
            byte c1 = (byte)rnd.Next(200, 255);
            byte c2 = (byte)rnd.Next(200, 255);
            byte c3 = (byte)rnd.Next(200, 255);
            return new byte[] { c1, c2, c3 };
        }
        /// <summary>
        /// Deletes the DataRowView behind each whole selected row and skips the new-row
        /// placeholder. Cell-only selections delete nothing. Any exception, such as a row not bound
        /// to a DataRowView, is swallowed.
        /// </summary>
        static void DeleteDataGridViewRow(object sender, EventArgs e)
        {
            try
            {
                var cms = sender as ContextMenuStrip;
                if (cms == null) return;
                var grid = cms.SourceControl as DataGridView;
                if (grid == null) return;
                DataGridViewSelectedRowCollection rows = grid.SelectedRows;
                foreach (DataGridViewRow r in rows)
                    if (!r.IsNewRow) ((System.Data.DataRowView)r.DataBoundItem).Delete();
            }
            catch (Exception) { }
        }
    }
}
