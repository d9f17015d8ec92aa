// Stand-in for Microsoft.Office.Interop.Excel: Range, a rectangle (or a set) of cells of a stand-in worksheet.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.Excel
{
    public class Range : IEnumerable
    {
        internal enum Kind { Cells, Rows, Columns }

        private readonly Worksheet _sheet;
        private readonly Kind _kind;
        private readonly List<(int Row, int Column)> _cells;

        internal Range(Worksheet sheet, int top, int left, int bottom, int right, Kind kind = Kind.Cells, List<(int, int)> cells = null)
        {
            _sheet = sheet;
            Top = top;
            Left = left;
            Bottom = bottom;
            Right = right;
            _kind = kind;
            _cells = cells;
        }

        internal int Top { get; }
        internal int Left { get; }
        internal int Bottom { get; }
        internal int Right { get; }

        public Worksheet Worksheet => _sheet;
        public object Parent => _sheet;
        public Application Application => _sheet.Application;
        public int Row => Top;
        public int Column => Left;

        /// <summary>Rows or columns for Rows/Columns, otherwise cells.</summary>
        public int Count
        {
            get
            {
                switch (_kind)
                {
                    case Kind.Rows: return Bottom - Top + 1;
                    case Kind.Columns: return Right - Left + 1;
                    default: return _cells?.Count ?? checked((Bottom - Top + 1) * (Right - Left + 1));
                }
            }
        }

        public Range Cells => new Range(_sheet, Top, Left, Bottom, Right);
        public Range Rows => new Range(_sheet, Top, Left, Bottom, Right, Kind.Rows);
        public Range Columns => new Range(_sheet, Top, Left, Bottom, Right, Kind.Columns);
        public Range EntireRow => new Range(_sheet, Top, 1, Bottom, Worksheet.ColumnCapacity);

        /// <summary>(row, column) counts from this range's top left cell; one index counts rows, columns or cells; a text index is an address.</summary>
        public Range this[object RowIndex, object ColumnIndex = null]
        {
            get
            {
                if (ColumnIndex == null || ColumnIndex is Missing)
                {
                    if (RowIndex is string address) return _sheet.Range(address);
                    int index = Convert.ToInt32(RowIndex);
                    switch (_kind)
                    {
                        case Kind.Rows: return new Range(_sheet, Top + index - 1, Left, Top + index - 1, Right);
                        case Kind.Columns: return new Range(_sheet, Top, Left + index - 1, Bottom, Left + index - 1);
                        default:
                            int width = Right - Left + 1;
                            return Cell(Top + (index - 1) / width, Left + (index - 1) % width);
                    }
                }
                return Cell(Top + Convert.ToInt32(RowIndex) - 1, Left + Convert.ToInt32(ColumnIndex) - 1);
            }
        }

        /// <summary>One cell gives its value; more give a 1-based two-dimensional array, as Excel does.</summary>
        public object Value
        {
            get
            {
                if (IsSingleCell) return _sheet.GetCell(Top, Left)?.Value;
                var values = Array.CreateInstance(typeof(object), new[] { Bottom - Top + 1, Right - Left + 1 }, new[] { 1, 1 });
                for (int row = Top; row <= Bottom; row++)
                    for (int column = Left; column <= Right; column++)
                        values.SetValue(_sheet.GetCell(row, column)?.Value, row - Top + 1, column - Left + 1);
                return values;
            }
            set
            {
                if (value is Array array && array.Rank == 2)
                {
                    int rows = Math.Min(array.GetLength(0), Bottom - Top + 1);
                    int columns = Math.Min(array.GetLength(1), Right - Left + 1);
                    for (int row = 0; row < rows; row++)
                        for (int column = 0; column < columns; column++)
                            _sheet.SetCell(Top + row, Left + column, array.GetValue(row + array.GetLowerBound(0), column + array.GetLowerBound(1)));
                    return;
                }
                foreach (var (row, column) in CellAddresses()) _sheet.SetCell(row, column, value);
            }
        }

        /// <summary>As Value, but dates come back as numbers.</summary>
        public object Value2
        {
            get
            {
                var value = Value;
                if (value is DateTime date) return date.ToOADate();
                if (value is Array array)
                    for (int row = 1; row <= array.GetLength(0); row++)
                        for (int column = 1; column <= array.GetLength(1); column++)
                            if (array.GetValue(row, column) is DateTime cellDate) array.SetValue(cellDate.ToOADate(), row, column);
                return value;
            }
            set => Value = value;
        }

        public object NumberFormat
        {
            get => _sheet.GetFormat(Top, Left, "NumberFormat") ?? "General";
            set => SetFormat("NumberFormat", value);
        }

        public object HorizontalAlignment
        {
            get => _sheet.GetFormat(Top, Left, "HorizontalAlignment") ?? XlHAlign.xlHAlignGeneral;
            set => SetFormat("HorizontalAlignment", value);
        }

        public object VerticalAlignment
        {
            get => _sheet.GetFormat(Top, Left, "VerticalAlignment");
            set => SetFormat("VerticalAlignment", value);
        }

        public Font Font => new Font(this);

        public object ColumnWidth
        {
            get => _sheet.ColumnWidths.TryGetValue(Left, out var width) ? width : 8.43;
            set
            {
                for (int column = Left; column <= Right; column++) _sheet.ColumnWidths[column] = Convert.ToDouble(value);
            }
        }

        public object Merge(object Across = null)
        {
            SetFormat("Merge", true);
            return true;
        }

        public object BorderAround(object LineStyle = null, XlBorderWeight Weight = XlBorderWeight.xlThin, XlColorIndex ColorIndex = XlColorIndex.xlColorIndexAutomatic, object Color = null)
        {
            SetFormat("BorderAround", Weight);
            return true;
        }

        public object Select()
        {
            _sheet.Activate();
            _sheet.Application.Selection = this;
            return true;
        }

        public string Address(object RowAbsolute = null, object ColumnAbsolute = null, XlReferenceStyle ReferenceStyle = XlReferenceStyle.xlA1, object External = null, object RelativeTo = null)
        {
            bool rowAbsolute = RowAbsolute == null || RowAbsolute is Missing || Convert.ToBoolean(RowAbsolute);
            bool columnAbsolute = ColumnAbsolute == null || ColumnAbsolute is Missing || Convert.ToBoolean(ColumnAbsolute);
            string CellText(int row, int column) => ReferenceStyle == XlReferenceStyle.xlR1C1
                ? "R" + row + "C" + column
                : (columnAbsolute ? "$" : "") + ColumnName(column) + (rowAbsolute ? "$" : "") + row;
            var text = CellText(Top, Left);
            return IsSingleCell ? text : text + ":" + CellText(Bottom, Right);
        }

        /// <summary>The first cell whose text holds What; an empty What finds the first empty cell.</summary>
        public Range Find(object What, object After = null, object LookIn = null, object LookAt = null, object SearchOrder = null,
                          XlSearchDirection SearchDirection = XlSearchDirection.xlNext, object MatchCase = null, object MatchByte = null, object SearchFormat = null)
        {
            var text = Convert.ToString(What) ?? "";
            foreach (var (row, column) in CellAddresses())
            {
                var cell = _sheet.GetCell(row, column);
                var cellText = cell == null ? "" : cell.Formula ?? Convert.ToString(cell.Value);
                if (text.Length == 0 ? cell == null : cellText.Contains(text)) return Cell(row, column);
            }
            return null;
        }

        /// <summary>Blank cells inside the used range; throws, as Excel does, when there are none.</summary>
        public Range SpecialCells(XlCellType Type, object Value = null)
        {
            if (Type != XlCellType.xlCellTypeBlanks) throw new NotSupportedException("The stand-in finds blank cells only.");
            var used = _sheet.UsedRange;
            var blanks = CellAddresses().TakeWhile(c => c.Row <= used.Bottom)
                                        .Where(c => c.Column <= used.Right && _sheet.GetCell(c.Row, c.Column) == null).ToList();
            if (blanks.Count == 0) throw new COMException("No cells were found.", unchecked((int)0x800A03EC));
            return new Range(_sheet, blanks.Min(c => c.Row), blanks.Min(c => c.Column), blanks.Max(c => c.Row), blanks.Max(c => c.Column), Kind.Cells, blanks);
        }

        public IEnumerator GetEnumerator()
        {
            switch (_kind)
            {
                case Kind.Rows:
                    for (int row = Top; row <= Bottom; row++) yield return new Range(_sheet, row, Left, row, Right);
                    break;
                case Kind.Columns:
                    for (int column = Left; column <= Right; column++) yield return new Range(_sheet, Top, column, Bottom, column);
                    break;
                default:
                    foreach (var (row, column) in CellAddresses()) yield return Cell(row, column);
                    break;
            }
        }

        internal int CountFilled() => _cells != null
            ? _cells.Count(c => _sheet.GetCell(c.Row, c.Column) != null)
            : _sheet.CellStore.Keys.Count(k => k.Row >= Top && k.Row <= Bottom && k.Column >= Left && k.Column <= Right);

        private bool IsSingleCell => Top == Bottom && Left == Right;

        private Range Cell(int row, int column) => new Range(_sheet, row, column, row, column);

        private IEnumerable<(int Row, int Column)> CellAddresses()
        {
            if (_cells != null)
            {
                foreach (var cell in _cells) yield return cell;
                yield break;
            }
            for (int row = Top; row <= Bottom; row++)
                for (int column = Left; column <= Right; column++)
                    yield return (row, column);
        }

        internal void SetFormat(string key, object value) =>
            _sheet.Formats.Add(new FormatRecord { Top = Top, Left = Left, Bottom = Bottom, Right = Right, Key = key, Value = value });

        internal static string ColumnName(int column)
        {
            var name = "";
            for (; column > 0; column = (column - 1) / 26) name = (char)('A' + (column - 1) % 26) + name;
            return name;
        }
    }

    public class Font
    {
        private readonly Range _range;

        internal Font(Range range)
        {
            _range = range;
        }

        public object Bold
        {
            get => _range.Worksheet.GetFormat(_range.Row, _range.Column, "Bold") ?? false;
            set => _range.SetFormat("Bold", value);
        }
    }
}
