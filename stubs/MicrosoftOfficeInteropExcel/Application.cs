// Stand-in for Microsoft.Office.Interop.Excel: Application (Excel.Application), its workbooks, windows and
// worksheet functions, held in memory.
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.Excel
{
    public delegate void AppEvents_WindowResizeEventHandler(Workbook Wb, Window Wn);

    public class Application
    {
        private int _bookCounter;

        public Application()
        {
            Workbooks = new Workbooks(this);
            WorksheetFunction = new WorksheetFunction();
        }

        public event AppEvents_WindowResizeEventHandler WindowResize;

        public Workbooks Workbooks { get; }
        public WorksheetFunction WorksheetFunction { get; }
        public Workbook ActiveWorkbook { get; internal set; }
        public object ActiveSheet => ActiveWorkbook?.ActiveSheet;
        public Window ActiveWindow => ActiveWorkbook?.Window;
        public object Selection { get; internal set; }

        public bool Interactive { get; set; } = true;
        public bool ScreenUpdating { get; set; } = true;
        public bool Visible { get; set; }
        public XlCalculation Calculation { get; set; } = XlCalculation.xlCalculationAutomatic;
        public XlWindowState WindowState { get; set; } = XlWindowState.xlNormal;
        public double Left { get; set; }
        public double Top { get; set; }
        public double Width { get; set; } = 800;
        public double Height { get; set; } = 600;
        public int Hwnd => 0;

        /// <summary>A range of the active sheet.</summary>
        public Range Range(object Cell1, object Cell2 = null) => ((Worksheet)ActiveSheet).Range(Cell1, Cell2);

        public void Quit()
        {
            Workbooks.Close();
        }

        internal string NextBookName(string template)
        {
            _bookCounter++;
            return string.IsNullOrEmpty(template) ? "Book" + _bookCounter : Path.GetFileNameWithoutExtension(template) + _bookCounter;
        }

        internal void OnWindowResize(Workbook workbook, Window window) => WindowResize?.Invoke(workbook, window);
    }

    [ProgId("Excel.Application")]
    public class ApplicationClass : Application
    {
    }

    public class Workbooks : IEnumerable
    {
        private readonly Application _application;
        private readonly List<Workbook> _books = new List<Workbook>();

        internal Workbooks(Application application)
        {
            _application = application;
        }

        public int Count => _books.Count;

        public Workbook this[object Index] => Index is string name ? _books.First(b => b.Name == name) : _books[System.Convert.ToInt32(Index) - 1];

        /// <summary>A new workbook with one sheet; a template gives the name only (the stand-in reads no file).</summary>
        public Workbook Add(object Template = null)
        {
            var book = new Workbook(_application, _application.NextBookName(Template as string));
            _books.Add(book);
            _application.ActiveWorkbook = book;
            return book;
        }

        public void Close()
        {
            foreach (var book in _books.ToList()) book.Close();
        }

        internal void Remove(Workbook book)
        {
            _books.Remove(book);
            if (_application.ActiveWorkbook == book) _application.ActiveWorkbook = _books.LastOrDefault();
        }

        public IEnumerator GetEnumerator() => _books.ToList().GetEnumerator();
    }

    public class Workbook
    {
        internal Workbook(Application application, string name)
        {
            Application = application;
            Name = name;
            Sheets = new Sheets(this);
            Window = new Window(this);
            Sheets.Add();
        }

        public Application Application { get; }
        public object Parent => Application;
        public string Name { get; }
        public Sheets Sheets { get; }
        public Sheets Worksheets => Sheets;
        public object ActiveSheet { get; internal set; }
        internal Window Window { get; }

        public void Activate() => Application.ActiveWorkbook = this;

        public void Close(object SaveChanges = null, object Filename = null, object RouteWorkbook = null) => Application.Workbooks.Remove(this);
    }

    public class Sheets : IEnumerable
    {
        private readonly Workbook _workbook;
        private readonly List<Worksheet> _sheets = new List<Worksheet>();
        private int _sheetCounter;

        internal Sheets(Workbook workbook)
        {
            _workbook = workbook;
        }

        public int Count => _sheets.Count;

        public object this[object Index] => Index is string name ? _sheets.First(s => s.Name == name) : _sheets[System.Convert.ToInt32(Index) - 1];

        /// <summary>Adds a worksheet before or after the given one (default: before the active sheet) and activates it.</summary>
        public object Add(object Before = null, object After = null, object Count = null, object Type = null)
        {
            _sheetCounter++;
            var sheet = new Worksheet(_workbook, "Sheet" + _sheetCounter);
            int position;
            if (After is Worksheet after) position = _sheets.IndexOf(after) + 1;
            else if (Before is Worksheet before) position = _sheets.IndexOf(before);
            else position = _workbook.ActiveSheet is Worksheet active ? _sheets.IndexOf(active) : 0;
            _sheets.Insert(position, sheet);
            sheet.Activate();
            return sheet;
        }

        public IEnumerator GetEnumerator() => _sheets.ToList().GetEnumerator();
    }

    public class Window
    {
        private readonly Workbook _workbook;
        private XlWindowState _windowState = XlWindowState.xlNormal;
        private double _left, _top, _width = 800, _height = 600;

        internal Window(Workbook workbook)
        {
            _workbook = workbook;
        }

        public XlWindowState WindowState { get => _windowState; set { _windowState = value; Resized(); } }
        public double Left { get => _left; set { _left = value; Resized(); } }
        public double Top { get => _top; set { _top = value; Resized(); } }
        public double Width { get => _width; set { _width = value; Resized(); } }
        public double Height { get => _height; set { _height = value; Resized(); } }

        public object Activate()
        {
            _workbook.Activate();
            return true;
        }

        private void Resized() => _workbook.Application.OnWindowResize(_workbook, this);
    }

    public class WorksheetFunction
    {
        /// <summary>Counts the cells that are not empty in the ranges given, and every other value given.</summary>
        public double CountA(params object[] Args)
        {
            double count = 0;
            foreach (var arg in Args)
            {
                if (arg is Range range) count += range.CountFilled();
                else if (arg != null && !(arg is System.Reflection.Missing)) count++;
            }
            return count;
        }
    }
}
