/*
 * Gives DataTable subclasses typed rows. The constructor takes a factory that DataTable reaches
 * through NewRowFromBuilder, so added rows come out as TRow, or as plain DataRow when the factory
 * is null. AddColumn and AddKey build the schema, and FindById looks rows up by primary key.
 * Enumeration skips deleted rows, so LINQ queries over a table see only live ones. TypedRow reads
 * a field and turns DBNull into the type's default.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;

namespace dbZavpit
{
    /// <summary>
    /// Base of the hand-written typed tables: rows of type TRow, enumerated without deleted ones.
    /// </summary>
    public class TypedTable<TRow> : DataTable, IEnumerable<TRow> where TRow : DataRow
    {
        readonly Func<DataRowBuilder, TRow> create;

        protected TypedTable(string name, Func<DataRowBuilder, TRow> create) : base(name)
        {
            this.create = create;
        }

        protected DataColumn AddColumn(string name, Type type, object defaultValue = null)
        {
            DataColumn c = Columns.Add(name, type);
            // A null default leaves the column's default as DBNull.
            if (defaultValue != null) c.DefaultValue = defaultValue;
            return c;
        }

        protected void AddKey(string name)
        {
            DataColumn c = AddColumn(name, typeof(int));
            c.AutoIncrement = true;
            c.AutoIncrementSeed = 1;
            // This replaces any earlier key, and the first row gets 1.
            PrimaryKey = new[] { c };
        }

        public int Count { get { return Rows.Count; } }

        public TRow this[int index] { get { return (TRow)Rows[index]; } }

        public TRow FindById(int id)
        {
            // Rows.Find needs a primary key and throws MissingPrimaryKeyException on a table
            // without one. A deleted row gives null.
            TRow row = Rows.Find(id) as TRow;
            return row == null || row.RowState == DataRowState.Deleted ? null : row;
        }

        protected override Type GetRowType() { return typeof(TRow); }

        protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
        {
            return create == null ? base.NewRowFromBuilder(builder) : create(builder);
        }

        public IEnumerator<TRow> GetEnumerator()
        {
            foreach (TRow row in Rows)
                if (row.RowState != DataRowState.Deleted) yield return row;
        }

        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>
    /// Base of the typed rows: a null field reads as the type's default.
    /// </summary>
    public class TypedRow : DataRow
    {
        protected internal TypedRow(DataRowBuilder builder) : base(builder) { }

        protected T Get<T>(string column)
        {
            object value = this[column];
            // Unboxing needs the exact type, so Get<double> on an int field throws
            // InvalidCastException. Example: an unset string reads null and an unset int reads 0.
            return value == DBNull.Value ? default(T) : (T)value;
        }
    }
}
