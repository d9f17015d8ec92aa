// Stand-in for Microsoft.Office.Interop.Excel: Worksheet, its cells (held in memory) and its chart objects.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;

namespace Microsoft.Office.Interop.Excel
{
    public class Worksheet
    {
        internal const int RowCapacity = 1048576;
        internal const int ColumnCapacity = 16384;

        internal readonly Dictionary<(int Row, int Column), Cell> CellStore = new Dictionary<(int, int), Cell>();
        internal readonly List<FormatRecord> Formats = new List<FormatRecord>();
        internal readonly Dictionary<int, double> ColumnWidths = new Dictionary<int, double>();
        private readonly ChartObjects _chartObjects = new ChartObjects();

        internal Worksheet(Workbook workbook, string name)
        {
            Parent = workbook;
            Name = name;
        }

        public string Name { get; set; }
        public object Parent { get; }
        public Application Application => ((Workbook)Parent).Application;

        /// <summary>
        /// All three protection flags are fixed at false in this stub, whereas Excel reports
        /// whether the sheet's contents, scenarios or drawing objects are actually protected.
        /// </summary>
        public bool ProtectContents => false;
        public bool ProtectionMode => false;
        public bool ProtectDrawingObjects => false;

        public Range Cells => new Range(this, 1, 1, RowCapacity, ColumnCapacity);
        public Range Rows => new Range(this, 1, 1, RowCapacity, ColumnCapacity, Microsoft.Office.Interop.Excel.Range.Kind.Rows);
        public Range Columns => new Range(this, 1, 1, RowCapacity, ColumnCapacity, Microsoft.Office.Interop.Excel.Range.Kind.Columns);

        /// <summary>The rectangle around all filled cells; A1 on an empty sheet, as in Excel.</summary>
        public Range UsedRange
        {
            get
            {
                if (CellStore.Count == 0) return new Range(this, 1, 1, 1, 1);
                return new Range(this, CellStore.Keys.Min(k => k.Row), CellStore.Keys.Min(k => k.Column),
                                 CellStore.Keys.Max(k => k.Row), CellStore.Keys.Max(k => k.Column));
            }
        }

        /// <summary>Cell1 and Cell2 are addresses ("A1", "A1:C5", "A:A") or ranges; two give the rectangle around both.</summary>
        public Range Range(object Cell1, object Cell2 = null)
        {
            var first = ToRange(Cell1);
            if (Cell2 == null || Cell2 is System.Reflection.Missing) return first;
            var second = ToRange(Cell2);
            return new Range(this, Math.Min(first.Top, second.Top), Math.Min(first.Left, second.Left),
                             Math.Max(first.Bottom, second.Bottom), Math.Max(first.Right, second.Right));
        }

        public object ChartObjects(object Index = null)
        {
            if (Index == null || Index is System.Reflection.Missing) return _chartObjects;
            return _chartObjects.Item(Index);
        }

        public void Activate()
        {
            var workbook = (Workbook)Parent;
            workbook.ActiveSheet = this;
            workbook.Activate();
        }

        private Range ToRange(object cell)
        {
            if (cell is Range range) return range;
            // Only plain A1-style addresses parse here: a defined name, or a comma-separated union
            // such as "A1,C3", fails the pattern and throws, while Excel resolves defined names
            // and returns a multi-area range for a union.
            var parts = ((string)cell).Replace("$", "").Split(':');
            var start = ParseAddress(parts[0], true);
            var end = ParseAddress(parts.Length > 1 ? parts[1] : parts[0], false);
            return new Range(this, start.Row, start.Column, end.Row, end.Column);
        }

        /// <summary>"B3" gives row 3, column 2; a column alone ("B") or a row alone ("3") spans the whole sheet.</summary>
        private static (int Row, int Column) ParseAddress(string address, bool isStart)
        {
            var match = Regex.Match(address.Trim().ToUpperInvariant(), "^([A-Z]*)([0-9]*)$");
            if (!match.Success || address.Trim().Length == 0) throw new System.Runtime.InteropServices.COMException("Exception from HRESULT: 0x800A03EC", unchecked((int)0x800A03EC));
            int column = 0;
            foreach (char c in match.Groups[1].Value) column = column * 26 + (c - 'A' + 1);
            int row = match.Groups[2].Value.Length > 0 ? int.Parse(match.Groups[2].Value) : 0;
            if (column == 0) column = isStart ? 1 : ColumnCapacity;
            if (row == 0) row = isStart ? 1 : RowCapacity;
            if (row > RowCapacity || column > ColumnCapacity) throw new System.Runtime.InteropServices.COMException("Exception from HRESULT: 0x800A03EC", unchecked((int)0x800A03EC));
            return (row, column);
        }

        internal void SetCell(int row, int column, object value)
        {
            if (value == null || value is System.Reflection.Missing || (value is string empty && empty.Length == 0))
            {
                CellStore.Remove((row, column));
                return;
            }
            var cell = new Cell();
            if (value is string text && text.StartsWith("'"))
                cell.Value = text.Substring(1);
            else if (value is string formula && (formula.StartsWith("=") || formula.StartsWith("@")))
                cell.Formula = formula;
            else
                cell.Value = value;
            CellStore[(row, column)] = cell;
        }

        internal Cell GetCell(int row, int column) => CellStore.TryGetValue((row, column), out var cell) ? cell : null;

        internal object GetFormat(int row, int column, string key)
        {
            var record = Formats.LastOrDefault(f => f.Key == key && f.Contains(row, column));
            return record?.Value;
        }
    }

    /// <summary>What one cell holds: a value, or a formula that the stand-in does not calculate.</summary>
    internal sealed class Cell
    {
        public object Value;
        public string Formula;
    }

    internal sealed class FormatRecord
    {
        public int Top, Left, Bottom, Right;
        public string Key;
        public object Value;

        public bool Contains(int row, int column) => row >= Top && row <= Bottom && column >= Left && column <= Right;
    }
}
