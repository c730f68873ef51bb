/*
 * A grid over the catalogue table with a unit column that lists unit rows by Id and shows their
 * Unit text. Mouse moves go to a shared drag helper, and grid data errors go to an error panel at
 * the bottom that starts hidden. Assigning DataSource rebinds both binding sources to the same
 * data set.
 */
using System;
using System.Windows.Forms;
using dbZavpit;

namespace Zavpit
{
    /// <summary>
    /// Shows and edits the product catalogue; selected rows drag out by their "Id".
    /// </summary>
    public class ctlCatalog : UserControl
    {
        public DataGridView dataGridViewCatalog;
        private BindingSource tblCatalogBindingSource = new BindingSource();
        private BindingSource tblUnitBindingSource = new BindingSource();
        private ErrorPanel errorPanel = new ErrorPanel { Dock = DockStyle.Bottom, Height = 36, Visible = false };

        public ctlCatalog()
        {
            // AutoGenerateColumns is off, so only the five columns below appear, each bound by
            // DataPropertyName.
            dataGridViewCatalog = new DataGridView { Name = "dataGridViewCatalog", Dock = DockStyle.Fill, AutoGenerateColumns = false };
            // The Unit column stores the unit row's Id in the catalogue row and displays that
            // row's Unit text.
            dataGridViewCatalog.Columns.AddRange(new DataGridViewColumn[] {
                new DataGridViewTextBoxColumn { Name = "Id", DataPropertyName = "Id", ValueType = typeof(int), Visible = false },
                new DataGridViewTextBoxColumn { Name = "Product", DataPropertyName = "Product", HeaderText = "Продукт", Width = 180 },
                new DataGridViewTextBoxColumn { Name = "Norma", DataPropertyName = "Norma", HeaderText = "Норма" },
                new DataGridViewComboBoxColumn { Name = "Unit", DataPropertyName = "Unit", HeaderText = "Ед.", DataSource = tblUnitBindingSource, DisplayMember = "Unit", ValueMember = "Id" },
                new DataGridViewTextBoxColumn { Name = "Weight", DataPropertyName = "Weight", HeaderText = "Вес, гр" } });
            dataGridViewCatalog.DataSource = tblCatalogBindingSource;
            dataGridViewCatalog.MouseMove += (s, e) => Global.MouseMove4Drag(s, e, dataGridViewCatalog);
            // Bad cell values raise DataError; handling it here shows the exception in the panel
            // instead of the grid's default dialog.
            dataGridViewCatalog.DataError += (s, e) => PrintError(e.Exception);
            Controls.Add(dataGridViewCatalog);
            Controls.Add(errorPanel);
        }

        /// <summary>The data set whose tblCatalog and tblUnit the grid shows (or its type).</summary>
        public object DataSource
        {
            get { return tblCatalogBindingSource.DataSource; }
            set
            {
                // Units are bound first, so the combo column already has its list when catalogue
                // values are shown.
                Bind(tblUnitBindingSource, value, "tblUnit");
                Bind(tblCatalogBindingSource, value, "tblCatalog");
            }
        }

        static void Bind(BindingSource source, object dataSource, string table)
        {
            // The member goes first, as the designer sets it: a type as data source has no tables.
            source.DataSource = null;
            source.DataMember = table;
            source.DataSource = dataSource;
        }

        public void PrintError(Exception e)
        {
            errorPanel.PrintError(e);
        }
    }
}
