// Stand-in for Excel's COM automation object (ProgId "Excel.Application"), which Mono cannot create:
// Microsoft.VisualBasic's CreateObject under Mono picks this class by its ProgId from the DLLs beside the
// program. It holds the members that the programs call late-bound (001 frmSearch, 017 frmConsignmentvIntake):
// workbooks of worksheets whose cells they fill, then SaveAs writes them to a real workbook file (.xlsx format).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace Excel
{
    [ProgId("Excel.Application"), ComVisible(true)]
    public class Application
    {
        public Application()
        {
            Workbooks = new Workbooks(this);
        }

        public Workbooks Workbooks { get; }

        /// <summary>Kept for the callers; the stand-in never asks for confirmation.</summary>
        public bool DisplayAlerts { get; set; } = true;

        /// <summary>Kept for the callers; there is no Excel window to show.</summary>
        public bool Visible { get; set; }

        /// <summary>
        /// Asks the user for a file name to save under. FileFilter is Excel's "description,pattern" list.
        /// Returns the chosen name, or False when the user cancels.
        /// </summary>
        public object GetSaveAsFilename(object InitialFilename = null, object FileFilter = null, object FilterIndex = null,
                                        object Title = null, object ButtonText = null)
        {
            using (SaveFileDialog dialog = new SaveFileDialog())
            {
                string initial = Arg.Text(InitialFilename);
                if (initial != null) dialog.FileName = initial;
                string filter = Arg.Text(FileFilter);
                if (!string.IsNullOrEmpty(filter))
                {
                    // Excel pairs description and pattern with commas; WinForms with "|".
                    string[] parts = filter.Split(',');
                    List<string> pairs = new List<string>();
                    for (int i = 0; i + 1 < parts.Length; i += 2)
                        pairs.Add(parts[i].Trim() + "|" + parts[i + 1].Trim());
                    if (pairs.Count > 0) dialog.Filter = string.Join("|", pairs.ToArray());
                }
                if (!Arg.IsMissing(FilterIndex)) dialog.FilterIndex = Convert.ToInt32(FilterIndex);
                string title = Arg.Text(Title);
                if (title != null) dialog.Title = title;
                if (dialog.ShowDialog() == DialogResult.OK) return dialog.FileName;
                return false;
            }
        }
    }

    public class Workbooks : IEnumerable
    {
        private readonly List<Workbook> books = new List<Workbook>();
        private readonly Application application;

        internal Workbooks(Application application)
        {
            this.application = application;
        }

        /// <summary>A new workbook with Excel's three default sheets, Sheet1 to Sheet3.</summary>
        public Workbook Add()
        {
            Workbook book = new Workbook(application, "Book" + (books.Count + 1));
            books.Add(book);
            return book;
        }

        /// <summary>1-based position or the workbook's name.</summary>
        public Workbook this[object Index]
        {
            get
            {
                string name = Index as string;
                if (name != null)
                {
                    foreach (Workbook b in books)
                        if (string.Equals(b.Name, name, StringComparison.OrdinalIgnoreCase)) return b;
                    throw new ArgumentException("No workbook named " + name);
                }
                return books[Convert.ToInt32(Index) - 1];
            }
        }

        public int Count { get { return books.Count; } }

        public IEnumerator GetEnumerator()
        {
            return new List<Workbook>(books).GetEnumerator();
        }
    }

    public class Workbook
    {
        internal readonly List<object> AllSheets = new List<object>();
        internal object ActiveSheet;
        private int nextSheetNumber = 1;
        private int nextChartNumber = 1;

        internal Workbook(Application application, string name)
        {
            Application = application;
            Name = name;
            for (int i = 0; i < 3; i++) AllSheets.Add(new Worksheet(this, NextSheetName()));
            ActiveSheet = AllSheets[0];
            Worksheets = new Sheets(this, SheetKind.Worksheets);
            Sheets = new Sheets(this, SheetKind.All);
            Charts = new Sheets(this, SheetKind.Charts);
        }

        internal Application Application { get; }

        public string Name { get; private set; }

        public Sheets Worksheets { get; }
        public Sheets Sheets { get; }
        public Sheets Charts { get; }

        internal string NextSheetName()
        {
            return "Sheet" + nextSheetNumber++;
        }

        internal string NextChartName()
        {
            return "Chart" + nextChartNumber++;
        }

        /// <summary>Writes the worksheets and their cells to the file (Office Open XML workbook, whatever the extension).</summary>
        public void SaveAs(object Filename)
        {
            string path = Arg.Text(Filename);
            if (string.IsNullOrEmpty(path)) throw new ArgumentException("SaveAs needs a file name.");
            WorkbookWriter.Save(this, path);
            Name = System.IO.Path.GetFileName(path);
        }
    }

    internal static class Arg
    {
        public static bool IsMissing(object value)
        {
            return value == null || value is System.Reflection.Missing || value == Type.Missing || value is DBNull;
        }

        public static string Text(object value)
        {
            return IsMissing(value) ? null : Convert.ToString(value, System.Globalization.CultureInfo.CurrentCulture);
        }
    }
}
