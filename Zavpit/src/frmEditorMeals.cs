/*
 * Edits meals. The upper-left grid lists meals from tblMeals, and the right grid shows the
 * tblMealContent rows filtered to the selected meal. Selecting a meal re-filters the content,
 * tints the content grid with the meal's stored colour and refreshes the total weight label.
 * Catalog rows, products, meals or rations dropped onto the content grid add content rows for the
 * selected meal. Deleting a meal, by the grid itself or by the context menu, goes through one
 * handler that asks for confirmation when a ration uses the meal.
 */
using System;
using System.Data;
using System.Windows.Forms;
using dbZavpit;

namespace Zavpit
{
	public partial class frmEditorMeals : frmEditor
	{

		public frmEditorMeals()
		{
			InitializeComponent();
			Global.ResizeColumns(dataGridViewMeals, "Comment");

			((DataGridViewComboBoxColumn)Catalog.dataGridViewCatalog.Columns["Unit"]).DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing;
			// The products grid takes the shared context menu from Global, which replaces any menu
			// set in the designer.
			dataGridViewProducts.ContextMenuStrip = Global.ContextDataGridViewMenu;
		}

		protected override dbZavpit.DataSetZavpit Data
		{
			get
			{
				return Root.Data;
			}
			set
			{
				// The member goes in before the data set: Mono binds a data set alone to its view
				// manager, and its grid fails on the switch to an empty table.
				BindingSource.DataSource = null;
				BindingSource.DataMember = value.tblMeals.ToString();
				BindingSource.DataSource = value;

				// The other sources get their data set before their member, the reverse of the
				// order used for the meals source above.
				tblMealContentBindingSource.DataSource = value;
				tblMealContentBindingSource.DataMember = value.tblMealContent.ToString();

				tblCatalogBindingSource.DataSource = value;
				tblCatalogBindingSource.DataMember = value.tblCatalog.ToString();

				tblUnitBindingSource.DataSource = value;
				tblUnitBindingSource.DataMember = value.tblUnit.ToString();
				// The catalog control is rebound to the same data set, so both panes read the same
				// tables.
				Catalog.DataSource = value;
			}
		}

		/// <summary>
		/// Stores a colour picked for the first selected meal as three bytes, R, G and B, and drops
		/// alpha. Any exception, such as a failed cast or lookup, is swallowed.
		/// </summary>
		private void dataGridViewMeals_DoubleClick(object sender, EventArgs e)
		{
			try
			{
				DataGridViewRow[] rows = Global.GetSelectedRows(dataGridViewMeals);
				if (rows.Length > 0)
				{
					DataGridViewRow row = rows[0];
					object val = row.Cells["Id"].Value;
					if (val != null)
					{
                        // The dialog opens only for a row with a non-null Id, which leaves out a
                        // new row that has not been saved.
                        if (colorDialogMeal.ShowDialog() == DialogResult.OK)
						{
							int id = (int)val;
							var rec = Meal.GetMealRow(Data, id);
							if (rec != null)
							{
                                rec.Color = new byte[]{colorDialogMeal.Color.R,colorDialogMeal.Color.G,colorDialogMeal.Color.B};
                                // The content grid is tinted at once, without waiting for the next
                                // selection change.
                                dataGridViewProducts.DefaultCellStyle.BackColor = colorDialogMeal.Color;
							}
						}
					}
				}
			}
            catch (Exception) { }
		}

        /// <summary>
        /// Wired to both Click and SelectionChanged, and also called after data binding completes.
        /// For a selected meal with Id 7 the filter becomes "MealId = 7".
        /// </summary>
        private void dataGridViewMeals_Click(object sender, EventArgs e)
		{
            DataGridViewRow[] rows = Global.GetSelectedRows(dataGridViewMeals);
            if (rows != null && rows.Length > 0)
            {
                try
                {
                    DataGridViewRow row = rows[0];
                    object val = row.Cells["Id"].Value;
                    if (val != null)
                    {
                        int mealId = (int)val;
                        System.Drawing.Color color = Meal.GetColor(Data, mealId);
                        dataGridViewProducts.DefaultCellStyle.BackColor = color;
                    }
                    // A new row has no Id yet and shows the content of no meal.
                    tblMealContentBindingSource.Filter = "MealId = " + (val ?? 0);
                }
                catch (Exception) { }

            }
            // Runs even with no selection, so the error panel is hidden on every click or
            // selection change.
            TotalWeightRefresh();
        }

        private void dataGridViewMeals_Resize(object sender, EventArgs e)
		{
			Global.ResizeColumns(dataGridViewMeals, "Comment");
		}

		/// <summary>
		/// Looks up the meal by its displayed name through Root.Find and shows its Weight followed
		/// by " гр". If the name is null, not found or not a Meal, the exception is swallowed and
		/// the label keeps its previous text.
		/// </summary>
		private void TotalWeightRefresh()
		{
            DataGridViewRow[] rows = Global.GetSelectedRows(dataGridViewMeals);
            if (rows != null && rows.Length > 0)
            {
                try
                {
                    DataGridViewRow row = rows[0];
                    var meal = (Meal)Root.Find(row.Cells["NameMeals"].Value.ToString());
                    labelTotalWeight.Text = meal.Weight.ToString() + " гр";
                }
                catch (Exception) { }
            }
            // Hiding the panel here also clears an error left by an earlier drop.
            errorPanel.Visible = false;
		}

        private void dataGridViewProducts_Resize(object sender, EventArgs e)
        {
            Global.ResizeColumns(dataGridViewProducts, "Product");
        }

        private void dataGridViewProducts_DragEnter(object sender, DragEventArgs e)
        {
            // Any payload is accepted as Link; the drop handler decides what it can use.
            e.Effect = DragDropEffects.Link;
        }

        /// <summary>
        /// Checks four payload kinds and adds content rows for each one present. An exception ends
        /// the rest of the drop and goes to the error panel, but rows added before it stay.
        /// </summary>
        private void dataGridViewProducts_DragDrop(object sender, DragEventArgs e)
        {
            try
            {
                var ration = (Ration)e.Data.GetData(typeof(Ration));
                var product = (Product)e.Data.GetData(typeof(Product));
                var meal = (Meal)e.Data.GetData(typeof(Meal));
                var rows = (DataGridViewRow[])e.Data.GetData(typeof(DataGridViewRow[]));

                // Every row added by this drop goes to the meal selected at drop time.
                int currentMealId = Global.GetSelectID(dataGridViewMeals);

                if (rows != null)
                {
                    int _id;
                    foreach (DataGridViewRow row in rows)
                    {
                        _id = (int)row.Cells["Id"].Value;
                            // Each dropped row's Id is taken as a product Id. The values follow
                            // the content grid's column layout of Id, MealId and ProductId, with
                            // Id left null.
                            Data.tblMealContent.Rows.Add(new object[] { null, currentMealId, _id});
                    }
                }
                if (product != null)
                {
                    // The product is looked up by name in its own data set, not in this form's
                    // Data.
                    int productID = Zavpit.Catalog.GetProductRow(product.Data, product.Name).Id;
                    Data.tblMealContent.Rows.Add(new object[] { null, currentMealId, productID });
                }
                if (meal != null)
                {
                    int productID;
                    foreach (Node node in meal.Children)
                    {
                        if (node.GetType() == typeof(Product))
                        {
                            productID = Zavpit.Catalog.GetProductRow(Data, node.Name).Id;
                            // Only in the meal branch is a duplicate (ConstraintException) skipped
                            // row by row. In the other branches it reaches the outer catch and
                            // ends the drop.
                            try
                            {
                                Data.tblMealContent.Rows.Add(new object[] { null, currentMealId, productID });
                            }
                            catch (System.Data.ConstraintException) { }
                        }
                    }
                }
                if (ration != null)
                {
                    var rations = ration.GetRows();
                    foreach (DataSetZavpit.tblRationRow rationRow in rations)
                    {
                        // A ration row gives a product, or else a meal that is expanded into its
                        // products. A row with both Ids at 0 adds nothing.
                        if (rationRow.ProductId != 0)
                        {
                            Data.tblMealContent.Rows.Add(new object[] { null, currentMealId, rationRow.ProductId});
                        }
                        else if(rationRow.MealId != 0)
                        {
                            DataSetZavpit.tblCatalogRow[] products = Meal.GetProductListRows(Data, rationRow.MealId);
                            foreach (DataSetZavpit.tblCatalogRow pr in products)
                            {
                                Data.tblMealContent.Rows.Add(new object[] { null, currentMealId, pr.Id });
                            }
                        }
                    }
                }
                TotalWeightRefresh();
            }
            catch (Exception ex)
            {
                errorPanel.PrintError(ex);
            }
        }

        private void dataGridViewProducts_UserDeletedRow(object sender, DataGridViewRowEventArgs e)
        {
            TotalWeightRefresh();
        }

        private void dataGridViewMeals_RowValidated(object sender, DataGridViewCellEventArgs e)
        {
        }

        /// <summary>
        /// Paints each meal row from its stored colour bytes, then reruns the selection handler so
        /// the filter and weight follow the new binding. A colour array with fewer than three bytes
        /// throws, which stops the painting of later rows and skips that call.
        /// </summary>
        private void dataGridViewMeals_DataBindingComplete(object sender, DataGridViewBindingCompleteEventArgs e)
        {
            try
            {
                foreach (DataGridViewRow row in dataGridViewMeals.Rows)
                {
                    object val = row.Cells["Id"].Value;
                    dbZavpit.DataSetZavpit.tblMealsRow rw = null;
                    if (val != null)
                    {
                        int id = (int)val;
                        rw = Meal.GetMealRow(Data, id);
                    }
                    if (rw != null)
                    {
                        byte[] color = rw.Color;
                        row.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(color[0], color[1], color[2]);
                    }
                }
                dataGridViewMeals_Click(sender, new EventArgs());
            }
            catch (Exception) { }
        }

        private void frmEditorMeals_Load(object sender, EventArgs e)
        {
            Global.SetSize(this);
            Global.SetTotalStyle(this);
        }

        private void dataGridViewMeals_DataError(object sender, DataGridViewDataErrorEventArgs e)
        {
            Catalog.PrintError(e.Exception);
        }

        private void dataGridViewMeals_RowValidating(object sender, DataGridViewCellCancelEventArgs e)
        {
            // A bound cell holds DBNull rather than null for an empty column, so a new row whose
            // Color is DBNull gets fresh bytes from Global. A null value is left as it is.
            object color = dataGridViewMeals["Color", e.RowIndex].Value;
            if (color == null)
            {
                return;
            }

            if (color.GetType() != typeof(byte[]))
            {
                byte[] clr = Global.NewColorBytes();
                dataGridViewMeals["Color", e.RowIndex].Value = clr;
            }
        }

        /// <summary>
        /// Asks for confirmation only when a ration refers to the meal's Id, and answering No
        /// cancels the deletion. Rows with no Id, and any row when Root or its data is missing, are
        /// deleted without asking.
        /// </summary>
        private void dataGridViewMeals_UserDeletingRow(object sender, DataGridViewRowCancelEventArgs e)
        {
            if (Root == null || Root.Data == null) return;
            object mealId = e.Row.Cells["Id"].Value;
            // Column 1 is NameMeals in the designer's column order.
            object name = e.Row.Cells[1].Value;
            if (mealId == null)
            {
                return;
            }
            int id = (int)mealId;
            if (Ration.Exist(Root.Data, id))
            {
                var dlg = new frmMessage(MessageBoxButtons.YesNo, "\"" + name + "\" включено в текущий проект раскладки. Удаление меню вызовет его удаление из раскладки!\n Подтвердите удаление меню из раскладки.");
                dlg.Width += 50;

                if (dlg.ShowDialog() == DialogResult.No)
                {
                    e.Cancel = true;
                }
                dlg.Dispose();
            }
        }

        /// <summary>
        /// Runs the same confirmation for each selected row separately, so a No keeps only that row
        /// and the others are still deleted.
        /// </summary>
        private void DeleteToolStripMenuItem_Click(object sender, EventArgs e)
        {
            var rows = Global.GetSelectedRows(dataGridViewMeals);
            if (rows == null) return;
            foreach (var row in rows)
            {
                var args = new DataGridViewRowCancelEventArgs(row);

                dataGridViewMeals_UserDeletingRow(dataGridViewMeals, args);
                if (!args.Cancel)
                {
                    // The row is deleted from the data it shows (Mono's grid would drop only its own row).
                    ((DataRowView)row.DataBoundItem).Delete();
                }
            }
        }
	}
}
