/*
 * Holds four flat output tables that the constructor builds: catalogue lines, purchase-list lines,
 * ration lines per meal, and one line per day. Unlike the plan's tables, they carry product, unit
 * and shift names as text rather than ids. Only two of the tables have typed rows, and only the
 * per-day table has a key. Property creates one instance alongside each plan.
 */
using System;
using System.Data;
using dbZavpit;

namespace dbZavpitReports
{
    /// <summary>
    /// The tables that the report form fills and the reports and the Word export read.
    /// </summary>
    public class DataSetZavpitReports : DataSet
    {
        public tblPrintCatalogDataTable tblPrintCatalog { get; private set; }
        public tblPrintListDataTable tblPrintList { get; private set; }
        public tblPrintRaskladDataTable tblPrintRasklad { get; private set; }
        public tblDaysRaskladDataTable tblDaysRasklad { get; private set; }

        public DataSetZavpitReports()
        {
            DataSetName = "DataSetZavpitReports";
            Tables.AddRange(new DataTable[] {
                tblPrintCatalog = new tblPrintCatalogDataTable(), tblPrintList = new tblPrintListDataTable(),
                tblPrintRasklad = new tblPrintRaskladDataTable(), tblDaysRasklad = new tblDaysRaskladDataTable() });
        }

        /// <summary>
        /// A null factory makes this table hold plain DataRow rows, so their fields are read by
        /// column name.
        /// </summary>
        public class tblPrintCatalogDataTable : TypedTable<DataRow>
        {
            public tblPrintCatalogDataTable() : base("tblPrintCatalog", null)
            {
                AddColumn("Product", typeof(string));
                AddColumn("Norma", typeof(double));
                // Unit here is the unit's name as text, where the catalogue stores the unit's int
                // id.
                AddColumn("Unit", typeof(string));
                AddColumn("Weight", typeof(double));
            }
        }

        /// <summary>
        /// No key: a product comes once for every ration row that holds it.
        /// </summary>
        public class tblPrintListDataTable : TypedTable<tblPrintListRow>
        {
            public tblPrintListDataTable() : base("tblPrintList", b => new tblPrintListRow(b))
            {
                AddColumn("Product", typeof(string));
                AddColumn("Amount", typeof(double));
                AddColumn("Unit", typeof(string));
                AddColumn("Weight", typeof(double));
                AddColumn("Comment", typeof(string));
                // Gang is text here, where the plan identifies its shifts by number.
                AddColumn("Gang", typeof(string));
            }
        }

        /// <summary>
        /// These properties have no setters, so a row's values are given when the row is added.
        /// </summary>
        public class tblPrintListRow : TypedRow
        {
            internal tblPrintListRow(DataRowBuilder b) : base(b) { }
            public string Product { get { return Get<string>("Product"); } }
            public double Amount { get { return Get<double>("Amount"); } }
            public string Unit { get { return Get<string>("Unit"); } }
            public double Weight { get { return Get<double>("Weight"); } }
            public string Comment { get { return Get<string>("Comment"); } }
            public string Gang { get { return Get<string>("Gang"); } }
        }

        public class tblPrintRaskladDataTable : TypedTable<DataRow>
        {
            public tblPrintRaskladDataTable() : base("tblPrintRasklad", null)
            {
                AddColumn("Product", typeof(string));
                AddColumn("Amount", typeof(double));
                AddColumn("Unit", typeof(string));
                AddColumn("Weight", typeof(double));
                AddColumn("Comment", typeof(string));
                // Date and Meal, together with Gang, tie each row to one meal of one day.
                AddColumn("Date", typeof(DateTime));
                AddColumn("Meal", typeof(string));
                AddColumn("Gang", typeof(string));
            }
        }

        public class tblDaysRaskladDataTable : TypedTable<tblDaysRaskladRow>
        {
            public tblDaysRaskladDataTable() : base("tblDaysRasklad", b => new tblDaysRaskladRow(b))
            {
                // Id is a key without auto-numbering, so each row must be added with its own Id; a
                // repeated Id throws ConstraintException.
                PrimaryKey = new[] { AddColumn("Id", typeof(int)) };
                AddColumn("Date", typeof(DateTime));
                AddColumn("Gang", typeof(string));
                AddColumn("Comment", typeof(string));
                // Weight starts at 0 and has a setter, so a day's total can be accumulated onto
                // it.
                AddColumn("Weight", typeof(double), 0.0);
            }
        }

        public class tblDaysRaskladRow : TypedRow
        {
            internal tblDaysRaskladRow(DataRowBuilder b) : base(b) { }
            public double Weight { get { return Get<double>("Weight"); } set { this["Weight"] = value; } }
        }
    }
}
