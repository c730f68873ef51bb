/*
 * Builds the plan's days branch of the tree. Days holds one Day per tblDays row, each Day holds
 * three Ration nodes, and each Ration holds a Product or Meal node for each of its ration rows. A
 * day's date and shift are not stored; both are derived from the day's position in tblDays. Gangs
 * and Gang show tblGangs as nodes, and Gangs.Count grows or shrinks that table.
 */
using System;
using System.ComponentModel;
using System.Linq;
using dbZavpit;

namespace Zavpit
{
    /// <summary>
    /// The words stored in tblRation.Meal, with their Russian names as aliases.
    /// </summary>
    public enum Repast
    {
        /// <summary>
        /// The Russian names share the English values, so Enum.Parse accepts either word and (int)
        /// gives 0, 1 or 2.
        /// </summary>
        breakfast, dinner, supper,
        Завтрак = breakfast, Обед = dinner, Ужин = supper
    }

    public static class Contacts
    {
        public static string Internet = "www.makerhome.example";
        public static string email = "author@makerhome.example";
    }

    public class Days : Node
    {
        public Days(Node parent) : base(parent, "Days", "Дни", "Дни") { }

        public override void Fill()
        {
            // order counts days from 1 in table order, so removing a day renumbers the days after
            // it and shifts their dates.
            int order = 0;
            Children = Data.tblDays.Select(r => (Node)new Day(this, r.Id, ++order)).ToList();
            foreach (Node child in Children) child.Fill();
        }

        public Day GetDay(int id)
        {
            // Returns null when no day has that id.
            return GetDays().FirstOrDefault(d => d.GetID() == id);
        }

        public Day[] GetDays()
        {
            return Children.OfType<Day>().ToArray();
        }
    }

    /// <summary>
    /// A day of the plan: its children are its three meals.
    /// </summary>
    public class Day : Node
    {
        readonly int id;

        /// <summary>
        /// The key uses the row id, so the node's ID survives the removal of earlier days, while
        /// the name uses the position. The name is set only here, so a changed DateStart shows
        /// after the next refill.
        /// </summary>
        public Day(Days parent, int id, int order) : base(parent, "D" + id, "", "День")
        {
            this.id = id;
            DayOrder = order;
            Name = "День " + order + " (" + DayDate.ToShortDateString() + ")";
            Tag = DayDate;
        }

        public int GetID() { return id; }

        /// <summary>The 1-based position of the day in the plan.</summary>
        public int DayOrder { get; private set; }

        /// <summary>
        /// Example: with DayOrder 3 the date is DateStart plus 2 days. The cast needs the tree's
        /// root to be a Property.
        /// </summary>
        public DateTime DayDate { get { return ((Property)GetRoot()).DateStart.AddDays(DayOrder - 1); } }

        public string Comment
        {
            get { return Data.tblDays.FindById(id).Comment; }
            set { Data.tblDays.FindById(id).Comment = value; }
        }

        /// <summary>
        /// Shifts cook whole days in turn; 0 when there is no shift.
        /// </summary>
        public int GetGangNumber(Repast meal)
        {
            // Count() enumerates the table, so rows marked deleted are left out.
            int gangs = Data.tblGangs.Count();
            // Example: with 3 shifts, day 5 gets (5 - 1) % 3 + 1 = 2, and day 7 comes back to
            // shift 1.
            return gangs == 0 ? 0 : (DayOrder - 1) % gangs + 1;
        }

        public int GetGangNumber(string meal)
        {
            // An unknown word throws ArgumentException; the Russian aliases parse as well.
            return GetGangNumber((Repast)Enum.Parse(typeof(Repast), meal));
        }

        public override void Fill()
        {
            // The keys are the words stored in tblRation.Meal, which each Ration uses to pick its
            // rows.
            Children = new System.Collections.Generic.List<Node> {
                new Ration(this, "breakfast", "Завтрак"), new Ration(this, "dinner", "Обед"), new Ration(this, "supper", "Ужин") };
            foreach (Node child in Children) child.Fill();
        }

        /// <summary>That meal's Ration, refilled from the data.</summary>
        public Ration GetRation(string meal)
        {
            // First throws InvalidOperationException for any word other than the three.
            Ration ration = GetRations().First(r => r.meal == meal);
            ration.Fill();
            return ration;
        }

        public Ration[] GetRations()
        {
            return Children.OfType<Ration>().ToArray();
        }

        public DataSetZavpit.tblRationRow[] GetRationRows()
        {
            return Data.tblRation.Where(r => r.DayId == id).ToArray();
        }
    }

    /// <summary>
    /// One meal of one day: a Product child per product row and a Meal child per dish row.
    /// </summary>
    public class Ration : Node
    {
        internal readonly string meal;

        public Ration(Day parent, string meal, string name) : base(parent, meal, name, "Приём пищи")
        {
            this.meal = meal;
        }

        Day Day { get { return (Day)Parent; } }

        public int GangNumber { get { return Day.GetGangNumber(meal); } }

        public DataSetZavpit.tblRationRow[] GetRows()
        {
            // Matching is by exact string, so only the English words stored in tblRation match.
            return Day.GetRationRows().Where(r => r.Meal == meal).ToArray();
        }

        public override void Fill()
        {
            // A row with both ids 0 gives no node, and when both ids are set the product wins.
            // Keys use the ration row id, so two rows with the same product still get distinct
            // IDs.
            Children = GetRows().Where(r => r.ProductId != 0 || r.MealId != 0).Select(r => r.ProductId != 0
                ? (Node)new Product(this, "R" + r.Id, r.ProductId) : new Meal(this, "R" + r.Id, r.MealId)).ToList();
            foreach (Node child in Children) child.Fill();
        }

        /// <summary>Whether the dish is used in the plan.</summary>
        public static bool Exist(DataSetZavpit data, int mealId)
        {
            return data.tblRation.Any(r => r.MealId == mealId);
        }

        /// <summary>Whether the day has rows for that meal.</summary>
        public static bool Exist(Day day, Repast meal)
        {
            // Example: Repast.Обед is 1 and maps to "dinner". A value outside 0..2 throws
            // IndexOutOfRangeException.
            string word = new[] { "breakfast", "dinner", "supper" }[(int)meal];
            return day.GetRationRows().Any(r => r.Meal == word);
        }
    }

    public class Gangs : Node
    {
        public Gangs(Node parent) : base(parent, "Gangs", "Дежурные смены", "Дежурные смены") { }

        /// <summary>Setting it adds or removes shifts, numbered 1..Count.</summary>
        public int Count
        {
            get { return Data.tblGangs.Count(); }
            // Each new shift is numbered Count + 1, so shifts stay numbered 1..n. Removal takes
            // the highest number first, and a negative value removes every shift.
            set
            {
                while (Count < value) Data.tblGangs.Rows.Add(Count + 1, "");
                while (Count > Math.Max(value, 0)) Data.tblGangs.Rows.Remove(Gang.GetRow(Data, Count));
            }
        }

        public override void Fill()
        {
            // Sorting by Number shows the shifts as 1, 2, 3 whatever the row order.
            Children = Data.tblGangs.OrderBy(r => r.Number).Select(r => (Node)new Gang(this, r.Number)).ToList();
        }

        public Gang GetGang(int number)
        {
            return Children.OfType<Gang>().FirstOrDefault(g => g.Number == number);
        }
    }

    public class Gang : Node
    {
        public Gang(Node parent, int number) : base(parent, "G" + number, "", "Дежурная смена")
        {
            Number = number;
        }

        /// <summary>
        /// Number is read-only in a property grid, while Name below is made editable and writes to
        /// the row's Comment.
        /// </summary>
        [ReadOnly(true)]
        public int Number { get; private set; }

        /// <summary>The shift's name.</summary>
        [ReadOnly(false)]
        public override string Name { get { return GetRow(Data, Number).Comment; } set { GetRow(Data, Number).Comment = value; } }

        public override string ToString()
        {
            return "Дежурная смена №" + Number;
        }

        public static DataSetZavpit.tblGangsRow GetRow(DataSetZavpit data, int number)
        {
            // tblGangs is keyed by Number, so the shift number is the lookup key; the result is
            // null when no shift has it.
            return data.tblGangs.FindById(number);
        }
    }
}
