// Stand-in for Microsoft Word's interop assembly (Word is a host program that can't run here).
// It holds only the members that Zavpit5's clsWord calls. It keeps the document's text as the
// code types it: the header, the footer, the paragraphs and each table as rows of cells that the
// selection moves through and merges. After each change it writes that text to the file named by
// the environment variable ZAVPIT_WORD_OUTPUT (by default zavpit-word.txt in the temp folder).
// Formatting (fonts, borders, shading, margins, views) is accepted and kept, not drawn.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;

namespace Microsoft.Office.Interop.Word
{
    /// <summary>
    /// Calls made through Selection, Cells, Fields and Tables all pass to one Document, which holds
    /// the caret as a body block index plus a row and a cell. Each change lands in the header, the
    /// footer or the caret's paragraph or cell, whichever the view's SeekView picks. Merging
    /// depends on call order: an extending MoveRight records a cell count, and the next Cells.Merge
    /// uses it. Moving past a table's last row puts the caret in the block after the table.
    /// </summary>
    public enum WdUnits { wdCharacter = 1, wdLine = 5, wdCell = 12 }
    public enum WdMovementType { wdMove = 0, wdExtend = 1 }
    /// <summary>The codes that clsWord.Border uses.</summary>
    public enum WdBorderType
    {
        wdBorderTop = -1, wdBorderLeft = -2, wdBorderBottom = -3, wdBorderRight = -4,
        wdBorderHorizontal = -5, wdBorderVertical = -6, wdBorderDiagonalDown = -7, wdBorderDiagonalUp = -8
    }
    public enum WdLineStyle { wdLineStyleNone = 0, wdLineStyleSingle = 1, wdLineStyleDot = 2 }
    public enum WdLineWidth { wdLineWidth025pt = 2, wdLineWidth050pt = 4, wdLineWidth300pt = 24 }
    public enum WdColor { wdColorAutomatic = -16777216 }
    public enum WdParagraphAlignment { wdAlignParagraphLeft, wdAlignParagraphCenter, wdAlignParagraphRight, wdAlignParagraphJustify }
    public enum WdRowAlignment { wdAlignRowLeft, wdAlignRowCenter, wdAlignRowRight }
    public enum WdPreferredWidthType { wdPreferredWidthPercent = 2 }
    public enum WdTabAlignment { wdAlignTabLeft }
    public enum WdTabLeader { wdTabLeaderSpaces }
    public enum WdOrientation { wdOrientPortrait, wdOrientLandscape }
    public enum WdSpecialPane { wdPaneNone }
    public enum WdViewType { wdNormalView = 1, wdOutlineView = 2, wdPrintView = 3 }
    public enum WdSeekView { wdSeekMainDocument, wdSeekCurrentPageHeader = 9, wdSeekCurrentPageFooter = 10 }
    public enum WdDefaultTableBehavior { wdWord9TableBehavior = 1 }
    public enum WdAutoFitBehavior { wdAutoFitContent = 1 }
    public enum WdFieldType { wdFieldPage = 33 }
    public enum WdBreakType { wdPageBreak = 7 }

    public class Application
    {
        public bool Visible { get; set; }
        public Documents Documents { get; private set; }
        public Document ActiveDocument { get { return Documents.Last; } }

        public Application() { Documents = new Documents(this); }

        public float CentimetersToPoints(float centimeters) { return centimeters * 72f / 2.54f; }
    }

    public class ApplicationClass : Application { }

    public class Documents
    {
        readonly Application application;
        readonly List<Document> documents = new List<Document>();
        internal Document Last { get { return documents.Last(); } }

        internal Documents(Application application) { this.application = application; }

        public Document Add()
        {
            var document = new Document(application);
            documents.Add(document);
            return document;
        }
    }

    public class Range { }

    public class Shading { public object BackgroundPatternColor { get; set; } }

    public class Border
    {
        public object LineStyle { get; set; }
        public object LineWidth { get; set; }
        public object Color { get; set; }
    }

    public class Borders
    {
        readonly Dictionary<int, Border> borders = new Dictionary<int, Border>();

        public Border this[object type]
        {
            get
            {
                int key = Convert.ToInt32(type);
                if (!borders.ContainsKey(key)) borders[key] = new Border();
                return borders[key];
            }
        }
    }

    public class Column
    {
        public object PreferredWidthType { get; set; }
        public float PreferredWidth { get; set; }
    }

    public class Rows { public object Alignment { get; set; } }

    /// <summary>A collection indexed from 1, as Word's are.</summary>
    public class Items<T>
    {
        readonly List<T> items;
        internal Items(IEnumerable<T> items) { this.items = items.ToList(); }
        public T this[int index] { get { return items[index - 1]; } }
    }

    /// <summary>A table: rows of cells; a merged cell spans several of the table's columns.</summary>
    public class Table
    {
        internal readonly List<List<Cell>> Grid = new List<List<Cell>>();

        internal Table(int rows, int cols)
        {
            for (int r = 0; r < rows; r++)
                Grid.Add(Enumerable.Range(0, cols).Select(c => new Cell { First = c, Last = c }).ToList());
            Columns = new Items<Column>(Enumerable.Range(0, cols).Select(c => new Column()));
            Borders = new Borders();
            Shading = new Shading();
            Rows = new Rows();
        }

        public object PreferredWidthType { get; set; }
        public float PreferredWidth { get; set; }
        public Borders Borders { get; private set; }
        public Shading Shading { get; private set; }
        public Rows Rows { get; private set; }
        public Items<Column> Columns { get; private set; }
    }

    public class Tables
    {
        readonly Document document;
        internal Tables(Document document) { this.document = document; }

        /// <summary>The table the selection is in (1-based as in Word).</summary>
        public Table this[int index] { get { return document.CurrentTable; } }

        /// <summary>
        /// The range and both behaviour arguments are ignored, and the table goes in at the caret.
        /// Word instead places the table at the given range.
        /// </summary>
        public Table Add(Range range, int NumRows, int NumColumns, object DefaultTableBehavior = null, object AutoFitBehavior = null)
        {
            return document.AddTable(NumRows, NumColumns);
        }
    }

    public class Cell
    {
        internal int First, Last;
        internal readonly StringBuilder Text = new StringBuilder();
    }

    public class Cells
    {
        readonly Document document;
        internal Cells(Document document) { this.document = document; Shading = new Shading(); Borders = new Borders(); }
        public Shading Shading { get; private set; }
        public Borders Borders { get; private set; }
        public void Merge() { document.MergeSelection(); }
    }

    public class Font
    {
        public float Size { get; set; }
        public bool Bold { get; set; }
        public bool Italic { get; set; }
        public string Name { get; set; }
    }

    /// <summary>
    /// In this stub Add stores nothing, while Word adds a tab stop at the given position.
    /// </summary>
    public class TabStops { public void Add(float Position, object Alignment = null, object Leader = null) { } }

    public class ParagraphFormat
    {
        public ParagraphFormat() { TabStops = new TabStops(); }
        public object Alignment { get; set; }
        public TabStops TabStops { get; private set; }
    }

    public class PageSetup
    {
        public float LeftMargin { get; set; }
        public float RightMargin { get; set; }
        public float TopMargin { get; set; }
        public float BottomMargin { get; set; }
        public float HeaderDistance { get; set; }
        public float FooterDistance { get; set; }
        public object Orientation { get; set; }
    }

    public class Zoom { public int Percentage { get; set; } }

    public class View
    {
        public View() { Zoom = new Zoom(); Type = WdViewType.wdNormalView; }
        public WdSpecialPane SplitSpecial { get; set; }
        public WdViewType Type { get; set; }
        public WdSeekView SeekView { get; set; }
        public Zoom Zoom { get; private set; }
    }

    public class Pane
    {
        public Pane(View view) { View = view; }
        public View View { get; private set; }
        /// <summary>
        /// Does nothing here, while Word closes the pane.
        /// </summary>
        public void Close() { }
    }

    public class Fields
    {
        readonly Document document;
        internal Fields(Document document) { this.document = document; }
        /// <summary>
        /// Types the literal text {PAGE} instead of inserting a field. In Word, a PAGE field shows
        /// the current page number.
        /// </summary>
        public void Add(Range Range, object Type = null) { document.Type("{PAGE}"); }
    }

    public class Window
    {
        internal Window(Document document)
        {
            Document = document;
            View = new View();
            ActivePane = new Pane(View);
            Panes = new Items<Pane>(new[] { ActivePane, ActivePane });
            Selection = new Selection(document);
        }

        public Application Application { get { return Document.Application; } }
        public Document Document { get; private set; }
        public Selection Selection { get; private set; }
        public View View { get; private set; }
        public Pane ActivePane { get; private set; }
        public Items<Pane> Panes { get; private set; }
    }

    /// <summary>The selection: typing, paragraphs and moves through the document.</summary>
    public class Selection
    {
        readonly Document document;

        internal Selection(Document document)
        {
            this.document = document;
            Font = new Font();
            ParagraphFormat = new ParagraphFormat();
            PageSetup = new PageSetup();
            Tables = new Tables(document);
            Cells = new Cells(document);
            Fields = new Fields(document);
            Range = new Range();
        }

        public Font Font { get; private set; }
        public ParagraphFormat ParagraphFormat { get; private set; }
        public PageSetup PageSetup { get; private set; }
        public Tables Tables { get; private set; }
        public Cells Cells { get; private set; }
        public Fields Fields { get; private set; }
        public Range Range { get; private set; }

        /// <summary>Inserts the text after the selection and selects it.</summary>
        public void InsertAfter(string Text) { document.Type(Text); document.SelectedText = Text; }

        /// <summary>Types over what is selected.</summary>
        public void TypeText(string Text) { document.Type(Text); }

        public void TypeParagraph() { document.Paragraph(); }

        /// <summary>
        /// The break type is ignored and a new paragraph starts. Word inserts the requested break,
        /// such as a page break.
        /// </summary>
        public void InsertBreak(object Type = null) { document.Paragraph(); }

        /// <summary>
        /// Font, Unicode and Bias are ignored and the number is simply cast to a char. Word takes
        /// the character from the named symbol font.
        /// </summary>
        public void InsertSymbol(int CharacterNumber, object Font = null, object Unicode = null, object Bias = null)
        {
            document.Type(((char)CharacterNumber).ToString());
        }

        /// <summary>
        /// Returns nothing, while Word's move methods return the number of units moved.
        /// </summary>
        public void MoveRight(object Unit = null, object Count = null, object Extend = null)
        {
            document.Move(Unit == null ? WdUnits.wdCharacter : (WdUnits)Convert.ToInt32(Unit), Count == null ? 1 : Convert.ToInt32(Count),
                Extend != null && Convert.ToInt32(Extend) == (int)WdMovementType.wdExtend);
        }

        /// <summary>
        /// Extend is ignored here, while in Word wdExtend widens the selection to the left.
        /// </summary>
        public void MoveLeft(object Unit = null, object Count = null, object Extend = null)
        {
            document.Move(Unit == null ? WdUnits.wdCharacter : (WdUnits)Convert.ToInt32(Unit), -(Count == null ? 1 : Convert.ToInt32(Count)), false);
        }

        /// <summary>
        /// Unit and Extend are ignored, and the caret only changes table rows, so outside a table
        /// nothing moves. Word moves by the given unit anywhere in the text.
        /// </summary>
        public void MoveDown(object Unit = null, object Count = null, object Extend = null)
        {
            document.MoveRow(Count == null ? 1 : Convert.ToInt32(Count));
        }

        public void MoveUp(object Unit = null, object Count = null, object Extend = null)
        {
            document.MoveRow(-(Count == null ? 1 : Convert.ToInt32(Count)));
        }
    }

    /// <summary>
    /// The document's text: header, footer and a body of paragraphs and tables, with the caret in
    /// a paragraph or in a table's cell.
    /// </summary>
    public class Document
    {
        readonly StringBuilder header = new StringBuilder(), footer = new StringBuilder();
        readonly List<object> body = new List<object> { new StringBuilder() };
        int block;          // the body's block that holds the caret
        int row, cell;      // the caret's cell when that block is a table
        bool cellSelected;  // a whole cell is selected: a move left only collapses it
        int extend;         // cells taken in by an extending move
        internal string SelectedText;

        internal Document(Application application)
        {
            Application = application;
            ActiveWindow = new Window(this);
            Tables = new Tables(this);
        }

        public Application Application { get; private set; }
        public Window ActiveWindow { get; private set; }
        public Tables Tables { get; private set; }
        public PageSetup PageSetup { get { return ActiveWindow.Selection.PageSetup; } }

        /// <summary>
        /// Does nothing here, while Word makes this document the active one.
        /// </summary>
        public void Activate() { }

        internal Table CurrentTable { get { return body[block] as Table; } }

        Cell CurrentCell { get { return CurrentTable.Grid[row][cell]; } }

        StringBuilder Story
        {
            get
            {
                switch (ActiveWindow.ActivePane.View.SeekView)
                {
                    case WdSeekView.wdSeekCurrentPageHeader: return header;
                    case WdSeekView.wdSeekCurrentPageFooter: return footer;
                }
                return CurrentTable != null ? CurrentCell.Text : (StringBuilder)body[block];
            }
        }

        internal void Type(string text)
        {
            StringBuilder story = Story;
            // Text that InsertAfter left selected is typed over.
            if (SelectedText != null && story.ToString().EndsWith(SelectedText))
                story.Length -= SelectedText.Length;
            SelectedText = null;
            story.Append(text);
            cellSelected = false;
            Save();
        }

        internal void Paragraph()
        {
            SelectedText = null;
            if (Story != body[block]) Story.Append('\n');
            else body.Insert(++block, new StringBuilder());
            Save();
        }

        internal Table AddTable(int rows, int cols)
        {
            // A table goes in before the caret's paragraph, after any text typed in it.
            if (CurrentTable != null || ((StringBuilder)body[block]).Length > 0) body.Insert(++block, new StringBuilder());
            var table = new Table(rows, cols);
            body.Insert(block, table);
            row = cell = 0;
            cellSelected = false;
            Save();
            return table;
        }

        internal void Move(WdUnits unit, int count, bool extendSelection)
        {
            SelectedText = null;
            if (CurrentTable == null) return;
            if (extendSelection) { extend = count; return; }
            bool byCell = unit == WdUnits.wdCell;
            for (int i = 0; i < Math.Abs(count) && CurrentTable != null; i++)
            {
                if (count < 0 && cellSelected && !byCell) cellSelected = false;
                else StepCell(count > 0 ? 1 : -1);
            }
            // Moving by cells selects the new cell's text, if it has any.
            cellSelected = byCell && CurrentTable != null && CurrentCell.Text.Length > 0;
        }

        void StepCell(int step)
        {
            var grid = CurrentTable.Grid;
            cell += step;
            if (cell >= grid[row].Count) { cell = 0; row++; }
            if (cell < 0) { if (row == 0) { cell = 0; return; } row--; cell = grid[row].Count - 1; }
            if (row >= grid.Count) LeaveTable();
        }

        internal void MoveRow(int count)
        {
            SelectedText = null;
            cellSelected = false;
            if (CurrentTable == null) return;
            // The caret keeps to the right edge of its cell.
            int column = CurrentCell.Last;
            row += count;
            if (row >= CurrentTable.Grid.Count) { LeaveTable(); return; }
            row = Math.Max(row, 0);
            List<Cell> cells = CurrentTable.Grid[row];
            cell = Math.Max(0, cells.FindLastIndex(c => c.First <= column));
        }

        void LeaveTable()
        {
            block++;
            row = cell = 0;
        }

        /// <summary>Merges the cells that the last extending move took in, from the caret's cell.</summary>
        internal void MergeSelection()
        {
            if (CurrentTable == null) return;
            List<Cell> cells = CurrentTable.Grid[row];
            int count = Math.Min(Math.Max(extend, 1), cells.Count - cell);
            Cell first = cells[cell];
            foreach (Cell other in cells.GetRange(cell + 1, count - 1))
            {
                if (first.Text.Length > 0 && other.Text.Length > 0) first.Text.Append('\n');
                first.Text.Append(other.Text);
                first.Last = other.Last;
            }
            cells.RemoveRange(cell + 1, count - 1);
            extend = 0;
            cellSelected = true;
            Save();
        }

        public override string ToString()
        {
            var text = new StringBuilder();
            text.AppendLine("[Header]").AppendLine(header.ToString()).AppendLine("[Footer]").AppendLine(footer.ToString()).AppendLine("[Body]");
            foreach (object item in body)
            {
                var table = item as Table;
                if (table == null) { text.AppendLine(item.ToString()); continue; }
                foreach (List<Cell> cells in table.Grid)
                    text.AppendLine("| " + string.Join(" | ", cells.Select(c => c.Text.ToString().Replace('\n', ' '))) + " |");
            }
            return text.ToString();
        }

        void Save()
        {
            string path = Environment.GetEnvironmentVariable("ZAVPIT_WORD_OUTPUT");
            if (string.IsNullOrEmpty(path)) path = Path.Combine(Path.GetTempPath(), "zavpit-word.txt");
            File.WriteAllText(path, ToString());
        }
    }
}
