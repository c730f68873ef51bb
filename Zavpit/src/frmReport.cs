/* Управленяем форма для вывода и ормирования отчетов             */
using System;
using System.Collections.Generic;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using Microsoft.Reporting.WinForms;
using Zavpit5;

namespace Zavpit
{
  public partial class frmReport : frmEditor
  {
    /// <summary>
    /// Created anew on each export click and subscribed to its progress, error and message events.
    /// StopWordExport later uses it to detach the error handler.
    /// </summary>
    clsWordReport Word;//Класс для работы с Word
    /// <summary>
    /// Worker thread that runs Word.PrintListReport or Word.PrintRaskladReport. It stays null until
    /// the first export starts, and StopWordExport and frmReport_FormClosing both test it for null
    /// before using it.
    /// </summary>
    Thread PrintReport;
    /// <summary>
    /// Holds one of "Catalog", "List", "Rasklad" or "DaysList", or null. It selects which tables
    /// are filled, which embedded report is loaded, which subreport data sources are added and
    /// which parameters are set.
    /// </summary>
    string ReportType;
    public frmReport()
    {
      InitializeComponent();
      // Subscribed once here, so every subreport of every report type gets its data from
      // LocalReport_SubreportProcessing, which branches on the current ReportType.
      Report.LocalReport.SubreportProcessing += new SubreportProcessingEventHandler(this.LocalReport_SubreportProcessing);
      
    }
    public override Node Root
    {
      get
      {
        return base.Root;
      }
      // Maps the exact runtime type of the node to a report type; subclasses do not match because
      // GetType() is compared with ==. When no type matches, assigning value.Parent re-enters this
      // setter one level up. The climb stops at the first ancestor that matches, or at a null
      // parent.
      set
      {                
        base.Root = value;
        // A null root only updates the base value; the caption and the report keep their previous
        // state.
        if (value == null) return;
        groupBoxReport.Text = value.ToString();
        ReportType = null;
        if (value.GetType() == typeof(Catalog)) ReportType = "Catalog";
        if (value.GetType() == typeof(List)) ReportType = "List";
        if ((value.GetType() == typeof(Property)))
          ReportType = "Rasklad";
        // For Days the next line assigns again, so a Days node ends up as "DaysList".
        if (value.GetType() == typeof(Days)) ReportType = "Rasklad";
        if (value.GetType() == typeof(Days)) ReportType = "DaysList";
        // The recursive call sets ReportType and the caption for the ancestor and generates that
        // report. The call below then generates it a second time with the ancestor's type.
        if (ReportType == null) Root = value.Parent;
        GenerateReport(ReportType);
      }
    }
    public string TypeReport { get { return ReportType; } }

    /// <summary>
    /// The names passed to ReportDataSource must match the dataset names used inside the embedded
    /// rdlc subreports. "Rasklad" subreports get two sources: the product rows and the per-day
    /// rows. A null or unknown ReportType adds no sources.
    /// </summary>
    void LocalReport_SubreportProcessing(object sender, SubreportProcessingEventArgs e)
    {
      switch (ReportType)
      {
        case "Catalog": e.DataSources.Add(new ReportDataSource("Data", Root.Report.tblPrintCatalog)); break;
        case "List": e.DataSources.Add(new ReportDataSource("Data", Root.Report.tblPrintList)); break;
        case "Rasklad":
          e.DataSources.Add(new ReportDataSource("DataSetZavpit_tblPrintRasklad", Root.Report.tblPrintRasklad));
          e.DataSources.Add(new ReportDataSource("DataSetZavpitReports_tblDaysRasklad", Root.Report.tblDaysRasklad));
          break;
        case "DaysList": e.DataSources.Add(new ReportDataSource("DataSetZavpitReports_tblDaysRasklad", Root.Report.tblDaysRasklad)); break;

      }
    }
    /// <summary>
    /// Stores the type first, because SetReportParametrs and the subreport handler read the field,
    /// not the argument. For "List" and "Rasklad" the tables are not filled here; FillFilter
    /// rebuilds the shift list, and SetReportParametrs fills the tables afterwards. "DaysList" is
    /// filled here and filled again in SetReportParametrs.
    /// </summary>
    void GenerateReport(string name)
    {
      ReportType = name;
      switch (name)
      {
        case "Catalog": 
          FillCatalog();
          break;
        case "List":
        case "Rasklad":
          FillFilter();
          break;
        case "DaysList":
          FillRasklad();
          break;
      }
      SetReportParametrs();
      Report.RefreshReport();
    }
    /// <summary>
    /// Rebuilds tblPrintCatalog with one row per catalog product: name, norma, unit name and
    /// weight. When Data is null the table keeps its previous rows.
    /// </summary>
    private void FillCatalog()
    {
      if (Data != null)
      {
        dbZavpit.DataSetZavpit dsZ = Data;
        dbZavpitReports.DataSetZavpitReports dsR = Root.Report;
        dbZavpitReports.DataSetZavpitReports.tblPrintCatalogDataTable tablePrint = dsR.tblPrintCatalog;
        dbZavpit.DataSetZavpit.tblCatalogDataTable tableCatalog = dsZ.tblCatalog;
        tablePrint.Rows.Clear();
        foreach (dbZavpit.DataSetZavpit.tblCatalogRow productRow in tableCatalog.Rows)
        {
          dbZavpit.DataSetZavpit.tblUnitRow unitRow = Unit.GetRow(dsZ, productRow.Unit);
          tablePrint.Rows.Add(productRow.Product, productRow.Norma, unitRow.Unit, productRow.Weight);
        }
      }
    }
    /// <summary>
    /// Builds the shopping list in tblPrintList from tblRation. A ration row with a ProductId adds
    /// that product, and a row with a MealId adds every product of the meal. A row carrying both
    /// adds both. Quantities are scaled by the number of members, and the last column holds the
    /// shift number of that day's meal as text.
    /// </summary>
    private void FillList()
    {
      if (Data != null)
      {
        dbZavpit.DataSetZavpit dsZ = Data;
        dbZavpitReports.DataSetZavpitReports dsR = Root.Report;
        //Получить список продуктов для печати и их вес
        dbZavpitReports.DataSetZavpitReports.tblPrintListDataTable tablePrint = dsR.tblPrintList;
        dbZavpit.DataSetZavpit.tblRationDataTable tableRation = dsZ.tblRation;
        tablePrint.Rows.Clear();
        // The cast requires the tree root to be a Property; otherwise an InvalidCastException is
        // thrown.
        int MemberNum = ((Property)Root.GetRoot()).MemberNum;        
        foreach (dbZavpit.DataSetZavpit.tblRationRow rationRow in tableRation.Rows)
        {
          if (rationRow.ProductId != 0)
          {
            dbZavpit.DataSetZavpit.tblCatalogRow productRow = Catalog.GetProductRow(Data, rationRow.ProductId);
            string unitValue = Unit.GetRow(Data, productRow.Unit).Unit;
            // Enum.Parse needs rationRow.Meal to be the exact name of a Repast member; any other
            // text throws an ArgumentException.
            Repast repastName = (Repast)Enum.Parse(typeof(Repast), rationRow.Meal);
            int gangNum = ((Days)Root.GetRoot().Find<Days>()).GetDay(rationRow.DayId).GetGangNumber(repastName);
            string gangName = gangNum.ToString();
            // Example: Norma 0.2 and Weight 0.05 with MemberNum 5 give an amount of 1.0 and a
            // weight of 0.25.
            tablePrint.Rows.Add(productRow.Product, productRow.Norma * MemberNum, unitValue, productRow.Weight * MemberNum, "", gangName);
          }
          if (rationRow.MealId != 0)
          {
            dbZavpit.DataSetZavpit.tblCatalogRow[] productsRows = Meal.GetProductListRows(Data, rationRow.MealId);
            foreach (dbZavpit.DataSetZavpit.tblCatalogRow productRow in productsRows)
            {
              string unitValue = Unit.GetRow(Data, productRow.Unit).Unit;
              Repast repastName = (Repast)Enum.Parse(typeof(Repast), rationRow.Meal);
              int gangNum = ((Days)Root.GetRoot().Find<Days>()).GetDay(rationRow.DayId).GetGangNumber(repastName);
              string gangName = gangNum.ToString();
              tablePrint.Rows.Add(productRow.Product, productRow.Norma * MemberNum, unitValue, productRow.Weight * MemberNum, "", gangName);
            }
          }
        }
      }
    }
    /// <summary>
    /// Fills the day list in tblDaysRasklad first, then the product rows in tblPrintRasklad, adding
    /// each product's weight to its day's total. Any exception is shown in a message box, and the
    /// tables are left as far as they were filled.
    /// </summary>
    void FillRasklad()
    {
      try
      {
        if (Data != null)
        {
          dbZavpit.DataSetZavpit dsZ = Data;
          dbZavpitReports.DataSetZavpitReports dsR = Root.Report;
          dbZavpitReports.DataSetZavpitReports.tblDaysRaskladDataTable tableDay = dsR.tblDaysRasklad;
          tableDay.Rows.Clear();
          int MemberNum = ((Property)Root.GetRoot()).MemberNum;
          foreach (dbZavpit.DataSetZavpit.tblDaysRow dayRow in dsZ.tblDays)
          {
            //поиск внешнего ужина первого дня за пределами интервала. Выгрузить дежурство
            int idDay = dayRow.Id;
            Day day = ((Days)Root.Find<Days>()).GetDay(idDay);
            // A first day with a dinner also gets an extra row with Id 0, dated the previous day.
            // It carries the dinner shift and passes through the same shift filter as the day
            // rows.
            if ((day.DayOrder == 1) && Ration.Exist(day, Repast.Ужин))
            {
              int Num = day.GetGangNumber(Repast.Ужин);
              Gang Gang = ((Gangs)Root.GetRoot().Find<Gangs>()).GetGang(Num);
              Gang GangFilter = GetGangFilter() as Gang;
              if ((GangFilter == null) || (Gang.ToString() == GangFilter.ToString()))
              {
                string GangName = Gang.ToString() + ". ";
                // With a shift selected the shift name is left empty, because every row would show
                // the same shift.
                if (GangFilter != null) GangName = "";
                tableDay.Rows.Add(0, day.DayDate.AddDays(-1), GangName);
              }
            }
            // Each day is listed under the shift of its breakfast, and it is skipped when that
            // shift differs from the selected one.
            int GangNum = day.GetGangNumber(Repast.Завтрак);
            Gang Gng = ((Gangs)Root.GetRoot().Find<Gangs>()).GetGang(GangNum);
            Gang GngFilter = GetGangFilter() as Gang;
            if ((GngFilter == null) || (Gng.ToString() == GngFilter.ToString()))
            {
              string GName = Gng.ToString() + ". ";
              if (GngFilter != null) GName = "";
              tableDay.Rows.Add(dayRow.Id, day.DayDate, GName, day.Comment);
            }
          }
          //Выгрузить состав
          dbZavpitReports.DataSetZavpitReports.tblPrintRaskladDataTable tablePrintRationDays = dsR.tblPrintRasklad;
          dbZavpit.DataSetZavpit.tblRationDataTable tableRation = dsZ.tblRation;
          tablePrintRationDays.Rows.Clear();
          // This pass applies no shift filter: product rows are added for every ration row.
          foreach (dbZavpit.DataSetZavpit.tblRationRow rationRow in tableRation.Rows)
          {
            Day day = ((Days)Root.Find<Days>()).GetDay(rationRow.DayId);
            string mealName = rationRow.Meal;
            // DataTable.Rows.Find looks the day up by primary key, so tblDaysRasklad needs a key
            // on its Id column. Days removed by the shift filter have no row here, so their weight
            // is not totalled.
            dbZavpitReports.DataSetZavpitReports.tblDaysRaskladRow drRow = (dbZavpitReports.DataSetZavpitReports.tblDaysRaskladRow)Root.Report.tblDaysRasklad.Rows.Find(rationRow.DayId);
            double weightDay = 0;
            if (drRow != null) weightDay = drRow.Weight;
            // When a ration row has both a MealId and a ProductId, only the meal is used here,
            // unlike FillList.
            if (rationRow.MealId != 0)
            {
              dbZavpit.DataSetZavpit.tblCatalogRow[] productsRows = Meal.GetProductListRows(Data, rationRow.MealId);
              string mlname = Meal.GetName(Data,rationRow.MealId);
              foreach (dbZavpit.DataSetZavpit.tblCatalogRow productRow in productsRows)
              {
                string name = productRow.Product;
                double amount = productRow.Norma * MemberNum;
                string unit = Unit.GetRow(Data, productRow.Unit).Unit;
                double weight = productRow.Weight * MemberNum;
                // Example: with MemberNum 4, a product weighing 0.05 adds 0.2 to the day's total.
                weightDay += weight;
                tablePrintRationDays.Rows.Add(name, amount, unit, weight, "", day.DayDate, mealName, 
                  day.GetGangNumber((Repast)Enum.Parse(typeof(Repast), mealName)).ToString());
              }
            }
            else if (rationRow.ProductId != 0)
            {
              dbZavpit.DataSetZavpit.tblCatalogRow productRow = Catalog.GetProductRow(Data, rationRow.ProductId);
              string name = productRow.Product;
              double amount = productRow.Norma * MemberNum;
              string unit = Unit.GetRow(Data, productRow.Unit).Unit;
              double weight = productRow.Weight * MemberNum;
              weightDay += weight;
              tablePrintRationDays.Rows.Add(name, amount, unit, weight, "", day.DayDate, mealName, 
                day.GetGangNumber((Repast)Enum.Parse(typeof(Repast), mealName)).ToString());
            }
            // The total starts from the weight the day row already holds and is written back after
            // each ration row. Later ration rows for the same day keep adding to it.
            if (drRow != null) drRow.Weight = weightDay;
          }
        }
      }
      catch (Exception e)
      {
        MessageBox.Show(e.Message);
      }
    }
    /// <summary>
    /// Rebuilds the shift choices in the combo box and shows the shift toolbar. It is only reached
    /// for "List" and "Rasklad"; the toolbar starts hidden in frmReport_Load.
    /// </summary>
    private void FillFilter()
    {
      // The first item is a plain string, not a Gang. GetGangFilter therefore gives no Gang for
      // it, and that means "all shifts". The shift chosen before a refill stays chosen.
      string filter = ComboBoxGangs.Text;
      ComboBoxGangs.Items.Clear();
      ComboBoxGangs.Items.Add("Всё");
      Gangs Gangs = (Gangs)Root.GetRoot().Find<Gangs>();
      if (Gangs != null)
      {
        foreach (Node node in Gangs.Children)
        {
          Gang Gang = node as Gang;
          if (Gang != null) ComboBoxGangs.Items.Add(Gang);
        }
        // Selecting raises TextChanged, which fills the tables and refreshes the report.
        RecoveryFilter(filter);
      }
      toolStripGang.Visible = true;
    }
    /// <summary>
    /// Running totals returned by GetVolume: summed product weight and summed norma.
    /// </summary>
    private struct Volume
    {
      public double weight, amount;
    }
    /// <summary>
    /// Sums the weight and norma of one catalog product over every ration of every day. When a
    /// shift is selected, only rations of that shift number count. The product is found in each
    /// ration by its name. With no Data or no Days node the result is zero.
    /// </summary>
    Volume GetVolume(int productId)
    {
      if (Data == null) return new Volume();
      dbZavpit.DataSetZavpit dsZ = Data;
      Volume res = new Volume();
      dbZavpit.DataSetZavpit.tblCatalogRow productRow = Catalog.GetProductRow(dsZ, productId);
      Days daysNode = (Days)Root.GetRoot().Find<Days>();
      if (daysNode == null) return res;
      Gang gangFilter = GetGangFilter() as Gang;
      foreach (Day day in daysNode.GetDays())
      {
        Ration[] rations = day.GetRations();
        foreach (Ration ration in rations)
        {
          bool allow = true;
          allow = ((gangFilter != null) && (ration.GangNumber == gangFilter.Number)) || (gangFilter == null);
          if (allow)
          {
            Node node = ration.Find(productRow.Product);
            Product product = node as Product;
            if (product != null)
            {
              res.weight += product.Weight;
              res.amount += product.Norma;
            }
          }
        }
      }
      return res;
    }
    /// <summary>
    /// Returns the first item whose text equals the combo box text. "Всё" and any text without a
    /// match both mean no filter, because callers cast the result with "as Gang". When two shifts
    /// share a name, the first one wins.
    /// </summary>
    object GetGangFilter()
    {
      foreach (object item in ComboBoxGangs.Items)
        if (item.ToString() == ComboBoxGangs.Text) return item;
      return null;
    }
    /// <summary>
    /// Called after every change of the combo box text. SetReportParametrs refills the List and
    /// Rasklad tables under the new filter before the report is redrawn.
    /// </summary>
    private void ComboBoxGangs_TextChanged(object sender, EventArgs e)
    {

      SetReportParametrs();
      Report.RefreshReport();
    }
    /// <summary>
    /// Regenerates the whole report, including the shift list, from the current tree.
    /// </summary>
    private void Report_ReportRefresh(object sender, CancelEventArgs e)
    {
      GenerateReport(ReportType);
    }
    /// <summary>
    /// Reselects the item whose text equals the saved text; when several match, the last one wins.
    /// If nothing matches, "Всё" is selected. Setting SelectedItem changes the text, so
    /// ComboBoxGangs_TextChanged runs.
    /// </summary>
    void RecoveryFilter(string filterState)
    {
      object item = "Всё";
      foreach (object i in ComboBoxGangs.Items)
        if (i.ToString() == filterState) item = i;
      ComboBoxGangs.SelectedItem = item;
    }
    /// <summary>
    /// Refills the data tables for the list and day reports, loads the matching embedded rdlc
    /// resource and passes the parameters that report type takes.
    /// </summary>
    private void SetReportParametrs()
    {
      string reportName="";
      switch (ReportType)
      {
        case "Catalog": reportName = "Zavpit.ReportCatalog.rdlc"; break;
        case "List":
          FillList();
          reportName = "Zavpit.ReportList.rdlc"; break;
        case "Rasklad":
          FillRasklad();
          reportName="Zavpit.ReportRasklad.rdlc"; break;
        case "DaysList":
          FillRasklad();
          reportName = "Zavpit.ReportDays.rdlc"; break;
      }
      Report.LocalReport.EnableHyperlinks = true;
      Report.LocalReport.ReportEmbeddedResource = reportName;
      string Internet = Contacts.Internet;
      string email = Contacts.email;
      List<ReportParameter> parameters = new List<ReportParameter>();//Способен динамически увеличиваться
      ReportParameter reportParameter = new ReportParameter("Internet", "http://" + Internet);       
      parameters.Add(reportParameter);
      reportParameter = new ReportParameter("email", email);
      parameters.Add(reportParameter);
      string caption = Root.GetRoot().Name;
      reportParameter = new ReportParameter("Caption", caption);
      parameters.Add(reportParameter);
      caption = Root.GetRoot().GetCatalog().Name;
      reportParameter = new ReportParameter("SubCaption", caption);
      parameters.Add(reportParameter);
      ReportParameter gang, gangNumber;
      Gang GangFilter = GetGangFilter() as Gang;
      // No selected shift sends an empty caption and the shift number "*". Shift number 2 sends
      // its name and "2".
      if (GangFilter == null)
      {
        gang = new ReportParameter("GangCaption", ""); //Дежурная смена №
        gangNumber = new ReportParameter("GangNumber", "*");//Дежурная смена №
      }
      else
      {
        gang = new ReportParameter("GangCaption", GangFilter.ToString()); //Дежурная смена №
        gangNumber = new ReportParameter("GangNumber", GangFilter.Number.ToString());//Дежурная смена №
      }
      // Only the List and Rasklad reports get the shift parameters; Rasklad and DaysList get the
      // member count, and only DaysList gets the start date.
      if ((ReportType == "List") || (ReportType == "Rasklad"))
      { 
        parameters.Add(gang); parameters.Add(gangNumber); 
      }
      ReportParameter people = new ReportParameter("People", ((Property)Root.GetRoot()).MemberNum.ToString());
      if ((ReportType == "Rasklad") || (ReportType == "DaysList"))
        parameters.Add(people);
      if (ReportType == "DaysList")
      {
        ReportParameter dateStart = new ReportParameter("DateStart", ((Property)Root.GetRoot()).DateStart.ToString());
        parameters.Add(dateStart);
      }
      Report.LocalReport.SetParameters(parameters.ToArray());
    }
    /// <summary>
    /// Rebuilds the report each time the form is activated, so changes made elsewhere in the tree
    /// show up when the form is reached again.
    /// </summary>
    private void frmReport_Activated(object sender, EventArgs e)
    {
      Report_ReportRefresh(Report, new CancelEventArgs()); 
    }
    /// <summary>
    /// Applies the shared style and size and hides the shift toolbar until FillFilter shows it.
    /// Exceptions thrown here are discarded.
    /// </summary>
    private void frmReport_Load(object sender, EventArgs e)
    {
      try
      {
        Global.SetTotalStyle(this);
        toolStripGang.Visible = false;
        Global.SetSize(this);

        ProgressBar.BackColor = Color.SeaShell;
        ProgressBar.ForeColor = Properties.Settings.Default.BackColor;
      }
      catch { }
    }
    private void toolStripGang_VisibleChanged(object sender, EventArgs e)
    {
      // Rebuilds the label font from the form's current font, keeping it bold whenever the toolbar
      // is shown or hidden.
      toolStripLabelGang.Font = new Font(Font, FontStyle.Bold);
    }

    /// <summary>
    /// Detaches the error handler before aborting, so errors raised while the thread is being
    /// aborted do not reach the form. The button is then reset to start a new export.
    /// </summary>
    private void StopWordExport()
    {
      if (PrintReport != null)
      {
        Word.OnError -= new clsWordReport.OnErrorEventHandler(Word_OnError);
        PrintReport.Abort();
        SetWordButton("&Word");
        ((frmZavpit)ParentForm).PrintMessage("Экспорт отчёта остановлен.");
      }
    }
    /// <summary>
    /// The button's Tag holds the export state. "Stop" asks whether to cancel the running export.
    /// Any other value starts a new export, which runs only for the List and Rasklad reports. Smen
    /// 0 stands for all shifts.
    /// </summary>
    private void toolStripButtonExportToWord_Click(object sender, EventArgs e)
    {
      try
      {
        if (toolStripButtonExportToWord.Tag.ToString() == "Stop")
        {
          frmMessage frm = new frmMessage(MessageBoxButtons.YesNo, "Вы действительно хотите прервать процесс экспорта отчёта?");
          if (frm.ShowDialog() == DialogResult.Yes) StopWordExport();
          return;
        }
        Word = new clsWordReport();
        Word_OnMessage("Запуск процесса экспорта отчёта.");
        Word.OnDeel += new clsWordReport.OnDeelEventHandler(Word_OnDeel);
        Word.OnError += new clsWordReport.OnErrorEventHandler(Word_OnError);
        Word.OnMessage += new clsWordReport.OnMessageEventHandler(Word_OnMessage);
        Gang GangFilter = GetGangFilter() as Gang;
        Word.Rasklad = Root.GetRoot();
        if (ReportType == "List")
        {
          if (GangFilter == null)
          {
            Word.PrintTitule("Общий список закупок");
            Word.Smen = 0;
          }
          else
          {
            Word.Smen = GangFilter.Number;
            string GangName = GangFilter.Name.Trim();
            // A shift name is wrapped in parentheses: shift 3 named "A" gives the title "…смены №3
            // (A)". An empty name leaves a trailing space.
            if (GangName != "") GangName = "(" + GangName + ")";
            Word.PrintTitule("Список закупок продуктов дежурной смены №" + Word.Smen.ToString() + " " + GangName);
          }
          PrintReport = new Thread(new ThreadStart(Word.PrintListReport));
        }
        else if (ReportType == "Rasklad")
        {
          if (GangFilter == null)
          {
            Word.Smen = 0;
            Word.PrintTitule("Раскладка");
          }
          else
          {
            Word.Smen = GangFilter.Number;
            string GangName = GangFilter.Name.Trim();
            if (GangName != "") GangName = "(" + GangName + ")";
            Word.PrintTitule("Раскладка дежурной смены №" + Word.Smen.ToString() + " " + GangName);
          }
          PrintReport = new Thread(new ThreadStart(Word.PrintRaskladReport));
        }
        else return;
        PrintReport.Start();
        // If the thread has already finished, the button stays on Word.
        if (PrintReport.IsAlive) SetWordButton("&Стоп");
      }
      catch (Exception ex) { ((frmZavpit)ParentForm).PrintError("Невозможно выполнить экспорт отчёта!", ex); }
    }
    /// <summary>
    /// Accepts the text with or without the "&amp;" mnemonic. The Tag written here is what the
    /// click handler tests. The shift combo box is disabled while exporting, so the filter cannot
    /// change during an export.
    /// </summary>
    private void SetWordButton(string text)
    {
      switch (text)
      {
        case "Word":
        case "&Word":
          {
            ComboBoxGangs.Enabled = true;
            toolStripButtonExportToWord.Text = "&Word";
            toolStripButtonExportToWord.ToolTipText = "Экспорт в MS Word";
            toolStripButtonExportToWord.Tag = "Word";
            break;
          }
        case "Стоп":
        case "&Стоп":
          {
            ComboBoxGangs.Enabled = false;
            toolStripButtonExportToWord.Text = "&Стоп";
            toolStripButtonExportToWord.ToolTipText = "Остановить экспорт в MS Word";
            toolStripButtonExportToWord.Tag = "Stop";
            break;
          }
      }
    }
    /// <summary>
    /// Raised from the export thread. Invoke runs the handler on the UI thread and blocks the
    /// worker until it returns.
    /// </summary>
    void Word_OnMessage(string message)
    {
      if (toolStripGang.InvokeRequired)
      {
        dlgPrintString df = Word_OnMessage;
        toolStripGang.Invoke(df, new object[] { message });
      }
      else
      {
        ((frmZavpit)ParentForm).PrintMessage(message);
        // Every message, including the starting one, sets the button back to Word.
        // toolStripButtonExportToWord_Click then switches it to Stop.
        SetWordButton("&Word");
      }
    }
    /// <summary>
    /// Marshalled to the UI thread like Word_OnMessage. It hides the progress bar and shows the
    /// error through the parent form.
    /// </summary>
    void Word_OnError(ref Exception e)
    {
      if (toolStripGang.InvokeRequired)
      {
        dlgPrintError df = Word_OnError;
        toolStripGang.Invoke(df, new object[] { e });
      }
      else
      {
        ProgressBar.Visible = false;
        toolStripButtonExportToWord.Enabled = true;
        ((frmZavpit)ParentForm).PrintError("Невозможно выполнить экспорт отчёта в MS Word!", e);
      }
    }
    /// <summary>
    /// ProgressBar.Value must stay within the bar's range (0 to 100 by default); a value outside it
    /// throws an ArgumentOutOfRangeException.
    /// </summary>
    void Word_OnDeel(int percent)
    {
      if (toolStripGang.InvokeRequired)
      {
        dlgSetValue df = Word_OnDeel;
        toolStripGang.Invoke(df, new object[] { percent });
      }
      else
      {
        ProgressBar.Visible = true;
        ProgressBar.Value = percent;
      }
    }
    /// <summary>
    /// While an export thread is alive, closing asks for confirmation. Yes aborts the export and
    /// lets the form close; No cancels the close.
    /// </summary>
    private void frmReport_FormClosing(object sender, FormClosingEventArgs e)
    {
      if (PrintReport != null)
      {
        if (PrintReport.IsAlive)
        {
          string message = "Выполняется экспорт отчёта в Word.\nПрервать процесс?";
          frmMessage frm = new frmMessage(MessageBoxButtons.YesNo, message);
          if (frm.ShowDialog() == DialogResult.Yes)
          {
            StopWordExport();
          }
          else e.Cancel = true;
        }
      }
    }
  }
}
