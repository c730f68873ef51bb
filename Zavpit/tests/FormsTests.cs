/*
 * Drives the forms against a plan built in code by ModelTests.NewPlan; xUnit makes a new instance,
 * and so a new plan, for each test. No real mouse input is used: the tests invoke the controls'
 * protected On… methods by reflection, drop objects through OnDragDrop, answer the modal
 * frmMessage dialogs from a timer, and pump the message loop in Wait for work the forms finish
 * later. Reports are read back as the text their page shows, and their tables are read through
 * Rows. The assembly attribute makes the tests run one at a time.
 */
using System;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using dbZavpit;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Zavpit.Tests
{
    /// <summary>
    /// The forms, run under Xvfb, on a plan made with the model: 4 people, 3 days from 2026-07-01,
    /// 2 shifts; Чай for dinner and the dish Каша (Гречка, Чай) for supper on day 1, Гречка for
    /// breakfast on day 2.
    /// </summary>
    public class FormsTests
    {
        readonly Property root = ModelTests.NewPlan();
        readonly Day[] days;

        public FormsTests()
        {
            days = ((Days)root.Find<Days>()).GetDays();
            // Product 2 is Чай, meal 1 is Каша and product 1 is Гречка, from the order NewPlan
            // adds them; the day's ID and the meal key come first.
            root.Data.tblRation.Rows.Add(null, days[0].GetID(), "dinner", 2, null);
            root.Data.tblRation.Rows.Add(null, days[0].GetID(), "supper", null, 1);
            root.Data.tblRation.Rows.Add(null, days[1].GetID(), "breakfast", 1, null);
        }

        internal static T Control<T>(Control parent, string name) where T : Control
        {
            // Searches all descendants, and Single fails when the name is missing or found twice.
            return (T)parent.Controls.Find(name, true).Single();
        }

        internal static void Wait(Func<bool> done)
        {
            // Pumps the message loop every 20 ms for up to 20 seconds so that posted calls, such
            // as the tree refill, get to run; the final assert fails the test on timeout.
            for (DateTime end = DateTime.Now.AddSeconds(20); !done() && DateTime.Now < end; )
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(20);
            }
            Assert.True(done());
        }

        /// <summary>Runs the action, pressing the given button of the dialog it shows; returns the dialog's text.</summary>
        static string Answer(string button, Action action)
        {
            string text = null;
            // A Windows Forms timer ticks on this thread inside the modal dialog's own message
            // loop, so it can press a button of the dialog that action is blocked on.
            var timer = new Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                foreach (frmMessage dialog in Application.OpenForms.OfType<frmMessage>().ToArray())
                {
                    // Keeps the text of the last dialog seen; null is returned if no dialog
                    // appeared.
                    text = dialog.Controls.OfType<Label>().Single().Text;
                    dialog.Controls.OfType<FlowLayoutPanel>().Single().Controls.OfType<Button>().Single(b => b.Text == button).PerformClick();
                }
            };
            timer.Start();
            try { action(); }
            finally { timer.Stop(); }
            return text;
        }

        static void Drop(Control target, object data)
        {
            // Invokes the protected OnDragDrop directly, which raises DragDrop with the data
            // wrapped in a DataObject and a Link effect, with no mouse drag at all.
            typeof(Control).GetMethod("OnDragDrop", BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(target, new object[] { new DragEventArgs(new DataObject(data), 0, 0, 0, DragDropEffects.Link, DragDropEffects.Link) });
        }

        static string Shown(frmReport form)
        {
            // The report control's page is its one TextBox, and its text is the whole rendered
            // report.
            return form.Report.Controls.OfType<TextBox>().Single().Text;
        }

        static string[] Rows(DataTable table, params string[] columns)
        {
            // Joins the chosen columns of each row with spaces. Dates print as yyyy-MM-dd and
            // numbers in the invariant culture, so 0.1 keeps its dot. A null field prints as an
            // empty string, which gives the double space in "Дежурная смена №1.  0".
            return table.Rows.Cast<DataRow>().Select(r => string.Join(" ", columns.Select(c =>
                r[c] is DateTime ? ((DateTime)r[c]).ToString("yyyy-MM-dd") : Convert.ToString(r[c], CultureInfo.InvariantCulture)))).ToArray();
        }

        [Fact]
        public void ReportsFillTheirTablesForTheGroup()
        {
            // A product typed in without a unit takes the plan's first one.
            root.Data.tblCatalog.Rows.Add(null, "Соль", 5.0);
            using (var form = new frmReport())
            {
                form.Root = root.GetCatalog();
                // Weight is the catalog's grams per unit, which is 0 for Соль because none was
                // given.
                Assert.Equal(new[] { "Гречка 0.1 кг 100", "Чай 2 гр 2", "Соль 5 кг 0" }, Rows(root.Report.tblPrintCatalog, "Product", "Norma", "Unit", "Weight"));
                Assert.Contains("Caption: Поход", Shown(form));
                Assert.Contains("Гречка\t0.1\tкг\t100", Shown(form));
                // A node of no report of its own takes the report of its parent.
                form.Root = root.Find<Gangs>();
                Assert.Equal("Rasklad", form.TypeReport);

                form.Root = root.Find<List>();
                // Each product is multiplied by the 4 people: Чай at 2 гр gives 8, and Гречка at
                // 0.1 кг gives 0.4 and 400 g. Day 1's dinner Чай and the supper Каша (Гречка, Чай)
                // fall to shift 1, and day 2's breakfast Гречка falls to shift 2.
                Assert.Equal(new[] { "Чай 8 8 1", "Гречка 0.4 400 1", "Чай 8 8 1", "Гречка 0.4 400 2" },
                    Rows(root.Report.tblPrintList, "Product", "Amount", "Weight", "Gang"));
                Assert.Contains("GangNumber: *", Shown(form));
                var gangs = (ToolStripComboBox)form.Controls.OfType<ToolStrip>().Single().Items["ComboBoxGangs"];
                // Index 0 stands for all shifts, shown as GangNumber *, so index 2 is shift 2.
                gangs.SelectedIndex = 2;
                Assert.Contains("GangCaption: Дежурная смена №2", Shown(form));
                Assert.Contains("GangNumber: 2", Shown(form));
                // Coming back to the window keeps the chosen shift.
                typeof(Form).GetMethod("OnActivated", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { EventArgs.Empty });
                Assert.Contains("GangNumber: 2", Shown(form));
                gangs.SelectedIndex = 0;

                form.Root = root;
                // Day 1 weighs 4 × (2 + 100 + 2) = 416: Чай at dinner, plus Каша's Гречка and Чай
                // at supper. The row with Id 0, dated the day before the start, weighs 0.
                Assert.Equal(new[] { "0 2026-06-30 Дежурная смена №1.  0", "1 2026-07-01 Дежурная смена №1.  416", "2 2026-07-02 Дежурная смена №2.  400", "3 2026-07-03 Дежурная смена №1.  0" },
                    Rows(root.Report.tblDaysRasklad, "Id", "Date", "Gang", "Weight"));
                Assert.Equal(4, root.Report.tblPrintRasklad.Rows.Count);
                gangs.SelectedIndex = 2;
                // With shift 2 chosen, only day 2, which that shift cooks, is left.
                Assert.Equal(new[] { "2  400" }, Rows(root.Report.tblDaysRasklad, "Id", "Gang", "Weight"));
                Assert.Contains("[DataSetZavpit_tblPrintRasklad]", Shown(form));
                Assert.Contains("People: 4", Shown(form));

                form.Root = root.Find<Days>();
                Assert.Equal("DaysList", form.TypeReport);
                // The expected text uses the current culture's DateTime format.
                Assert.Contains("DateStart: " + new DateTime(2026, 7, 1), Shown(form));
                Assert.Contains("[DataSetZavpitReports_tblDaysRasklad]", Shown(form));
            }
        }

        [Fact]
        public void MealsEditorTakesDropsIntoTheSelectedDish()
        {
            root.Data.tblMeals.Rows.Add(null, "Суп");
            // Root is set before Show; the meals grid lists Каша in row 0 and Суп in row 1.
            using (var form = new frmEditorMeals { Root = root.Find("Меню") })
            {
                form.Show();
                var meals = Control<DataGridView>(form, "dataGridViewMeals");
                var content = Control<DataGridView>(form, "dataGridViewProducts");
                meals.ClearSelection();
                meals.Rows[meals.NewRowIndex].Selected = true;
                // Selecting the new-row placeholder gives id 0.
                Assert.Equal(0, Global.GetSelectID(meals));
                meals.ClearSelection();
                meals.Rows[1].Selected = true;
                int soup = Meal.GetID(root.Data, "Суп");

                Drop(content, root.Find("Чай"));
                Drop(content, root.Find("Каша"));
                // Чай comes from its own drop and Гречка from Каша; Чай is not added a second
                // time, although Каша holds it too. Together they weigh 2 + 100 = 102 гр.
                Assert.Equal(new[] { 2, 1 }, root.Data.tblMealContent.Where(r => r.MealId == soup).Select(r => r.ProductId));
                Assert.Equal("102 гр", Control<Label>(form, "labelTotalWeight").Text);
                // A dish without a colour shows its content once clicked.
                typeof(Control).GetMethod("OnClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(meals, new object[] { EventArgs.Empty });
                Assert.Equal(new object[] { 2, 1 }, content.Rows.Cast<DataGridViewRow>().Select(r => r.Cells["productIdDataGridViewTextBoxColumn"].Value));

                // With Гречка removed, the next drop of day 2's breakfast adds it back, and the
                // catalog row Сыр then adds product 3.
                root.Data.tblMealContent.Rows.Remove(root.Data.tblMealContent.Last());
                Drop(content, days[1].GetRation("breakfast"));
                var catalog = Control<DataGridView>(form, "dataGridViewCatalog");
                root.Data.tblCatalog.Rows.Add(null, "Сыр", 0.05, 1, 50.0);
                Drop(content, new[] { catalog.Rows.Cast<DataGridViewRow>().Single(r => (string)r.Cells["Product"].Value == "Сыр") });
                Assert.Equal(new[] { 2, 1, 3 }, root.Data.tblMealContent.Where(r => r.MealId == soup).Select(r => r.ProductId));

                meals.ClearSelection();
                meals.Rows[0].Selected = true;
                var delete = meals.ContextMenuStrip.Items["DeleteToolStripMenuItem"];
                // Каша is used in day 1's supper, so deleting it asks first: Нет keeps the dish,
                // and Да removes it together with its ration row.
                Assert.Contains("включено в текущий проект раскладки", Answer("Нет", delete.PerformClick));
                Assert.NotNull(Meal.GetMealRow(root.Data, 1));
                Answer("Да", delete.PerformClick);
                Assert.Null(Meal.GetMealRow(root.Data, 1));
                Assert.False(Ration.Exist(root.Data, 1));
            }
        }

        [Fact]
        public void DayMealShowsItsProductsForTheGroup()
        {
            using (var form = new Form())
            {
                var list = new ctlProductList { Tag = "supper", Dock = DockStyle.Fill };
                form.Controls.Add(list);
                form.Show();
                // Root is set after Show, as frmZavpit.OpenDay does.
                list.Root = days[0];
                var grid = Control<DataGridView>(list, "dataGridViewProducts");
                Assert.Equal("Дежурная смена №1", list.grpBox.Text);
                // Каша at supper gives Гречка 0.4 кг and Чай 8 гр for 4 people; units appear by
                // id, 1 for кг and 2 for гр.
                Assert.Equal(new[] { "1 0.4 1", "2 8 2" }, grid.Rows.Cast<DataGridViewRow>()
                    .Select(r => r.Cells["Product"].Value + " " + r.Cells["Amount"].Value + " " + r.Cells["Unit"].Value));
                Assert.Equal("102 гр.", Control<Label>(list, "lblUnitWeight").Text);
                // 102 g per person, and 408 for the 4 people.
                Assert.Equal("408 гр.", Control<Label>(list, "lblTotalWeight").Text);

                int changes = 0;
                list.OnChange += l => changes++;
                Drop(grid, root.Find("Чай"));
                Assert.Equal(1, changes);
                // The drop adds one ration row beside Каша's and raises OnChange once.
                Assert.Equal(2, days[0].GetRation("supper").GetRows().Length);
                list.RefreshData();
                Assert.Equal(3, grid.Rows.Count);

                grid.ClearSelection();
                grid.Rows[0].Selected = true;
                Answer("Да", () => grid.ContextMenuStrip.Items["DeleteToolStripMenuItem"].PerformClick());
                // After deleting the first grid row, only the ration row of Чай, product 2, is
                // left, and the grid shows one row.
                Assert.Equal(new[] { 2 }, days[0].GetRation("supper").GetRows().Select(r => r.ProductId));
                Assert.Single(grid.Rows);
            }
        }

        [Fact]
        public void WordExportFromTheReportForm()
        {
            string output = Path.GetTempFileName();
            // The export writes to the file this variable names, and the asserts read that file
            // back.
            Environment.SetEnvironmentVariable("ZAVPIT_WORD_OUTPUT", output);
            using (var main = new frmZavpit(null))
            {
                main.Show();
                var status = main.Controls.OfType<StatusStrip>().Single().Items[0];
                var report = new frmReport { MdiParent = main, Root = root.Find<List>() };
                report.Show();
                var export = report.Controls.OfType<ToolStrip>().Single().Items["toolStripButtonExportToWord"];

                export.PerformClick();
                // Wait pumps messages until the main window's status line reports success.
                Wait(() => status.Text == "Экспорт отчёта успешно завершён.");
                // 816 g is the list's total: 8 + 400 + 8 + 400.
                Assert.Contains("| ВСЕГО: | 816 | гр |", File.ReadAllText(output));

                // Cleared so the second Wait can't pass on the first export's message.
                status.Text = "";
                report.Root = root;
                export.PerformClick();
                Wait(() => status.Text == "Экспорт отчёта успешно завершён.");
                // 204 g is the 816 g total divided among 4 people.
                Assert.Contains("| Удельный вес рациона  204 гр |", File.ReadAllText(output));
                report.Close();
            }
        }

        static void DoubleClick(TreeView tree, string id)
        {
            TreeNode node = tree.Nodes.Find(id, true).Single();
            // Raises NodeMouseDoubleClick, which frmZavpit handles by opening the node.
            typeof(TreeView).GetMethod("OnNodeMouseDoubleClick", BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(tree, new object[] { new TreeNodeMouseClickEventArgs(node, MouseButtons.Left, 2, 0, 0) });
        }

        static T[] All<T>(Control parent)
        {
            // Collects every descendant depth-first, but not the parent itself.
            return parent.Controls.Cast<Control>().SelectMany(c => new[] { c }.Concat(All<Control>(c))).OfType<T>().ToArray();
        }

        [Fact]
        public void MainWindowOpensThePlanItsMealsAndReportsAndSavesIt()
        {
            string file = Path.GetTempFileName();
            // Written with its schema, the same way frmZavpit saves.
            root.Data.WriteXml(file, XmlWriteMode.WriteSchema);
            using (var main = new frmZavpit(file))
            {
                main.Show();
                var tree = All<TreeView>(main).Single();
                Assert.Equal("Поход", tree.Nodes[0].Text);
                Assert.Equal(new[] { "Каталог продуктов", "Меню", "Дни", "Дежурные смены", "Список закупок" }, tree.Nodes[0].Nodes.Cast<TreeNode>().Select(n => n.Text));
                // The property editor holds the loaded plan, a separate model from root; its nodes
                // keep root's IDs because both are built from the same rows.
                var plan = (Property)All<ctlProperty>(main).Single().Root;

                DoubleClick(tree, days[0].ID);
                ctlProductList[] lists = All<ctlProductList>(main.MdiChildren.Single());
                Assert.Equal(new[] { "breakfast", "dinner", "supper" }, lists.Select(l => l.Tag));
                Assert.Equal(new[] { "Завтрак", "Обед", "Ужин" }, lists.Select(l => l.Parent.Text));
                // Day 1's supper holds Каша, whose two products fill the grid.
                Assert.Equal(2, All<DataGridView>(lists[2]).Single().Rows.Count);

                // A dropped day adds its rows to every meal, and the three lists and the tree show them.
                Drop(All<DataGridView>(lists[1]).Single(), ((Days)plan.Find<Days>()).GetDays()[1]);
                // Day 2 has only Гречка for breakfast, so day 1's breakfast now holds one row.
                Assert.Single(All<DataGridView>(lists[0]).Single().Rows);
                // The tree is refilled through BeginInvoke, so it is polled instead of read at
                // once; the meal node's ID is the day's ID followed by /breakfast.
                Wait(() => tree.Nodes.Find(days[0].ID + "/breakfast", true).Single().Nodes.Count == 1);

                DoubleClick(tree, root.Find<List>().ID);
                var report = main.MdiChildren.OfType<frmReport>().Single();
                Assert.Equal("List", report.TypeReport);
                // The four rows from the report test, plus the Гречка just added to day 1's
                // breakfast.
                Assert.Equal(5, plan.Report.tblPrintList.Rows.Count);

                ((ToolStripMenuItem)main.MainMenuStrip.Items[0]).DropDownItems[1].PerformClick();
            }
            // The file menu's second item saved the plan to the file it was opened from, and this
            // window reads that file back.
            using (var main = new frmZavpit(file))
            {
                main.Show();
                var tree = All<TreeView>(main).Single();
                Assert.Equal("Поход", tree.Nodes[0].Text);
                Assert.Single(tree.Nodes.Find(days[0].ID + "/breakfast", true).Single().Nodes);
                // The three rations from the constructor plus the one the drop added.
                Assert.Equal(4, ((Node)All<ctlProperty>(main).Single().Root).Data.tblRation.Count());
            }
        }
    }
}
