/*
 * Ties the node tree to the plan's tables. Property is the root: it holds the DataSetZavpit and a
 * report set, and every node reaches both through GetRoot. Its constructor fills the tree and then
 * subscribes to row changes, deletions and clears in every table, so any edit rebuilds the tree
 * below the root. Catalog, Meal and Product nodes hold only ids and read names, norms and weights
 * from the tables; Meal sums the weights of a dish's products.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using dbZavpit;
using dbZavpitReports;

namespace Zavpit
{
    /// <summary>
    /// The root of the tree: a plan. Its tree follows every change of the plan's tables.
    /// </summary>
    public class Property : Node
    {
        internal readonly DataSetZavpit data;
        internal readonly DataSetZavpitReports report = new DataSetZavpitReports();
        /// <summary>
        /// Set while Fill runs, so a table event raised during a refill does not start a nested
        /// one.
        /// </summary>
        bool filling;
        Node menu;

        public Property(DataSetZavpit data) : base(null, "Property", "", "Раскладка")
        {
            this.data = data;
            // Row reads tblProperty[0], so one row must exist. It is added before the handlers are
            // hooked, so adding it triggers no refill.
            if (data.tblProperty.Count == 0) data.tblProperty.Rows.Add("", 1, DateTime.Today);
            Fill();
            foreach (DataTable table in data.Tables)
            {
                // Every row change in any table refills the whole tree.
                table.RowChanged += (s, e) => Fill();
                table.RowDeleted += (s, e) => Fill();
                table.TableCleared += (s, e) => Fill();
            }
        }

        DataSetZavpit.tblPropertyRow Row { get { return data.tblProperty[0]; } }

        [ReadOnly(false)]
        public override string Name { get { return Row.Name; } set { Row.Name = value; } }

        /// <summary>The number of people.</summary>
        public int MemberNum { get { return Row.MemberNum; } set { Row.MemberNum = value; } }

        public DateTime DateStart { get { return Row.DateStart; } set { Row.DateStart = value; } }

        /// <summary>The number of days: setting it adds or removes days at the end.</summary>
        public int Count
        {
            get { return data.tblDays.Count(); }
            // Passing null for Id lets its auto-numbering supply the key. Removal takes the last
            // live row, and a negative value removes every day; each removal also drops that day's
            // rations through the tblDays handler.
            set
            {
                while (Count < value) data.tblDays.Rows.Add(null, "");
                while (Count > Math.Max(value, 0)) data.tblDays.Rows.Remove(data.tblDays.Last());
            }
        }

        /// <summary>
        /// Example: a 7-day plan ends 6 days after DateStart; with no days, DateEnd is the day
        /// before DateStart.
        /// </summary>
        public DateTime DateEnd { get { return DateStart.AddDays(Count - 1); } }

        public override void Fill()
        {
            if (filling) return;
            filling = true;
            try
            {
                // The nodes under the root stay, so that a window showing one of them follows too.
                if (menu == null)
                {
                    // menu is a plain Node, whose Fill only refills the children it already has.
                    // Its dishes are therefore rebuilt here, before the loop below refills them.
                    menu = new Node(this, "Menu", "Меню", "Меню");
                    Children = new List<Node> { new Catalog(this), menu, new Days(this), new Gangs(this), new List(this) };
                }
                menu.Children = data.tblMeals.Select(r => (Node)new Meal(menu, "M" + r.Id, r.Id)).ToList();
                foreach (Node child in Children) child.Fill();
            }
            finally { filling = false; }
        }
    }

    public class Catalog : Node
    {
        public Catalog(Node parent) : base(parent, "Catalog", "Каталог продуктов", "Каталог продуктов") { }

        public override void Fill()
        {
            // Keys use the catalogue id, so a product's node ID stays the same across refills.
            Children = Data.tblCatalog.Select(r => (Node)new Product(this, "P" + r.Id, r.Id)).ToList();
        }

        public static DataSetZavpit.tblCatalogRow GetProductRow(DataSet data, int id)
        {
            // The cast throws InvalidCastException when data is not a DataSetZavpit; the result is
            // null for an unknown id.
            return ((DataSetZavpit)data).tblCatalog.FindById(id);
        }

        public static DataSetZavpit.tblCatalogRow GetProductRow(DataSet data, string name)
        {
            // Returns the first product with exactly that name, or null.
            return ((DataSetZavpit)data).tblCatalog.FirstOrDefault(r => r.Product == name);
        }
    }

    /// <summary>
    /// A product of the catalogue, of a dish or of a meal; its norm and weight are per person.
    /// </summary>
    public class Product : Node
    {
        readonly int productId;

        /// <summary>
        /// The ?. leaves the name null when the product is not in the catalogue.
        /// </summary>
        public Product(Node parent, string key, int productId)
            : base(parent, key, Catalog.GetProductRow(parent.Data, productId)?.Product, "Продукт")
        {
            this.productId = productId;
        }

        /// <summary>
        /// Norma and Weight are read from the catalogue on each call, so edits show without a
        /// refill.
        /// </summary>
        public double Norma { get { return Catalog.GetProductRow(Data, productId).Norma; } }

        public double Weight { get { return Catalog.GetProductRow(Data, productId).Weight; } }
    }

    public static class Unit
    {
        public static DataSetZavpit.tblUnitRow GetRow(DataSetZavpit data, int id)
        {
            return data.tblUnit.FindById(id);
        }
    }

    /// <summary>
    /// A dish: its children are its products.
    /// </summary>
    public class Meal : Node
    {
        readonly int mealId;

        public Meal(Node parent, string key, int mealId) : base(parent, key, GetMealRow(parent.Data, mealId)?.Name, "Меню")
        {
            this.mealId = mealId;
        }

        /// <summary>The sum of its products' weights per person.</summary>
        public double Weight { get { return GetProductListRows(Data, mealId).Sum(r => r.Weight); } }

        public override void Fill()
        {
            // Keys use the catalogue id, which the unique pair in tblMealContent keeps unique
            // within a dish.
            Children = GetProductListRows(Data, mealId).Select(r => (Node)new Product(this, "P" + r.Id, r.Id)).ToList();
        }

        public static int GetID(DataSet data, string name)
        {
            var row = ((DataSetZavpit)data).tblMeals.FirstOrDefault(r => r.Name == name);
            // Returns 0 when no dish has that name, the same value a ration row uses for no dish.
            return row == null ? 0 : row.Id;
        }

        public static DataSetZavpit.tblMealsRow GetMealRow(DataSetZavpit data, int id)
        {
            return data.tblMeals.FindById(id);
        }

        public static System.Drawing.Color GetColor(DataSetZavpit data, int id)
        {
            byte[] c = GetMealRow(data, id).Color;
            // Needs at least three bytes; a null colour gives Color.Empty.
            return c == null ? System.Drawing.Color.Empty : System.Drawing.Color.FromArgb(c[0], c[1], c[2]);
        }

        public static string GetName(DataSetZavpit data, int id)
        {
            return GetMealRow(data, id).Name;
        }

        /// <summary>
        /// Content rows whose product is missing from the catalogue are dropped. Example: products
        /// of 120 g and 80 g per person give a Meal.Weight of 200.
        /// </summary>
        public static DataSetZavpit.tblCatalogRow[] GetProductListRows(DataSetZavpit data, int mealId)
        {
            return data.tblMealContent.Where(r => r.MealId == mealId)
                .Select(r => Catalog.GetProductRow(data, r.ProductId)).Where(r => r != null).ToArray();
        }
    }

    public class List : Node
    {
        public List(Node parent) : base(parent, "List", "Список закупок", "Список закупок") { }

        /// <summary>
        /// Overrides the base Fill with nothing, so this node's children are never refilled.
        /// </summary>
        public override void Fill() { }
    }
}
