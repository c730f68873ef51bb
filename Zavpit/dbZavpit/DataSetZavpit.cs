/*
 * Holds one meal plan in eight in-memory tables, which the constructor creates and exposes as
 * typed properties whose rows read their fields through TypedRow. Rows point at each other by
 * integer ids. A ration row names its day and either a catalogue product or a dish, dish content
 * pairs dishes with products, and a product names its unit. The constructor hooks deletions of
 * dishes and days so that the rows pointing at them are removed first, which keeps the ids in the
 * remaining rows resolvable.
 */
using System;
using System.Data;
using System.Linq;

namespace dbZavpit
{
    /// <summary>
    /// The plan: units, the product catalogue, dishes and their content, days, their rations,
    /// duty shifts and the plan's own values.
    /// </summary>
    public class DataSetZavpit : DataSet
    {
        public tblUnitDataTable tblUnit { get; private set; }
        public tblCatalogDataTable tblCatalog { get; private set; }
        public tblMealsDataTable tblMeals { get; private set; }
        public tblMealContentDataTable tblMealContent { get; private set; }
        public tblRationDataTable tblRation { get; private set; }
        public tblDaysDataTable tblDays { get; private set; }
        public tblGangsDataTable tblGangs { get; private set; }
        public tblPropertyDataTable tblProperty { get; private set; }

        public DataSetZavpit()
        {
            DataSetName = "DataSetZavpit";
            // The tables are assigned inside the array, so each property and its entry in Tables
            // are the same object.
            Tables.AddRange(new DataTable[] {
                tblUnit = new tblUnitDataTable(), tblCatalog = new tblCatalogDataTable(),
                tblMeals = new tblMealsDataTable(), tblMealContent = new tblMealContentDataTable(),
                tblRation = new tblRationDataTable(), tblDays = new tblDaysDataTable(),
                tblGangs = new tblGangsDataTable(), tblProperty = new tblPropertyDataTable() });
            // A dish takes its content and its places in the plan with it, and a day its rations.
            tblMeals.RowDeleting += (s, e) => RemoveRows(tblMealContent, "MealId", e.Row["Id"], tblRation);
            // Both handlers run on RowDeleting, before the row is marked deleted, so its Id can
            // still be read; reading it in RowDeleted would throw.
            tblDays.RowDeleting += (s, e) => RemoveRows(tblRation, "DayId", e.Row["Id"]);
        }

        /// <summary>
        /// Removes every live row of table whose column equals id, then does the same in alsoIn
        /// with the same column name. For a dish with Id 4, the tblMeals handler removes the
        /// content rows and then the ration rows whose MealId is 4. Ration rows with MealId 0 are
        /// never hit, because dish keys start at 1.
        /// </summary>
        static void RemoveRows(DataTable table, string column, object id, DataTable alsoIn = null)
        {
            // The RowState test comes first because a deleted row's fields cannot be read. ToArray
            // takes a snapshot, so removing rows does not change the collection being enumerated.
            // Equals compares boxed values, so id must have the column's type: an int 4 does not
            // match a long 4.
            foreach (DataRow row in table.Rows.Cast<DataRow>()
                .Where(r => r.RowState != DataRowState.Deleted && r[column].Equals(id)).ToArray())
                table.Rows.Remove(row);
            // alsoIn is not passed on, so the recursion goes at most one table deep.
            if (alsoIn != null) RemoveRows(alsoIn, column, id);
        }

        public class tblUnitDataTable : TypedTable<tblUnitRow>
        {
            public tblUnitDataTable() : base("tblUnit", b => new tblUnitRow(b))
            {
                // AddKey makes Id an auto-numbered key starting at 1, and the catalogue's Unit
                // column refers to it.
                AddKey("Id");
                AddColumn("Unit", typeof(string));
            }
        }

        public class tblUnitRow : TypedRow
        {
            internal tblUnitRow(DataRowBuilder b) : base(b) { }
            /// <summary>
            /// Id has no setter because the table's auto-numbering assigns it when the row is
            /// added.
            /// </summary>
            public int Id { get { return Get<int>("Id"); } }
            public string Unit { get { return Get<string>("Unit"); } set { this["Unit"] = value; } }
        }

        public class tblCatalogDataTable : TypedTable<tblCatalogRow>
        {
            public tblCatalogDataTable() : base("tblCatalog", b => new tblCatalogRow(b))
            {
                AddKey("Id");
                AddColumn("Product", typeof(string));
                // A default fills a column that is left out when a row is added, so Norma and
                // Weight start at 0 rather than DBNull.
                AddColumn("Norma", typeof(double), 0.0);
                // A product typed in without a unit takes the plan's first one.
                AddColumn("Unit", typeof(int), 1);
                AddColumn("Weight", typeof(double), 0.0);
            }
        }

        public class tblCatalogRow : TypedRow
        {
            internal tblCatalogRow(DataRowBuilder b) : base(b) { }
            public int Id { get { return Get<int>("Id"); } }
            public string Product { get { return Get<string>("Product"); } set { this["Product"] = value; } }
            /// <summary>Amount per person, in the product's unit.</summary>
            public double Norma { get { return Get<double>("Norma"); } set { this["Norma"] = value; } }
            public int Unit { get { return Get<int>("Unit"); } set { this["Unit"] = value; } }
            /// <summary>Grams per person.</summary>
            public double Weight { get { return Get<double>("Weight"); } set { this["Weight"] = value; } }
        }

        public class tblMealsDataTable : TypedTable<tblMealsRow>
        {
            public tblMealsDataTable() : base("tblMeals", b => new tblMealsRow(b))
            {
                AddKey("Id");
                AddColumn("Name", typeof(string));
                AddColumn("Comment", typeof(string));
                // Color has no default, so it stays DBNull until set and reads as null through the
                // row's Color property; Meal.GetColor then returns an empty colour.
                AddColumn("Color", typeof(byte[]));
            }
        }

        public class tblMealsRow : TypedRow
        {
            internal tblMealsRow(DataRowBuilder b) : base(b) { }
            public int Id { get { return Get<int>("Id"); } }
            public string Name { get { return Get<string>("Name"); } set { this["Name"] = value; } }
            public string Comment { get { return Get<string>("Comment"); } set { this["Comment"] = value; } }
            /// <summary>R, G and B bytes.</summary>
            public byte[] Color { get { return Get<byte[]>("Color"); } set { this["Color"] = value; } }
        }

        public class tblMealContentDataTable : TypedTable<tblMealContentRow>
        {
            public tblMealContentDataTable() : base("tblMealContent", b => new tblMealContentRow(b))
            {
                // Id is the key. The MealId and ProductId columns are created inside the
                // constraint below, so the columns AddColumn returns form the unique pair, and a
                // second row with the same pair throws ConstraintException.
                AddKey("Id");
                // A product stands once in a dish.
                Constraints.Add(new UniqueConstraint(new[] {
                    AddColumn("MealId", typeof(int)), AddColumn("ProductId", typeof(int)) }));
            }
        }

        public class tblMealContentRow : TypedRow
        {
            internal tblMealContentRow(DataRowBuilder b) : base(b) { }
            /// <summary>
            /// The row exposes no Id, though the table has one as its key.
            /// </summary>
            public int MealId { get { return Get<int>("MealId"); } }
            public int ProductId { get { return Get<int>("ProductId"); } }
        }

        public class tblRationDataTable : TypedTable<tblRationRow>
        {
            public tblRationDataTable() : base("tblRation", b => new tblRationRow(b))
            {
                AddKey("Id");
                AddColumn("DayId", typeof(int));
                // Meal holds one of the Repast words; Day.GetGangNumber parses it, and Ration
                // matches it by exact string equality.
                AddColumn("Meal", typeof(string));
                // 0 marks the field unused: a ration row holds a product or a dish.
                AddColumn("ProductId", typeof(int), 0);
                // Example: a row with ProductId 7 and MealId 0 is a product added on its own, and
                // a row with ProductId 0 and MealId 3 is dish 3. Ration.Fill checks ProductId
                // first and skips rows where both ids are 0.
                AddColumn("MealId", typeof(int), 0);
            }
        }

        public class tblRationRow : TypedRow
        {
            internal tblRationRow(DataRowBuilder b) : base(b) { }
            public int Id { get { return Get<int>("Id"); } }
            public int DayId { get { return Get<int>("DayId"); } }
            /// <summary>"breakfast", "dinner" or "supper".</summary>
            public string Meal { get { return Get<string>("Meal"); } }
            public int ProductId { get { return Get<int>("ProductId"); } }
            public int MealId { get { return Get<int>("MealId"); } }
        }

        public class tblDaysDataTable : TypedTable<tblDaysRow>
        {
            public tblDaysDataTable() : base("tblDays", b => new tblDaysRow(b))
            {
                AddKey("Id");
                // Comment defaults to an empty string, so a new day's comment reads as "" rather
                // than null.
                AddColumn("Comment", typeof(string), "");
            }
        }

        public class tblDaysRow : TypedRow
        {
            internal tblDaysRow(DataRowBuilder b) : base(b) { }
            public int Id { get { return Get<int>("Id"); } }
            public string Comment { get { return Get<string>("Comment"); } set { this["Comment"] = value; } }
        }

        public class tblGangsDataTable : TypedTable<tblGangsRow>
        {
            public tblGangsDataTable() : base("tblGangs", b => new tblGangsRow(b))
            {
                // Number is the key but is not auto-numbered. Gangs.Count assigns 1, 2, 3 in turn,
                // and Gang.GetRow finds a shift by its number through this key.
                PrimaryKey = new[] { AddColumn("Number", typeof(int)) };
                AddColumn("Comment", typeof(string), "");
            }
        }

        public class tblGangsRow : TypedRow
        {
            internal tblGangsRow(DataRowBuilder b) : base(b) { }
            public int Number { get { return Get<int>("Number"); } }
            /// <summary>The shift's name.</summary>
            public string Comment { get { return Get<string>("Comment"); } set { this["Comment"] = value; } }
        }

        /// <summary>
        /// The plan's own values, in one row.
        /// </summary>
        public class tblPropertyDataTable : TypedTable<tblPropertyRow>
        {
            public tblPropertyDataTable() : base("tblProperty", b => new tblPropertyRow(b))
            {
                // tblProperty has no key, so FindById cannot be used on it; Property reads its
                // single row by index 0.
                AddColumn("Name", typeof(string), "");
                AddColumn("MemberNum", typeof(int), 1);
                // DateStart has no default; Property adds the row with today's date when the table
                // is empty.
                AddColumn("DateStart", typeof(DateTime));
            }
        }

        public class tblPropertyRow : TypedRow
        {
            internal tblPropertyRow(DataRowBuilder b) : base(b) { }
            public string Name { get { return Get<string>("Name"); } set { this["Name"] = value; } }
            public int MemberNum { get { return Get<int>("MemberNum"); } set { this["MemberNum"] = value; } }
            public DateTime DateStart { get { return Get<DateTime>("DateStart"); } set { this["DateStart"] = value; } }
        }
    }
}
