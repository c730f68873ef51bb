using System;
using System.Data;
using dbZavpit;

namespace Zavpit
{
    /// <summary>
    /// The rows that a meal's product list shows: a product, its ration row and the dish it came
    /// from (0 for a product added on its own).
    /// </summary>
    public class DataSetProducts : DataSet
    {
        public tblProductsDataTable tblProducts { get; private set; }

        public DataSetProducts()
        {
            DataSetName = "DataSetProducts";
            Tables.Add(tblProducts = new tblProductsDataTable());
        }

        public class tblProductsDataTable : TypedTable<DataRow>
        {
            public tblProductsDataTable() : base("tblProducts", null)
            {
                AddColumn("ProductId", typeof(int));
                AddColumn("RationId", typeof(int));
                AddColumn("MealId", typeof(int), 0);
            }

            public void AddtblProductsRow(int ProductId, int RationId, int MealId)
            {
                Rows.Add(ProductId, RationId, MealId);
            }
        }
    }
}
