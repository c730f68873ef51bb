// ctlProductList.cs выполняет функции отображения продуктов питания в заданном приеме пищи

using System;
using System.Collections.Generic;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using System.Data;
using dbZavpit;

namespace Zavpit
{
    /// <summary>
    /// выполняет функции отображения продуктов питания в заданном приеме пищи
    /// </summary>
    public class ctlProductList: UserControl
    {
        private System.ComponentModel.IContainer components = null;
        public GroupBox grpBox;
        private SplitContainer splitContainer1;
        protected DataGridView dataGridViewProducts;
        private Label lblTotalWeightCaption;
        private Label lblUnitWeightCaption;
        private Label lblTotalWeight;
        private Label lblUnitWeight;
        /// <summary>
        /// Shows the catalogue weight of one portion, summed over all rows by RefreshWeights.
        /// </summary>
        private BindingSource tblProductsBindingSource;
        private ErrorPanel errorPanel;
        private DataSetProducts dataSetProducts;
        private BindingSource tblCatalogBindingSource;
        private BindingSource tblUnitBindingSource;
        private DataGridViewComboBoxColumn Product;
        private DataGridViewTextBoxColumn RationId;
        private DataGridViewTextBoxColumn MealId;
        private DataGridViewTextBoxColumn productId;
        private DataGridViewTextBoxColumn Amount;
        private DataGridViewComboBoxColumn Unit;
        private BindingSource tblRationBindingSource;
        private BindingSource tblMealContentBindingSource;
        private ContextMenuStrip contextMenuStripData;
        private ToolStripMenuItem DeleteToolStripMenuItem;
        /// <summary>
        /// The day whose meal is shown; it stays null until the Root setter runs, and Data,
        /// RefreshDataSources and RefreshWeights all read through it.
        /// </summary>
        private Day root;

        /// <summary>
        /// Disposes the binding sources and context menu held in components, and only on an
        /// explicit dispose, before the base control releases its own resources.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Builds a group box holding a split container, with the grid in the upper panel and the
        /// weight labels and error panel in the lower one. The grid is read-only and cannot add
        /// rows, so its rows come only from tblProducts. Amount and Unit have no DataPropertyName,
        /// so their values are written by code in RowsAdded and Recalculate. The Product combo
        /// column maps ProductId to the catalogue Product name through tblCatalogBindingSource. The
        /// binding sources start typed to DataSetZavpit and are given real data by the Root setter.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            DataGridViewCellStyle dataGridViewCellStyle1 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle2 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle3 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle4 = new DataGridViewCellStyle();
            this.grpBox = new GroupBox();
            this.splitContainer1 = new SplitContainer();
            this.dataGridViewProducts = new DataGridView();
            this.Product = new DataGridViewComboBoxColumn();
            this.tblCatalogBindingSource = new BindingSource(this.components);
            this.RationId = new DataGridViewTextBoxColumn();
            this.MealId = new DataGridViewTextBoxColumn();
            this.productId = new DataGridViewTextBoxColumn();
            this.Amount = new DataGridViewTextBoxColumn();
            this.Unit = new DataGridViewComboBoxColumn();
            this.tblUnitBindingSource = new BindingSource(this.components);
            this.contextMenuStripData = new ContextMenuStrip(this.components);
            this.DeleteToolStripMenuItem = new ToolStripMenuItem();
            this.tblProductsBindingSource = new BindingSource(this.components);
            this.dataSetProducts = new DataSetProducts();
            this.lblTotalWeight = new Label();
            this.lblTotalWeightCaption = new Label();
            this.lblUnitWeight = new Label();
            this.lblUnitWeightCaption = new Label();
            this.errorPanel = new ErrorPanel();
            this.tblRationBindingSource = new BindingSource(this.components);
            this.tblMealContentBindingSource = new BindingSource(this.components);
            this.grpBox.SuspendLayout();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewProducts)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tblCatalogBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tblUnitBindingSource)).BeginInit();
            this.contextMenuStripData.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.tblProductsBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataSetProducts)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tblRationBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tblMealContentBindingSource)).BeginInit();
            this.SuspendLayout();
            // 
            // grpBox
            // 
            this.grpBox.BackColor = Color.Transparent;
            this.grpBox.Controls.Add(this.splitContainer1);
            this.grpBox.Dock = DockStyle.Fill;
            this.grpBox.Font = new Font("Microsoft Sans Serif", 9.75F, FontStyle.Bold);
            this.grpBox.Location = new Point(0, 0);
            this.grpBox.Name = "grpBox";
            this.grpBox.Size = new Size(276, 345);
            this.grpBox.TabIndex = 0;
            this.grpBox.TabStop = false;
            this.grpBox.Tag = "texture_second";
            // 
            // splitContainer1
            // 
            this.splitContainer1.BorderStyle = BorderStyle.Fixed3D;
            this.splitContainer1.Dock = DockStyle.Fill;
            this.splitContainer1.FixedPanel = FixedPanel.Panel2;
            this.splitContainer1.Location = new Point(3, 18);
            this.splitContainer1.Name = "splitContainer1";
            this.splitContainer1.Orientation = Orientation.Horizontal;
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.dataGridViewProducts);
            this.splitContainer1.Panel1.RightToLeft = RightToLeft.Yes;
            this.splitContainer1.Panel1MinSize = 10;
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.lblTotalWeight);
            this.splitContainer1.Panel2.Controls.Add(this.lblTotalWeightCaption);
            this.splitContainer1.Panel2.Controls.Add(this.lblUnitWeight);
            this.splitContainer1.Panel2.Controls.Add(this.lblUnitWeightCaption);
            this.splitContainer1.Panel2.Controls.Add(this.errorPanel);
            this.splitContainer1.Panel2.RightToLeft = RightToLeft.Yes;
            this.splitContainer1.Panel2.Tag = "texture_second";
            this.splitContainer1.Panel2MinSize = 10;
            this.splitContainer1.RightToLeft = RightToLeft.Yes;
            this.splitContainer1.Size = new Size(270, 324);
            this.splitContainer1.SplitterDistance = 277;
            this.splitContainer1.TabIndex = 0;
            // 
            // dataGridViewProducts
            // 
            this.dataGridViewProducts.AllowDrop = true;
            this.dataGridViewProducts.AllowUserToAddRows = false;
            this.dataGridViewProducts.AutoGenerateColumns = false;
            this.dataGridViewProducts.BackgroundColor = SystemColors.Control;
            this.dataGridViewProducts.BorderStyle = BorderStyle.Fixed3D;
            this.dataGridViewProducts.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single;
            dataGridViewCellStyle1.Alignment = DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.BackColor = SystemColors.Control;
            dataGridViewCellStyle1.Font = new Font("Microsoft Sans Serif", 9.75F, FontStyle.Bold);
            dataGridViewCellStyle1.ForeColor = Color.FromArgb(128, 64, 0);
            dataGridViewCellStyle1.SelectionBackColor = SystemColors.Highlight;
            dataGridViewCellStyle1.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle1.WrapMode = DataGridViewTriState.True;
            this.dataGridViewProducts.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
            this.dataGridViewProducts.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridViewProducts.Columns.AddRange(new DataGridViewColumn[] {
                this.Product,
                this.RationId,
                this.MealId,
                this.productId,
                this.Amount,
                this.Unit});
            this.dataGridViewProducts.ContextMenuStrip = this.contextMenuStripData;
            this.dataGridViewProducts.DataSource = this.tblProductsBindingSource;
            dataGridViewCellStyle2.Alignment = DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle2.BackColor = SystemColors.Window;
            dataGridViewCellStyle2.Font = new Font("Microsoft Sans Serif", 9.75F, FontStyle.Bold);
            dataGridViewCellStyle2.ForeColor = Color.FromArgb(128, 64, 0);
            dataGridViewCellStyle2.SelectionBackColor = SystemColors.Highlight;
            dataGridViewCellStyle2.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle2.WrapMode = DataGridViewTriState.False;
            this.dataGridViewProducts.DefaultCellStyle = dataGridViewCellStyle2;
            this.dataGridViewProducts.Dock = DockStyle.Fill;
            this.dataGridViewProducts.Location = new Point(0, 0);
            this.dataGridViewProducts.Name = "dataGridViewProducts";
            this.dataGridViewProducts.ReadOnly = true;
            this.dataGridViewProducts.RightToLeft = RightToLeft.No;
            this.dataGridViewProducts.RowHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single;
            dataGridViewCellStyle3.Alignment = DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle3.BackColor = SystemColors.Control;
            dataGridViewCellStyle3.Font = new Font("Microsoft Sans Serif", 9.75F, FontStyle.Bold);
            dataGridViewCellStyle3.ForeColor = Color.FromArgb(128, 64, 0);
            dataGridViewCellStyle3.SelectionBackColor = SystemColors.Highlight;
            dataGridViewCellStyle3.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle3.WrapMode = DataGridViewTriState.True;
            this.dataGridViewProducts.RowHeadersDefaultCellStyle = dataGridViewCellStyle3;
            dataGridViewCellStyle4.Font = new Font("Microsoft Sans Serif", 9.75F);
            dataGridViewCellStyle4.ForeColor = Color.FromArgb(128, 64, 0);
            this.dataGridViewProducts.RowsDefaultCellStyle = dataGridViewCellStyle4;
            this.dataGridViewProducts.RowTemplate.DefaultCellStyle.Font = new Font("Microsoft Sans Serif", 9.75F);
            this.dataGridViewProducts.SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            this.dataGridViewProducts.Size = new Size(266, 273);
            this.dataGridViewProducts.TabIndex = 0;
            this.dataGridViewProducts.UserDeletingRow += new DataGridViewRowCancelEventHandler(this.dataGridViewProducts_UserDeletingRow);
            this.dataGridViewProducts.UserDeletedRow += new DataGridViewRowEventHandler(this.dataGridViewProducts_UserDeletedRow);
            this.dataGridViewProducts.RowsAdded += new DataGridViewRowsAddedEventHandler(this.dataGridViewProducts_RowsAdded);
            this.dataGridViewProducts.DragEnter += new DragEventHandler(this.grpBox_DragEnter);
            this.dataGridViewProducts.Resize += new EventHandler(this.dataGridViewProducts_Resize);
            this.dataGridViewProducts.RowsRemoved += new DataGridViewRowsRemovedEventHandler(this.dataGridViewProducts_RowsRemoved);
            this.dataGridViewProducts.DragDrop += new DragEventHandler(this.dataGridViewProducts_DragDrop);
            // 
            // Product
            // 
            this.Product.DataPropertyName = "ProductId";
            this.Product.DataSource = this.tblCatalogBindingSource;
            this.Product.DisplayMember = "Product";
            this.Product.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing;
            this.Product.Frozen = true;
            this.Product.HeaderText = "Продукт";
            this.Product.Name = "Product";
            this.Product.ReadOnly = true;
            this.Product.Resizable = DataGridViewTriState.True;
            this.Product.ValueMember = "Id";
            // 
            // tblCatalogBindingSource
            // 
            this.tblCatalogBindingSource.AllowNew = false;
            this.tblCatalogBindingSource.DataMember = "tblCatalog";
            this.tblCatalogBindingSource.DataSource = typeof(DataSetZavpit);
            this.tblCatalogBindingSource.DataError += new BindingManagerDataErrorEventHandler(this.tblProductsBindingSource_DataError);
            // 
            // RationId
            // 
            this.RationId.DataPropertyName = "RationId";
            this.RationId.HeaderText = "RationId";
            this.RationId.MinimumWidth = 2;
            this.RationId.Name = "RationId";
            this.RationId.ReadOnly = true;
            this.RationId.Resizable = DataGridViewTriState.False;
            this.RationId.Visible = false;
            this.RationId.Width = 2;
            // 
            // MealId
            // 
            this.MealId.DataPropertyName = "MealId";
            this.MealId.HeaderText = "MealId";
            this.MealId.Name = "MealId";
            this.MealId.ReadOnly = true;
            this.MealId.Visible = false;
            // 
            // productId
            // 
            this.productId.DataPropertyName = "ProductId";
            this.productId.HeaderText = "ProductId";
            this.productId.MinimumWidth = 2;
            this.productId.Name = "productId";
            this.productId.ReadOnly = true;
            this.productId.Visible = false;
            this.productId.Width = 2;
            // 
            // Amount
            // 
            this.Amount.HeaderText = "Кол-во";
            this.Amount.Name = "Amount";
            this.Amount.ReadOnly = true;
            this.Amount.Width = 60;
            // 
            // Unit
            // 
            this.Unit.DataSource = this.tblUnitBindingSource;
            this.Unit.DisplayMember = "Unit";
            this.Unit.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing;
            this.Unit.HeaderText = "Ед.";
            this.Unit.Name = "Unit";
            this.Unit.ReadOnly = true;
            this.Unit.Resizable = DataGridViewTriState.True;
            this.Unit.ValueMember = "Id";
            this.Unit.Width = 60;
            // 
            // tblUnitBindingSource
            // 
            this.tblUnitBindingSource.AllowNew = false;
            this.tblUnitBindingSource.DataMember = "tblUnit";
            this.tblUnitBindingSource.DataSource = typeof(DataSetZavpit);
            this.tblUnitBindingSource.DataError += new BindingManagerDataErrorEventHandler(this.tblProductsBindingSource_DataError);
            // 
            // contextMenuStripData
            // 
            this.contextMenuStripData.Items.AddRange(new ToolStripItem[] {
                this.DeleteToolStripMenuItem});
            this.contextMenuStripData.Name = "contextMenuStripData";
            this.contextMenuStripData.Size = new Size(119, 26);
            // 
            // DeleteToolStripMenuItem
            // 
            this.DeleteToolStripMenuItem.Image = Zavpit.Properties.Resources.delete;
            this.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem";
            this.DeleteToolStripMenuItem.Size = new Size(118, 22);
            this.DeleteToolStripMenuItem.Text = "&Удалить";
            this.DeleteToolStripMenuItem.Click += new EventHandler(this.DeleteToolStripMenuItem_Click);
            // 
            // tblProductsBindingSource
            // 
            this.tblProductsBindingSource.DataMember = "tblProducts";
            this.tblProductsBindingSource.DataSource = this.dataSetProducts;
            this.tblProductsBindingSource.DataError += new BindingManagerDataErrorEventHandler(this.tblProductsBindingSource_DataError);
            // 
            // dataSetProducts
            // 
            this.dataSetProducts.DataSetName = "DataSetProducts";
            this.dataSetProducts.SchemaSerializationMode = SchemaSerializationMode.IncludeSchema;
            // 
            // lblTotalWeight
            // 
            this.lblTotalWeight.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
            this.lblTotalWeight.AutoSize = true;
            this.lblTotalWeight.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(204)));
            this.lblTotalWeight.Location = new Point(223, 24);
            this.lblTotalWeight.Name = "lblTotalWeight";
            this.lblTotalWeight.RightToLeft = RightToLeft.No;
            this.lblTotalWeight.Size = new Size(35, 13);
            this.lblTotalWeight.TabIndex = 3;
            this.lblTotalWeight.Text = "0 гр.";
            this.lblTotalWeight.TextAlign = ContentAlignment.MiddleRight;
            // 
            // lblTotalWeightCaption
            // 
            this.lblTotalWeightCaption.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Right)));
            this.lblTotalWeightCaption.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(204)));
            this.lblTotalWeightCaption.Location = new Point(150, 24);
            this.lblTotalWeightCaption.Name = "lblTotalWeightCaption";
            this.lblTotalWeightCaption.RightToLeft = RightToLeft.No;
            this.lblTotalWeightCaption.Size = new Size(76, 13);
            this.lblTotalWeightCaption.TabIndex = 1;
            this.lblTotalWeightCaption.Text = "Общий вес:";
            this.lblTotalWeightCaption.TextAlign = ContentAlignment.MiddleRight;
            // 
            // lblUnitWeight
            // 
            this.lblUnitWeight.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right)));
            this.lblUnitWeight.AutoSize = true;
            this.lblUnitWeight.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(204)));
            this.lblUnitWeight.Location = new Point(223, 0);
            this.lblUnitWeight.Name = "lblUnitWeight";
            this.lblUnitWeight.RightToLeft = RightToLeft.No;
            this.lblUnitWeight.Size = new Size(35, 13);
            this.lblUnitWeight.TabIndex = 2;
            this.lblUnitWeight.Text = "0 гр.";
            this.lblUnitWeight.TextAlign = ContentAlignment.MiddleRight;
            // 
            // lblUnitWeightCaption
            // 
            this.lblUnitWeightCaption.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right)));
            this.lblUnitWeightCaption.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(204)));
            this.lblUnitWeightCaption.Location = new Point(130, 0);
            this.lblUnitWeightCaption.Name = "lblUnitWeightCaption";
            this.lblUnitWeightCaption.RightToLeft = RightToLeft.No;
            this.lblUnitWeightCaption.Size = new Size(96, 13);
            this.lblUnitWeightCaption.TabIndex = 0;
            this.lblUnitWeightCaption.Text = "Удельный вес:";
            this.lblUnitWeightCaption.TextAlign = ContentAlignment.MiddleRight;
            // 
            // errorPanel
            // 
            this.errorPanel.BackColor = Color.Transparent;
            this.errorPanel.Dock = DockStyle.Fill;
            this.errorPanel.Location = new Point(0, 0);
            this.errorPanel.Name = "errorPanel";
            this.errorPanel.RightToLeft = RightToLeft.No;
            this.errorPanel.Size = new Size(266, 39);
            this.errorPanel.TabIndex = 4;
            this.errorPanel.Tag = "texture_second";
            this.errorPanel.Visible = false;
            // 
            // tblRationBindingSource
            // 
            this.tblRationBindingSource.AllowNew = true;
            this.tblRationBindingSource.DataMember = "tblRation";
            this.tblRationBindingSource.DataSource = typeof(DataSetZavpit);
            this.tblRationBindingSource.DataError += new BindingManagerDataErrorEventHandler(this.tblProductsBindingSource_DataError);
            // 
            // tblMealContentBindingSource
            // 
            this.tblMealContentBindingSource.AllowNew = false;
            this.tblMealContentBindingSource.DataMember = "tblMealContent";
            this.tblMealContentBindingSource.DataSource = typeof(DataSetZavpit);
            this.tblMealContentBindingSource.DataError += new BindingManagerDataErrorEventHandler(this.tblProductsBindingSource_DataError);
            // 
            // ctlProductList
            // 
            this.AllowDrop = true;
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = Color.Transparent;
            this.Controls.Add(this.grpBox);
            this.Name = "ctlProductList";
            this.Size = new Size(276, 345);
            this.grpBox.ResumeLayout(false);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.Panel2.PerformLayout();
            this.splitContainer1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewProducts)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tblCatalogBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tblUnitBindingSource)).EndInit();
            this.contextMenuStripData.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.tblProductsBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataSetProducts)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tblRationBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tblMealContentBindingSource)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion

        /// <summary>
        /// The grid's real source once Root is set, since the Root setter points
        /// tblProductsBindingSource here rather than at the designer's dataSetProducts;
        /// RefreshDataSources rebuilds it on every refresh.
        /// </summary>
        DataSetProducts productsList = new DataSetProducts();
        public ctlProductList()
        {
            InitializeComponent();
            // Sizes the columns once the grid exists; the Resize handler repeats this whenever the
            // grid changes size.
            Global.ResizeColumns(dataGridViewProducts, "Product");
        }

        /// <summary>
        /// Событие, возникающее при обновлении весов продуктов.
        /// </summary>
        public event HandlerRefreshWeights OnRefreshWeights;
        /// <summary>
        /// Raised after a drop has added rows to tblRation. The drop handler does not rebuild the
        /// list itself, so this event is the only signal that the ration table changed.
        /// </summary>
        public event Action<ctlProductList> OnChange;
        private DataSetProducts ProductList
        {
            get
            {
                return productsList;
            }
        }
        /// <summary>
        /// Rebuilds tblProducts from tblRation rows for this day and meal. A ration row with a
        /// ProductId becomes one grid row; a row with only a MealId expands into one grid row per
        /// product of that menu, each carrying the ration row Id and the menu Id. For example, a
        /// ration of product 5 plus menu 3 holding products 7 and 8 yields three rows: (5, r1,
        /// null), (7, r2, 3) and (8, r2, 3). It then sets the group caption to the gang serving
        /// this meal.
        /// </summary>
        private void RefreshDataSources()
        {
            // Clearing first keeps repeated refreshes from stacking duplicate rows.
            productsList.tblProducts.Rows.Clear();
            if (Data != null)
            {
                tblRationBindingSource.Filter = "Meal = '" + Meal + "' AND DayId = "+dayID;
                // Rows are walked through Current and MoveNext, so the position must start at the
                // first row that matches the new filter.
                tblRationBindingSource.MoveFirst();
                for (int j = 0; j < tblRationBindingSource.Count; j++)
                {
                    DataRowView tblRationRV = (DataRowView)tblRationBindingSource.Current;
                    int productId = (int) tblRationRV.Row["ProductId"];
                    int mealId = (int) tblRationRV.Row["MealId"];
                    // ProductId wins when both ids are set; a row with both ids zero adds nothing.
                    if (productId != 0)
                    {
                        // Values follow the order of AddtblProductsRow below: product, ration row
                        // Id, then menu Id, left null for a plain product.
                        productsList.tblProducts.Rows.Add(new object[] { productId,  tblRationRV.Row["Id"], null });
                    }
                    else if (mealId != 0)
                    {
                        // A fresh filter for each menu, so the inner walk sees only that menu's
                        // products.
                        tblMealContentBindingSource.Filter = "MealId = "+mealId;
                        tblMealContentBindingSource.MoveFirst();
                        for (int i = 0; i < tblMealContentBindingSource.Count; i++)
                        {
                            DataRowView mealRV = (DataRowView)tblMealContentBindingSource.Current;
                            productsList.tblProducts.AddtblProductsRow((int)mealRV.Row["ProductId"], (int)tblRationRV.Row["Id"], mealId);
                            tblMealContentBindingSource.MoveNext();
                        }
                    }
                    tblRationBindingSource.MoveNext();
                }
                // Mono's grid raises no RowsAdded for bound rows: the shown rows get their amounts
                // here too.
                dataGridViewProducts_RowsAdded(dataGridViewProducts, new DataGridViewRowsAddedEventArgs(0, dataGridViewProducts.Rows.Count));
            }
            Day day = Root;
            // The day maps this meal to a gang number, and the Gangs node found from the tree root
            // turns that number into the caption.
            int gangNumber = day.GetGangNumber(Meal);
            Node root = Root.GetRoot();
            Gangs g = (Gangs)root.Find<Gangs>();
            Gang gang = g.GetGang(gangNumber);
            grpBox.Text = gang.ToString();
            ParentForm.Cursor = Cursors.Default;
        }

        /// <summary>
        /// Обновляет список продуктов выбранного приема пищи.
        /// </summary>
        public void RefreshData()
        {
            // Errors from the rebuild go to the error panel instead of reaching the caller, and
            // the cursor is reset even when the rebuild fails.
            try
            {
                RefreshDataSources();
            }
            catch(Exception ex)
            {
                errorPanel.PrintError(ex);
            }
            finally
            {
               ParentForm.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Возвращает или задает текущий день для выбранного приема пищи
        /// </summary>
        /// <value>
        /// Объект типа <c>Day</c> (день)
        /// </value>
        public Day Root
        {
            get
            {
                return root;
            }
            set
            {
                // Order matters here: PeopleCount is set before RefreshData, so Recalculate first
                // runs over the old rows, and the rebuild then fills amounts for the new rows with
                // the new count.
                root = value;
                if (value != null)
                {
                    DataSetZavpit data = root.Data;
                    // The catalogue source serves as the marker for all five sources, so they are
                    // re-pointed only when the day brings a different data set.
                    if (data != tblCatalogBindingSource.DataSource)
                    {
                        tblCatalogBindingSource.DataSource = root.Data;
                        tblUnitBindingSource.DataSource = root.Data;
                        tblCatalogBindingSource.DataMember = root.Data.tblCatalog.ToString();
                        tblUnitBindingSource.DataMember = root.Data.tblUnit.ToString();
                        tblProductsBindingSource.DataSource = ProductList;
                        tblProductsBindingSource.DataMember = ProductList.tblProducts.ToString();
                        tblRationBindingSource.DataSource = root.Data;
                        tblRationBindingSource.DataMember = root.Data.tblRation.ToString();
                        tblMealContentBindingSource.DataSource = root.Data;
                        tblMealContentBindingSource.DataMember = root.Data.tblMealContent.ToString();
                    }
                    DayID = root.GetID();
                    // The people count comes from the tree root, read as a Property node.
                    PeopleCount = ((Property)root.GetRoot()).MemberNum;

                    RefreshData();
                }
            }
        }
        /// <summary>
        /// Used both in the ration filter and as DayId in every row that a drop adds.
        /// </summary>
        int dayID;
        int DayID
        {
            get
            {
                return dayID;
            }
            set
            {
                dayID = value;
            }
        }
        int peopleCount;
        int PeopleCount
        {
            get
            {
                return peopleCount;
            }
            set
            {
                // Zero or a negative count is ignored and the previous count kept (0 at start);
                // any positive value, even an unchanged one, triggers Recalculate.
                if (value > 0)
                {
                    peopleCount = value;
                    Recalculate();
                }
            }
        }
        /// <summary>
        /// Возвращает значение удельного веса продуктов выбранного приема пищи (общий вес всех продуктов модуля)
        /// </summary>
        /// <value>
        /// <para>Значение типа <c>double</c>.</para>
        /// <para>Удельный вес продуктов одного человека для выбранного дня для выбранного приема пищи</para>
        /// </value>
        public double UnitWeight
        {
            get 
            {
                // Sums the catalogue Weight of each row, not the Amount cells, so the result is
                // the weight for one person. Rows of 150 and 200 give 350. A product listed twice,
                // for example in two menus, counts twice. A row whose lookup throws is logged and
                // skipped.
                double weight = 0;
                foreach (DataGridViewRow row in dataGridViewProducts.Rows)
                {
                    try
                    {
                        int productId = (int)row.Cells["ProductId"].Value;
                        DataSetZavpit.tblCatalogRow productRow = Catalog.GetProductRow(Data, productId);

                        weight += productRow.Weight;
                    }
                    catch (Exception e)
                    {
                        Console.WriteLine(e.Source + ": " + e.Message);
                    }
                }
                return weight;
            }
        }

        /// <summary>
        /// Rewrites each Amount as norm times people, so a norm of 0.2 with 25 people gives 5, and
        /// then refreshes the weight labels.
        /// </summary>
        private void Recalculate()
        {
            try
            {
                // A product gone from the catalogue is skipped; any other bad row stops the loop
                // for the rest, and the weights are not refreshed in that case.
                foreach(DataGridViewRow row in dataGridViewProducts.Rows)
                {
                    int productId = (int) row.Cells["ProductId"].Value;
                    DataSetZavpit.tblCatalogRow productRow = Catalog.GetProductRow(Data, productId);
                    if (productRow == null) continue;

                    row.Cells["Amount"].Value = productRow.Norma * PeopleCount;
                }
                RefreshWeights();
            }
            catch (Exception e)
            {
                Console.WriteLine(e.Source + ": " + e.Message);
            }
        }

        /// <summary>
        /// Возвращает имя текущего приема пищи.
        /// </summary>
        /// <value>
        /// Cтрока-значение имени приема пищи.
        /// </value>
        private string Meal
        {
            get
            {
                // The owner sets Tag to the meal name; with no Tag the meal is null.
                if (this.Tag != null) return this.Tag.ToString();
                return null;
            }
        }

        private DataSetZavpit Data
        {
            get
            {
                // Requires Root to be set first; every caller that touches data goes through here.
                return Root.Data;
            }
        }

        private void dataGridViewProducts_Resize(object sender, EventArgs e)
        {
            Global.ResizeColumns(dataGridViewProducts, "Product");
        }

        private void grpBox_DragEnter(object sender, DragEventArgs e)
        {
            // Every drag is accepted as a link whatever it carries; DragDrop decides what the
            // payload holds.
            e.Effect = DragDropEffects.Link;
        }

        /// <summary>
        /// One payload can carry several kinds of item, and each kind present appends rows to
        /// tblRation laid out as Id, DayId, Meal, ProductId, MealId. Dragged grid rows and a
        /// Product add product rows, a Meal adds a menu row, a Ration copies its rows into this
        /// meal, and a Day copies its rows, each keeping its own meal. OnChange fires only if
        /// nothing threw.
        /// </summary>
        private void dataGridViewProducts_DragDrop(object sender, System.Windows.Forms.DragEventArgs e)
        {
            try
            {
                if (Data == null)
                {
                    return;
                }
                Day day = (Day)e.Data.GetData(typeof(Day));
                Ration ration = (Ration)e.Data.GetData(typeof(Ration));
                Meal meal = (Meal)e.Data.GetData(typeof(Meal));
                Product product = (Product)e.Data.GetData(typeof(Product));
                DataGridViewRow[] dataGridViewRows = (DataGridViewRow[])e.Data.GetData(typeof(DataGridViewRow[]));

                if (dataGridViewRows != null)
                {
                    foreach (DataGridViewRow dataGridViewRow in dataGridViewRows)
                    {
                        // Dragged grid rows must have an Id column holding the product id.
                        int ProductId = (int)dataGridViewRow.Cells["Id"].Value;

                        Data.tblRation.Rows.Add(new object[] { null, DayID, Meal, ProductId, null });
                    }
                }

                if (product != null)
                {
                    int ProductId = Catalog.GetProductRow(product.Data, product.Name).Id;

                    Data.tblRation.Rows.Add(new object[] { null, DayID, Meal, ProductId, null });
                }

                if (meal != null)
                {
                    int mealId = Zavpit.Meal.GetID(meal.Data, meal.Name);

                    Data.tblRation.Rows.Add(new object[] { null, DayID, Meal, null, mealId });
                }
                if (ration != null)
                {
                    DataSetZavpit.tblRationRow[] rows = ration.GetRows();
                    foreach (DataSetZavpit.tblRationRow row in rows)
                    {
                        Data.tblRation.Rows.Add(new object[] { null, DayID, Meal, row.ProductId, row.MealId });
                    }
                }
                if (day != null)
                {
                    DataSetZavpit.tblRationRow[] rows = day.GetRationRows();
                    foreach (DataSetZavpit.tblRationRow row in rows)
                    {
                        try
                        {
                            // This row keeps its source meal rather than this control's, so a
                            // dropped day fills every meal of the target day. A failing row is
                            // reported and the rest still copy.
                            Data.tblRation.Rows.Add(new object[] { null, DayID, row.Meal, row.ProductId, row.MealId });
                        }
                        catch (Exception ex)
                        {
                            errorPanel.PrintError(ex);
                        }
                    }
                }
                if (OnChange != null)
                {
                    OnChange(this);
                }
            }
            catch (Exception ex)
            {
                errorPanel.PrintError(ex);
            }
        }

        /// <summary>
        /// For each new row, fills Amount and Unit from the catalogue. A row expanded from a menu
        /// gets the menu's colour and a tooltip of the menu name, followed by its trimmed comment
        /// in parentheses when there is one; other rows turn white. Any exception ends the pass
        /// silently and skips the weight refresh.
        /// </summary>
        private void dataGridViewProducts_RowsAdded(object sender, DataGridViewRowsAddedEventArgs e)
        {
            try
            {
                for (int i = 0; i < e.RowCount; i++)
                {
                    DataGridViewRow row = dataGridViewProducts.Rows[i + e.RowIndex];
                    row.Cells["Product"].ToolTipText = null;
                    // Only an int id is handled, so a row whose product id holds DBNull is left as
                    // it is.
                    if (row.Cells["ProductId"].Value.GetType() == typeof(int))
                    {
                        int productId = (int)row.Cells["ProductId"].Value;
                        DataSetZavpit.tblCatalogRow productRow = Catalog.GetProductRow(Data, productId);
                        // A product gone from the catalogue leaves its row blank.
                        if (productRow == null) continue;

                        double normWeight = productRow.Norma * PeopleCount;

                        row.Cells["Amount"].Value = normWeight;
                        row.Cells["Unit"].Value = productRow.Unit;

                        if ((int)row.Cells["MealId"].Value != 0)
                        {
                            int mealId = (int)row.Cells["MealId"].Value;

                            DataSetZavpit.tblMealsRow mealRow = Zavpit.Meal.GetMealRow(Data, mealId);
                            if (mealRow != null)
                            {
                                try
                                {
                                    // If the colour lookup fails, the row keeps its current colour
                                    // and the tooltip is still set.
                                    row.DefaultCellStyle.BackColor = Zavpit.Meal.GetColor(Data, mealId);
                                }
                                catch
                                {
                                }
                                string toolTip = mealRow.Name;
                                if (mealRow.Comment != null)
                                {
                                    string comment = mealRow.Comment.Trim();
                                    if (comment != "")
                                    {
                                        toolTip = toolTip + " (" + comment + ")";
                                    }
                                }
                                if (toolTip != "")
                                {
                                    row.Cells["Product"].ToolTipText = toolTip;
                                }
                            }
                        }
                        else
                        {
                            row.DefaultCellStyle.BackColor = Color.White;
                        }
                    }
                }
            RefreshWeights();
            }
            catch
            {
            }
        }

        /// <summary>
        /// Unit weight is rounded for display, and the total is rounded from the unweighted
        /// product, so 352.6 g for 20 people shows 353 and 7052. The labels get a bold copy of the
        /// control's font, listeners are notified, and the error panel is hidden, so a successful
        /// refresh clears any earlier error.
        /// </summary>
        private void RefreshWeights()
        {
            try
            {
                double UnWeight = UnitWeight;
                lblUnitWeight.Text = Math.Round(UnWeight).ToString() + " гр.";
                lblTotalWeight.Text = Math.Round(UnWeight*PeopleCount).ToString() + " гр.";
                lblTotalWeightCaption.Font = new Font(this.Font, System.Drawing.FontStyle.Bold);
                lblTotalWeight.Font = lblTotalWeightCaption.Font;
                lblUnitWeightCaption.Font = lblTotalWeightCaption.Font;
                lblUnitWeight.Font = lblTotalWeightCaption.Font;
                if (OnRefreshWeights != null)
                {
                    OnRefreshWeights();
                }
                Day day=Root;
                if(day!=null)
                {
                    // The returned ration is not used.
                    day.GetRation(this.Tag.ToString());
                }
                errorPanel.Visible = false;
            }
            catch (Exception)
            {
            }
        }

        private void dataGridViewProducts_RowsRemoved(object sender, DataGridViewRowsRemovedEventArgs e)
        {
            // Keeps the totals in step when rows leave the grid.
            RefreshWeights();
        }

        /// <summary>
        /// A row that came from a menu is never removed alone. The user is asked whether to drop
        /// the menu; on Yes, the first tblRation row that links that menu to this day and meal is
        /// removed, and on No nothing changes. A plain row is removed by its ration key, and only
        /// if that ration row still holds the same product and menu id. Errors go to the error
        /// panel.
        /// </summary>
        private void Remove(DataGridViewRow dataRow)
        {
            try
            {
                // The Product combo cell holds the ProductId value through its DataPropertyName.
                int productId = (int)dataRow.Cells["Product"].Value;
                string productName=Catalog.GetProductRow(Data, productId).Product;
                int mealId = (int)dataRow.Cells["MealId"].Value;
                if (mealId != 0)
                {
                    string mealName = Zavpit.Meal.GetName(Data, mealId);
                    StringBuilder sb = new StringBuilder(100);
                    sb.AppendLine("Продукт '" + productName + "' входит в состав меню '" + 
                        mealName + "'.");
                    sb.AppendLine("Хотите исключить все продукты меню?");
                    frmMessage msg = new frmMessage(MessageBoxButtons.YesNo, sb.ToString());
                    if (msg.ShowDialog() == DialogResult.Yes)
                    {
                        foreach(DataSetZavpit.tblRationRow row in Data.tblRation.Rows)
                        {
                            if(row.MealId==mealId&&row.DayId==DayID&&row.Meal==Meal)
                            {
                                Data.tblRation.Rows.Remove(row);
                                break;
                            }
                        }
                    }
                    return;
                }

                int rationId = (int)dataRow.Cells["RationID"].Value;
                DataSetZavpit.tblRationRow rationRow = Data.tblRation.Rows.Find(rationId) as DataSetZavpit.tblRationRow;
                if (rationRow != null)
                {
                    if (rationRow.ProductId == productId && rationRow.MealId == mealId)
                    {
                        Data.tblRation.Rows.Remove(rationRow);
                    }
                }
            }
            catch (Exception ex)
            {
                errorPanel.PrintError(ex);
            }
        }

        private void lblError_Click(object sender, EventArgs e)
        {
            ((Label)sender).Visible = false;
        }

        private void dataGridViewProducts_UserDeletingRow(object sender, DataGridViewRowCancelEventArgs e)
        {
            // All selected rows are removed, not only the one in the event arguments, which are
            // never read, so the context menu can call this with null.
            foreach (DataGridViewRow row in dataGridViewProducts.SelectedRows)
            {
                Remove(row);
            }
        }

        private void dataGridViewProducts_UserDeletedRow(object sender, DataGridViewRowEventArgs e)
        {
            // Rebuilds the list from tblRation after the grid drops the row.
            RefreshData();
        }

        private void tblProductsBindingSource_DataError(object sender, BindingManagerDataErrorEventArgs e)
        {
            // Shared by all five binding sources, so any binding error shows in the error panel.
            errorPanel.PrintError(e.Exception);
        }

        private void DeleteToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Reuses the delete handler with no event arguments, then rebuilds because no grid row
            // was deleted to trigger UserDeletedRow.
            dataGridViewProducts_UserDeletingRow(this, null);
            RefreshData();
        }
    }
}
