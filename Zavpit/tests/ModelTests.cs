/*
 * Checks the model without any form: a DataSetZavpit built in code is wrapped in a Property, and
 * the node tree is read back after rows or counts change. NewPlan also gives the form tests their
 * plan.
 */
using System;
using System.Linq;
using dbZavpit;
using Xunit;

namespace Zavpit.Tests
{
    public class ModelTests
    {
        /// <summary>
        /// A plan of 4 people from 2026-07-01, 3 days, 2 shifts; Гречка (0.1 кг, 100 g) and Чай
        /// (2 гр, 2 g); the dish Каша holds both.
        /// </summary>
        internal static Property NewPlan()
        {
            // Rows get their ids in the order they are added: кг 1, гр 2, Гречка 1 with unit 1,
            // Чай 2 with unit 2, and Каша 1.
            var data = new DataSetZavpit();
            data.tblUnit.Rows.Add(null, "кг");
            data.tblUnit.Rows.Add(null, "гр");
            data.tblCatalog.Rows.Add(null, "Гречка", 0.1, 1, 100.0);
            data.tblCatalog.Rows.Add(null, "Чай", 2.0, 2, 2.0);
            data.tblMeals.Rows.Add(null, "Каша", null, new byte[] { 250, 240, 230 });
            // These content rows link meal 1 to products 1 and 2.
            data.tblMealContent.Rows.Add(null, 1, 1);
            data.tblMealContent.Rows.Add(null, 1, 2);
            var root = new Property(data) { Name = "Поход", MemberNum = 4, DateStart = new DateTime(2026, 7, 1), Count = 3 };
            ((Gangs)root.Find<Gangs>()).Count = 2;
            return root;
        }

        static Days DaysOf(Node root) { return (Days)root.Find<Days>(); }

        [Fact]
        public void DaysFollowCountWithTheirDates()
        {
            var root = NewPlan();
            Day[] days = DaysOf(root).GetDays();
            Assert.Equal(new[] { 1, 2, 3 }, days.Select(d => d.DayOrder));
            Assert.Equal(new DateTime(2026, 7, 2), days[1].DayDate);
            // The last date is the start plus Count − 1 days: 1 July plus 2 days gives 3 July.
            Assert.Equal(new DateTime(2026, 7, 3), root.DateEnd);
            Assert.Equal(new[] { "Завтрак", "Обед", "Ужин" }, days[0].Children.Select(n => n.Name));

            root.Data.tblRation.Rows.Add(null, days[2].GetID(), "dinner", 1, null);
            // Dropping to 2 days removes day 3 together with its ration row.
            root.Count = 2;
            Assert.Equal(2, DaysOf(root).GetDays().Length);
            Assert.Empty(root.Data.tblRation.Rows);
            root.Count = 4;
            // Raising the count keeps the existing days and their IDs, and only adds day 4.
            Assert.Equal(days[1].ID, DaysOf(root).GetDays()[1].ID);
            Assert.Equal(new DateTime(2026, 7, 4), root.DateEnd);
        }

        [Fact]
        public void ShiftsCookWholeDaysInTurn()
        {
            var root = NewPlan();
            Day[] days = DaysOf(root).GetDays();
            // Shifts take whole days in turn, 1, 2, 1 for two shifts; a meal can be named by its
            // string key or by a Repast value.
            Assert.Equal(new[] { 1, 2, 1 }, days.Select(d => d.GetGangNumber(Repast.breakfast)));
            Assert.Equal(2, days[1].GetGangNumber("supper"));
            Assert.Equal(2, days[1].GetRation("dinner").GangNumber);

            var gangs = (Gangs)root.Find<Gangs>();
            gangs.Count = 3;
            Assert.Equal(3, days[2].GetGangNumber(Repast.Ужин));
            Assert.Equal("Дежурная смена №3", ((Gangs)root.Find<Gangs>()).GetGang(3).ToString());
            // With no shifts, every meal reports shift 0.
            gangs.Count = 0;
            Assert.Equal(0, days[0].GetGangNumber(Repast.Обед));
            Assert.Empty(root.Find<Gangs>().Children);
        }

        [Fact]
        public void DishWeighsItsProductsAndTakesItsRowsWhenDeleted()
        {
            var root = NewPlan();
            var dish = (Meal)root.Find("Каша");
            // 102 is Гречка's 100 plus Чай's 2.
            Assert.Equal(102.0, dish.Weight);
            Assert.Equal(new[] { "Гречка", "Чай" }, dish.Children.Select(n => n.Name));
            Assert.Equal(2, Meal.GetProductListRows(root.Data, 1).Length);
            Assert.Equal(System.Drawing.Color.FromArgb(250, 240, 230), Meal.GetColor(root.Data, 1));

            Day day = DaysOf(root).GetDays()[0];
            root.Data.tblRation.Rows.Add(null, day.GetID(), "supper", null, 1);
            Assert.True(Ration.Exist(root.Data, 1));
            Assert.True(Ration.Exist(day, Repast.Ужин));
            Assert.False(Ration.Exist(day, Repast.Завтрак));

            // Deleting the meal row also removes its content rows and the ration row that uses it,
            // and the node leaves the tree.
            Meal.GetMealRow(root.Data, 1).Delete();
            Assert.Empty(root.Data.tblMealContent.Rows);
            Assert.Empty(root.Data.tblRation.Rows);
            Assert.False(Ration.Exist(root.Data, 1));
            Assert.Null(Meal.GetMealRow(root.Data, 1));
            Assert.Null(root.Find("Каша"));
        }

        [Fact]
        public void RationShowsItsProductsAndDishes()
        {
            var root = NewPlan();
            Day day = DaysOf(root).GetDays()[1];
            root.Data.tblRation.Rows.Add(null, day.GetID(), "dinner", 2, null);
            root.Data.tblRation.Rows.Add(null, day.GetID(), "dinner", null, 1);
            root.Data.tblRation.Rows.Add(null, day.GetID(), "breakfast", 1, null);

            Ration dinner = DaysOf(root).GetDay(day.GetID()).GetRation("dinner");
            Assert.Equal(2, dinner.GetRows().Length);
            Assert.IsType<Product>(dinner.Children[0]);
            Assert.IsType<Meal>(dinner.Children[1]);
            // Find returns the Чай directly under the ration, the first match depth-first, not the
            // one inside the dish.
            Assert.Equal(2.0, ((Product)dinner.Find("Чай")).Weight);
            Assert.Equal(3, day.GetRationRows().Length);
            // The same product inside the dish has its own ID, so the two nodes can be told apart.
            Assert.NotEqual(dinner.Children[0].ID, dinner.Find<Meal>().Find("Чай").ID);
        }

        [Fact]
        public void FindWalksTheTreeDepthFirstAndFollowsTheData()
        {
            var root = NewPlan();
            // Find checks the node it starts from, so the root finds itself.
            Assert.Same(root, root.Find<Property>());
            Assert.IsType<Catalog>(root.GetCatalog());
            Assert.Equal("Каталог продуктов", root.GetCatalog().Name);
            Assert.Same(root.GetCatalog(), root.Find("Гречка").Parent);
            Assert.Null(root.Find<List>().Find<Product>());

            // Days are found by their date tag: 2 July is day 2.
            Node day = root.FindByTag(new DateTime(2026, 7, 2));
            Assert.Equal(2, ((Day)day).DayOrder);
            Assert.Same(root, day.GetRoot());
            Assert.Null(root.FindByTag(new DateTime(2026, 8, 1)));

            root.Data.tblCatalog.Rows.Add(null, "Сыр", 0.05, 1, 50.0);
            // A catalog row added to the data appears as the catalog's last child without
            // rebuilding the root.
            Assert.Equal("Сыр", root.Find<Catalog>().Children.Last().Name);
            Assert.Equal(50.0, Catalog.GetProductRow(root.Data, "Сыр").Weight);
        }
    }
}
