namespace Zavpit
{
	partial class frmEditorMeals
	{
		private System.ComponentModel.IContainer components = null;

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
			System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmEditorMeals));
			this.BindingSource = new System.Windows.Forms.BindingSource(this.components);
			this.splitContainer1 = new System.Windows.Forms.SplitContainer();
			this.splitContainer2 = new System.Windows.Forms.SplitContainer();
			this.groupBoxMenu = new System.Windows.Forms.GroupBox();
			this.dataGridViewMeals = new System.Windows.Forms.DataGridView();
			this.Id = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.NameMeals = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Comment = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Color = new System.Windows.Forms.DataGridViewImageColumn();
			this.contextMenuStripMeals = new System.Windows.Forms.ContextMenuStrip(this.components);
			this.DeleteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.groupBoxCatalog = new System.Windows.Forms.GroupBox();
			this.Catalog = new Zavpit.ctlCatalog();
			this.splitContent = new System.Windows.Forms.SplitContainer();
			this.groupBoxContent = new System.Windows.Forms.GroupBox();
			this.dataGridViewProducts = new System.Windows.Forms.DataGridView();
			this.idDataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.mealIdDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.productIdDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Product = new System.Windows.Forms.DataGridViewComboBoxColumn();
			this.tblCatalogBindingSource = new System.Windows.Forms.BindingSource(this.components);
			this.tblMealContentBindingSource = new System.Windows.Forms.BindingSource(this.components);
			this.lblTotalWeight = new System.Windows.Forms.Label();
			this.labelTotalWeight = new System.Windows.Forms.Label();
			this.errorPanel = new Zavpit.ErrorPanel();
			this.tblUnitBindingSource = new System.Windows.Forms.BindingSource(this.components);
			this.colorDialogMeal = new System.Windows.Forms.ColorDialog();
			((System.ComponentModel.ISupportInitialize)(this.bindingSourceData)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.bindingSourceReports)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxIcon)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.BindingSource)).BeginInit();
			this.splitContainer1.Panel1.SuspendLayout();
			this.splitContainer1.Panel2.SuspendLayout();
			this.splitContainer1.SuspendLayout();
			this.splitContainer2.Panel1.SuspendLayout();
			this.splitContainer2.Panel2.SuspendLayout();
			this.splitContainer2.SuspendLayout();
			this.groupBoxMenu.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.dataGridViewMeals)).BeginInit();
			this.contextMenuStripMeals.SuspendLayout();
			this.groupBoxCatalog.SuspendLayout();
			this.splitContent.Panel1.SuspendLayout();
			this.splitContent.Panel2.SuspendLayout();
			this.splitContent.SuspendLayout();
			this.groupBoxContent.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.dataGridViewProducts)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.tblCatalogBindingSource)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.tblMealContentBindingSource)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.tblUnitBindingSource)).BeginInit();
			this.SuspendLayout();
			// 
			// pictureBoxIcon
			// 
			this.pictureBoxIcon.Font = new System.Drawing.Font("Comic Sans MS", 9.75F);
			this.pictureBoxIcon.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(97)))), ((int)(((byte)(67)))), ((int)(((byte)(10)))));
			this.pictureBoxIcon.Location = new System.Drawing.Point(841, 1);
			this.pictureBoxIcon.Margin = new System.Windows.Forms.Padding(5, 6, 5, 6);
			this.pictureBoxIcon.MaximumSize = new System.Drawing.Size(28, 27);
			this.pictureBoxIcon.MinimumSize = new System.Drawing.Size(28, 27);
			this.pictureBoxIcon.Size = new System.Drawing.Size(28, 27);
			// 
			// BindingSource
			// 
			this.BindingSource.DataMember = "tblMeals";
			this.BindingSource.DataSource = typeof(dbZavpit.DataSetZavpit);
			// 
			// splitContainer1
			// 
			this.splitContainer1.BackColor = System.Drawing.Color.Transparent;
			this.splitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.splitContainer1.Location = new System.Drawing.Point(0, 0);
			this.splitContainer1.Margin = new System.Windows.Forms.Padding(4);
			this.splitContainer1.Name = "splitContainer1";
			// 
			// splitContainer1.Panel1
			// 
			this.splitContainer1.Panel1.Controls.Add(this.splitContainer2);
			// 
			// splitContainer1.Panel2
			// 
			this.splitContainer1.Panel2.Controls.Add(this.splitContent);
			this.splitContainer1.Size = new System.Drawing.Size(877, 534);
			this.splitContainer1.SplitterDistance = 533;
			this.splitContainer1.SplitterWidth = 5;
			this.splitContainer1.TabIndex = 0;
			// 
			// splitContainer2
			// 
			this.splitContainer2.Dock = System.Windows.Forms.DockStyle.Fill;
			this.splitContainer2.Location = new System.Drawing.Point(0, 0);
			this.splitContainer2.Margin = new System.Windows.Forms.Padding(4, 2, 4, 2);
			this.splitContainer2.Name = "splitContainer2";
			this.splitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal;
			// 
			// splitContainer2.Panel1
			// 
			this.splitContainer2.Panel1.Controls.Add(this.groupBoxMenu);
			// 
			// splitContainer2.Panel2
			// 
			this.splitContainer2.Panel2.Controls.Add(this.groupBoxCatalog);
			this.splitContainer2.Size = new System.Drawing.Size(529, 530);
			this.splitContainer2.SplitterDistance = 175;
			this.splitContainer2.SplitterWidth = 2;
			this.splitContainer2.TabIndex = 0;
			// 
			// groupBoxMenu
			// 
			this.groupBoxMenu.BackColor = System.Drawing.Color.Transparent;
			this.groupBoxMenu.Controls.Add(this.dataGridViewMeals);
			this.groupBoxMenu.Dock = System.Windows.Forms.DockStyle.Fill;
			this.groupBoxMenu.Font = new System.Drawing.Font("Comic Sans MS", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
			this.groupBoxMenu.Location = new System.Drawing.Point(0, 0);
			this.groupBoxMenu.Margin = new System.Windows.Forms.Padding(4, 2, 4, 2);
			this.groupBoxMenu.Name = "groupBoxMenu";
			this.groupBoxMenu.Padding = new System.Windows.Forms.Padding(4, 2, 4, 2);
			this.groupBoxMenu.Size = new System.Drawing.Size(529, 175);
			this.groupBoxMenu.TabIndex = 0;
			this.groupBoxMenu.TabStop = false;
			this.groupBoxMenu.Tag = "texture_second";
			this.groupBoxMenu.Text = "Меню";
			// 
			// dataGridViewMeals
			// 
			this.dataGridViewMeals.AutoGenerateColumns = false;
			this.dataGridViewMeals.BackgroundColor = System.Drawing.SystemColors.Control;
			this.dataGridViewMeals.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.dataGridViewMeals.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.Id,
            this.NameMeals,
            this.Comment,
            this.Color});
			this.dataGridViewMeals.ContextMenuStrip = this.contextMenuStripMeals;
			this.dataGridViewMeals.DataSource = this.BindingSource;
			this.dataGridViewMeals.Dock = System.Windows.Forms.DockStyle.Fill;
			this.dataGridViewMeals.Location = new System.Drawing.Point(4, 21);
			this.dataGridViewMeals.Margin = new System.Windows.Forms.Padding(4, 2, 4, 2);
			this.dataGridViewMeals.Name = "dataGridViewMeals";
			dataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F);
			this.dataGridViewMeals.RowsDefaultCellStyle = dataGridViewCellStyle1;
			this.dataGridViewMeals.RowTemplate.DefaultCellStyle.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F);
			this.dataGridViewMeals.Size = new System.Drawing.Size(521, 152);
			this.dataGridViewMeals.TabIndex = 4;
			this.dataGridViewMeals.UserDeletingRow += new System.Windows.Forms.DataGridViewRowCancelEventHandler(this.dataGridViewMeals_UserDeletingRow);
			this.dataGridViewMeals.RowValidating += new System.Windows.Forms.DataGridViewCellCancelEventHandler(this.dataGridViewMeals_RowValidating);
			this.dataGridViewMeals.DoubleClick += new System.EventHandler(this.dataGridViewMeals_DoubleClick);
			this.dataGridViewMeals.RowValidated += new System.Windows.Forms.DataGridViewCellEventHandler(this.dataGridViewMeals_RowValidated);
			this.dataGridViewMeals.DataError += new System.Windows.Forms.DataGridViewDataErrorEventHandler(this.dataGridViewMeals_DataError);
			this.dataGridViewMeals.DataBindingComplete += new System.Windows.Forms.DataGridViewBindingCompleteEventHandler(this.dataGridViewMeals_DataBindingComplete);
			this.dataGridViewMeals.Resize += new System.EventHandler(this.dataGridViewMeals_Resize);
			this.dataGridViewMeals.SelectionChanged += new System.EventHandler(this.dataGridViewMeals_Click);
			this.dataGridViewMeals.Click += new System.EventHandler(this.dataGridViewMeals_Click);
			// 
			// Id
			// 
			this.Id.DataPropertyName = "Id";
			this.Id.HeaderText = "Id";
			this.Id.MinimumWidth = 2;
			this.Id.Name = "Id";
			this.Id.ReadOnly = true;
			this.Id.Visible = false;
			this.Id.Width = 2;
			// 
			// NameMeals
			// 
			this.NameMeals.DataPropertyName = "Name";
			this.NameMeals.HeaderText = "Название";
			this.NameMeals.Name = "NameMeals";
			this.NameMeals.Width = 150;
			// 
			// Comment
			// 
			this.Comment.DataPropertyName = "Comment";
			this.Comment.HeaderText = "Комментарий";
			this.Comment.Name = "Comment";
			// 
			// Color
			// 
			this.Color.DataPropertyName = "Color";
			dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter;
			this.Color.DefaultCellStyle = dataGridViewCellStyle2;
			this.Color.HeaderText = "Цвет";
			this.Color.ImageLayout = System.Windows.Forms.DataGridViewImageCellLayout.Zoom;
			this.Color.MinimumWidth = 2;
			this.Color.Name = "Color";
			this.Color.Resizable = System.Windows.Forms.DataGridViewTriState.True;
			this.Color.ToolTipText = "Цвет меню";
			this.Color.Visible = false;
			this.Color.Width = 2;
			// 
			// contextMenuStripMeals
			// 
			this.contextMenuStripMeals.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.DeleteToolStripMenuItem});
			this.contextMenuStripMeals.Name = "contextMenuStripMeals";
			this.contextMenuStripMeals.Size = new System.Drawing.Size(119, 26);
			// 
			// DeleteToolStripMenuItem
			// 
			this.DeleteToolStripMenuItem.Image = global::Zavpit.Properties.Resources.delete;
			this.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem";
			this.DeleteToolStripMenuItem.Size = new System.Drawing.Size(118, 22);
			this.DeleteToolStripMenuItem.Text = "&Удалить";
			this.DeleteToolStripMenuItem.Click += new System.EventHandler(this.DeleteToolStripMenuItem_Click);
			// 
			// groupBoxCatalog
			// 
			this.groupBoxCatalog.BackColor = System.Drawing.Color.Transparent;
			this.groupBoxCatalog.Controls.Add(this.Catalog);
			this.groupBoxCatalog.Dock = System.Windows.Forms.DockStyle.Fill;
			this.groupBoxCatalog.Font = new System.Drawing.Font("Comic Sans MS", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
			this.groupBoxCatalog.Location = new System.Drawing.Point(0, 0);
			this.groupBoxCatalog.Margin = new System.Windows.Forms.Padding(4, 2, 4, 2);
			this.groupBoxCatalog.Name = "groupBoxCatalog";
			this.groupBoxCatalog.Padding = new System.Windows.Forms.Padding(4, 2, 4, 2);
			this.groupBoxCatalog.Size = new System.Drawing.Size(529, 353);
			this.groupBoxCatalog.TabIndex = 0;
			this.groupBoxCatalog.TabStop = false;
			this.groupBoxCatalog.Text = "Каталог";
			// 
			// Catalog
			// 
			this.Catalog.BackColor = System.Drawing.Color.Transparent;
			this.Catalog.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.Catalog.DataSource = typeof(dbZavpit.DataSetZavpit);
			this.Catalog.Dock = System.Windows.Forms.DockStyle.Fill;
			this.Catalog.Font = new System.Drawing.Font("Comic Sans MS", 9.75F);
			this.Catalog.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(97)))), ((int)(((byte)(67)))), ((int)(((byte)(10)))));
			this.Catalog.Location = new System.Drawing.Point(4, 21);
			this.Catalog.Margin = new System.Windows.Forms.Padding(4, 2, 4, 2);
			this.Catalog.Name = "Catalog";
			this.Catalog.Size = new System.Drawing.Size(521, 330);
			this.Catalog.TabIndex = 3;
			this.Catalog.Tag = "teture_main";
			// 
			// splitContent
			// 
			this.splitContent.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.splitContent.Dock = System.Windows.Forms.DockStyle.Fill;
			this.splitContent.IsSplitterFixed = true;
			this.splitContent.Location = new System.Drawing.Point(0, 0);
			this.splitContent.Margin = new System.Windows.Forms.Padding(4, 2, 4, 2);
			this.splitContent.Name = "splitContent";
			this.splitContent.Orientation = System.Windows.Forms.Orientation.Horizontal;
			// 
			// splitContent.Panel1
			// 
			this.splitContent.Panel1.Controls.Add(this.groupBoxContent);
			// 
			// splitContent.Panel2
			// 
			this.splitContent.Panel2.Controls.Add(this.lblTotalWeight);
			this.splitContent.Panel2.Controls.Add(this.labelTotalWeight);
			this.splitContent.Panel2.Controls.Add(this.errorPanel);
			this.splitContent.Panel2.Tag = "texture_second";
			this.splitContent.Panel2MinSize = 10;
			this.splitContent.Size = new System.Drawing.Size(339, 534);
			this.splitContent.SplitterDistance = 493;
			this.splitContent.SplitterWidth = 2;
			this.splitContent.TabIndex = 0;
			// 
			// groupBoxContent
			// 
			this.groupBoxContent.BackColor = System.Drawing.Color.Transparent;
			this.groupBoxContent.Controls.Add(this.dataGridViewProducts);
			this.groupBoxContent.Dock = System.Windows.Forms.DockStyle.Fill;
			this.groupBoxContent.Font = new System.Drawing.Font("Comic Sans MS", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
			this.groupBoxContent.Location = new System.Drawing.Point(0, 0);
			this.groupBoxContent.Margin = new System.Windows.Forms.Padding(4, 2, 4, 2);
			this.groupBoxContent.Name = "groupBoxContent";
			this.groupBoxContent.Padding = new System.Windows.Forms.Padding(4, 2, 4, 2);
			this.groupBoxContent.Size = new System.Drawing.Size(335, 489);
			this.groupBoxContent.TabIndex = 1;
			this.groupBoxContent.TabStop = false;
			this.groupBoxContent.Text = "Состав";
			// 
			// dataGridViewProducts
			// 
			this.dataGridViewProducts.AllowDrop = true;
			this.dataGridViewProducts.AllowUserToAddRows = false;
			this.dataGridViewProducts.AllowUserToOrderColumns = true;
			this.dataGridViewProducts.AutoGenerateColumns = false;
			this.dataGridViewProducts.BackgroundColor = System.Drawing.SystemColors.Control;
			this.dataGridViewProducts.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.dataGridViewProducts.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.idDataGridViewTextBoxColumn1,
            this.mealIdDataGridViewTextBoxColumn,
            this.productIdDataGridViewTextBoxColumn,
            this.Product});
			this.dataGridViewProducts.DataSource = this.tblMealContentBindingSource;
			this.dataGridViewProducts.Dock = System.Windows.Forms.DockStyle.Fill;
			this.dataGridViewProducts.Location = new System.Drawing.Point(4, 21);
			this.dataGridViewProducts.Margin = new System.Windows.Forms.Padding(4, 2, 4, 2);
			this.dataGridViewProducts.Name = "dataGridViewProducts";
			this.dataGridViewProducts.ReadOnly = true;
			dataGridViewCellStyle3.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F);
			this.dataGridViewProducts.RowsDefaultCellStyle = dataGridViewCellStyle3;
			this.dataGridViewProducts.RowTemplate.DefaultCellStyle.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F);
			this.dataGridViewProducts.Size = new System.Drawing.Size(327, 466);
			this.dataGridViewProducts.TabIndex = 1;
			this.dataGridViewProducts.UserDeletedRow += new System.Windows.Forms.DataGridViewRowEventHandler(this.dataGridViewProducts_UserDeletedRow);
			this.dataGridViewProducts.DragEnter += new System.Windows.Forms.DragEventHandler(this.dataGridViewProducts_DragEnter);
			this.dataGridViewProducts.Resize += new System.EventHandler(this.dataGridViewProducts_Resize);
			this.dataGridViewProducts.DragDrop += new System.Windows.Forms.DragEventHandler(this.dataGridViewProducts_DragDrop);
			// 
			// idDataGridViewTextBoxColumn1
			// 
			this.idDataGridViewTextBoxColumn1.DataPropertyName = "Id";
			this.idDataGridViewTextBoxColumn1.HeaderText = "Id";
			this.idDataGridViewTextBoxColumn1.Name = "idDataGridViewTextBoxColumn1";
			this.idDataGridViewTextBoxColumn1.ReadOnly = true;
			this.idDataGridViewTextBoxColumn1.Visible = false;
			// 
			// mealIdDataGridViewTextBoxColumn
			// 
			this.mealIdDataGridViewTextBoxColumn.DataPropertyName = "MealId";
			this.mealIdDataGridViewTextBoxColumn.HeaderText = "MealId";
			this.mealIdDataGridViewTextBoxColumn.Name = "mealIdDataGridViewTextBoxColumn";
			this.mealIdDataGridViewTextBoxColumn.ReadOnly = true;
			this.mealIdDataGridViewTextBoxColumn.Visible = false;
			// 
			// productIdDataGridViewTextBoxColumn
			// 
			this.productIdDataGridViewTextBoxColumn.DataPropertyName = "ProductId";
			this.productIdDataGridViewTextBoxColumn.HeaderText = "ProductId";
			this.productIdDataGridViewTextBoxColumn.Name = "productIdDataGridViewTextBoxColumn";
			this.productIdDataGridViewTextBoxColumn.ReadOnly = true;
			this.productIdDataGridViewTextBoxColumn.Visible = false;
			// 
			// Product
			// 
			this.Product.DataPropertyName = "ProductId";
			this.Product.DataSource = this.tblCatalogBindingSource;
			this.Product.DisplayMember = "Product";
			this.Product.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.Nothing;
			this.Product.HeaderText = "Продукт";
			this.Product.Name = "Product";
			this.Product.ReadOnly = true;
			this.Product.ValueMember = "Id";
			// 
			// tblCatalogBindingSource
			// 
			this.tblCatalogBindingSource.DataMember = "tblCatalog";
			this.tblCatalogBindingSource.DataSource = typeof(dbZavpit.DataSetZavpit);
			// 
			// tblMealContentBindingSource
			// 
			this.tblMealContentBindingSource.DataMember = "tblMealContent";
			this.tblMealContentBindingSource.DataSource = typeof(dbZavpit.DataSetZavpit);
			this.tblMealContentBindingSource.Filter = "MealId = 0";
			// 
			// lblTotalWeight
			// 
			this.lblTotalWeight.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.lblTotalWeight.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
			this.lblTotalWeight.Location = new System.Drawing.Point(166, 14);
			this.lblTotalWeight.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
			this.lblTotalWeight.MinimumSize = new System.Drawing.Size(31, 3);
			this.lblTotalWeight.Name = "lblTotalWeight";
			this.lblTotalWeight.Size = new System.Drawing.Size(101, 19);
			this.lblTotalWeight.TabIndex = 3;
			this.lblTotalWeight.Text = "Общий вес: ";
			this.lblTotalWeight.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			// 
			// labelTotalWeight
			// 
			this.labelTotalWeight.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
			this.labelTotalWeight.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
			this.labelTotalWeight.Location = new System.Drawing.Point(273, 14);
			this.labelTotalWeight.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
			this.labelTotalWeight.MinimumSize = new System.Drawing.Size(21, 3);
			this.labelTotalWeight.Name = "labelTotalWeight";
			this.labelTotalWeight.Size = new System.Drawing.Size(56, 21);
			this.labelTotalWeight.TabIndex = 4;
			this.labelTotalWeight.Text = "0 гр.";
			this.labelTotalWeight.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// errorPanel
			// 
			this.errorPanel.AutoSize = true;
			this.errorPanel.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange;
			this.errorPanel.BackColor = System.Drawing.Color.Transparent;
			this.errorPanel.Dock = System.Windows.Forms.DockStyle.Fill;
			this.errorPanel.Location = new System.Drawing.Point(0, 0);
			this.errorPanel.Margin = new System.Windows.Forms.Padding(4, 2, 4, 2);
			this.errorPanel.Name = "errorPanel";
			this.errorPanel.Size = new System.Drawing.Size(335, 35);
			this.errorPanel.TabIndex = 6;
			this.errorPanel.Tag = "";
			this.errorPanel.Visible = false;
			// 
			// tblUnitBindingSource
			// 
			this.tblUnitBindingSource.DataMember = "tblUnit";
			this.tblUnitBindingSource.DataSource = typeof(dbZavpit.DataSetZavpit);
			// 
			// colorDialogMeal
			// 
			this.colorDialogMeal.AnyColor = true;
			this.colorDialogMeal.Color = System.Drawing.Color.White;
			this.colorDialogMeal.FullOpen = true;
			// 
			// frmEditorMeals
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 18F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("$this.BackgroundImage")));
			this.ClientSize = new System.Drawing.Size(877, 534);
			this.Controls.Add(this.splitContainer1);
			this.Font = new System.Drawing.Font("Comic Sans MS", 9.75F);
			this.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(32)))), ((int)(((byte)(48)))), ((int)(((byte)(40)))));
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Margin = new System.Windows.Forms.Padding(5, 6, 5, 6);
			this.Name = "frmEditorMeals";
			this.Text = "frmEditorMeals";
			this.Load += new System.EventHandler(this.frmEditorMeals_Load);
			this.Controls.SetChildIndex(this.splitContainer1, 0);
			this.Controls.SetChildIndex(this.pictureBoxIcon, 0);
			((System.ComponentModel.ISupportInitialize)(this.bindingSourceData)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.bindingSourceReports)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxIcon)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.BindingSource)).EndInit();
			this.splitContainer1.Panel1.ResumeLayout(false);
			this.splitContainer1.Panel2.ResumeLayout(false);
			this.splitContainer1.ResumeLayout(false);
			this.splitContainer2.Panel1.ResumeLayout(false);
			this.splitContainer2.Panel2.ResumeLayout(false);
			this.splitContainer2.ResumeLayout(false);
			this.groupBoxMenu.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.dataGridViewMeals)).EndInit();
			this.contextMenuStripMeals.ResumeLayout(false);
			this.groupBoxCatalog.ResumeLayout(false);
			this.splitContent.Panel1.ResumeLayout(false);
			this.splitContent.Panel2.ResumeLayout(false);
			this.splitContent.Panel2.PerformLayout();
			this.splitContent.ResumeLayout(false);
			this.groupBoxContent.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.dataGridViewProducts)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.tblCatalogBindingSource)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.tblMealContentBindingSource)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.tblUnitBindingSource)).EndInit();
			this.ResumeLayout(false);

		}

		#endregion

		private System.Windows.Forms.BindingSource BindingSource;
		private System.Windows.Forms.SplitContainer splitContainer1;
		private System.Windows.Forms.BindingSource tblMealContentBindingSource;
		private System.Windows.Forms.BindingSource tblCatalogBindingSource;
		private System.Windows.Forms.SplitContainer splitContainer2;
		private System.Windows.Forms.BindingSource tblUnitBindingSource;
		private System.Windows.Forms.SplitContainer splitContent;
		private System.Windows.Forms.GroupBox groupBoxContent;
		private System.Windows.Forms.DataGridView dataGridViewProducts;
		private System.Windows.Forms.DataGridViewTextBoxColumn idDataGridViewTextBoxColumn1;
		private System.Windows.Forms.DataGridViewTextBoxColumn mealIdDataGridViewTextBoxColumn;
		private System.Windows.Forms.DataGridViewTextBoxColumn productIdDataGridViewTextBoxColumn;
		private System.Windows.Forms.DataGridViewComboBoxColumn Product;
		private System.Windows.Forms.GroupBox groupBoxMenu;
		private System.Windows.Forms.DataGridView dataGridViewMeals;
		private System.Windows.Forms.GroupBox groupBoxCatalog;
		private ctlCatalog Catalog;
		private System.Windows.Forms.Label labelTotalWeight;
		private System.Windows.Forms.Label lblTotalWeight;
		private System.Windows.Forms.ColorDialog colorDialogMeal;
		private System.Windows.Forms.DataGridViewTextBoxColumn Id;
		private System.Windows.Forms.DataGridViewTextBoxColumn NameMeals;
		private System.Windows.Forms.DataGridViewTextBoxColumn Comment;
		private System.Windows.Forms.DataGridViewImageColumn Color;
		private ErrorPanel errorPanel;
		private System.Windows.Forms.ContextMenuStrip contextMenuStripMeals;
		private System.Windows.Forms.ToolStripMenuItem DeleteToolStripMenuItem;
	}
}
