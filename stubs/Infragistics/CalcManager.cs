// Stand-in for Infragistics.Win.UltraWinCalcManager: evaluates formulas.
using System;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinCalcManager
{
    /// <summary>The result of a formula: its value, or an error.</summary>
    public class UltraCalcValue
    {
        internal UltraCalcValue(object value, string error) { Value = value; ErrorText = error; }
        public object Value { get; }
        internal string ErrorText { get; }
        public bool IsError => ErrorText != null;
        public override string ToString() => IsError ? ErrorText : Convert.ToString(Value);
    }

    /// <summary>Works out arithmetic and logical formulas (numbers, + - * /, comparisons, AND/OR/NOT, IIF).</summary>
    public class UltraCalcManager : Component, ISupportInitialize
    {
        public UltraCalcManager(IContainer container) { container?.Add(this); }
        public Control ContainingControl { get; set; }
        public void BeginInit() { }
        public void EndInit() { }

        public UltraCalcValue Calculate(string formula)
        {
            try
            {
                var f = (formula ?? "").Trim();
                if (f.StartsWith("=")) f = f.Substring(1);
                f = System.Text.RegularExpressions.Regex.Replace(f, "\"([^\"]*)\"", m => "'" + m.Groups[1].Value.Replace("'", "''") + "'");
                f = System.Text.RegularExpressions.Regex.Replace(f, @"\bif\s*\(", "IIF(", System.Text.RegularExpressions.RegexOptions.IgnoreCase);
                // Formulas go through DataTable.Compute, so only its expression syntax works here,
                // not the Infragistics formula function library, and any failure comes back as the
                // exception message.
                using (var t = new DataTable())
                    return new UltraCalcValue(t.Compute(f, null), null);
            }
            catch (Exception ex) { return new UltraCalcValue(null, ex.Message); }
        }
    }
}
