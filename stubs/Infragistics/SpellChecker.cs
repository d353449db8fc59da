// Stand-in for Infragistics.Win.UltraWinSpellChecker: checks the words of a text against a plain word list
// (the Dictionary file, one word a line, else /usr/share/dict/words) plus a user dictionary file.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinSpellChecker
{
    public enum SpellCheckingMode { AsYouType, AllAtOnceNonModal, Manual, Disabled }
    public enum LanguageType { English, French, German, Spanish, Italian, Dutch }

    public class SpellCheckerSettings
    {
        public SpellCheckerSettings(bool spellCheckingEnabled) { SpellCheckingEnabled = spellCheckingEnabled; }
        internal bool SpellCheckingEnabled { get; }
    }

    public class SpellOptions
    {
        /// <summary>
        /// LanguageParser is never read here, so the same word list is used whatever language is
        /// set.
        /// </summary>
        public LanguageType LanguageParser { get; set; }
    }

    /// <summary>A misspelt word in a text: where it is and what might be meant.</summary>
    public class Error
    {
        internal Error(string word, int start, IList suggestions) { CheckedWord = word; StartIndex = start; Suggestions = suggestions; }
        public string CheckedWord { get; }
        public int StartIndex { get; }
        /// <summary>Index of the word's last character.</summary>
        public int EndIndex => StartIndex + CheckedWord.Length - 1;
        public IList Suggestions { get; }
    }

    public class UltraSpellChecker : Component, ISupportInitialize
    {
        private static readonly Regex WordPattern = new Regex(@"[\p{L}']+", RegexOptions.Compiled);
        private HashSet<string> _words;
        private readonly HashSet<string> _ignored = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
        private readonly Dictionary<Control, SpellCheckerSettings> _settings = new Dictionary<Control, SpellCheckerSettings>();
        private string _dictionary, _userDictionary;

        public UltraSpellChecker(IContainer container) { container?.Add(this); }

        public Control ContainingControl { get; set; }
        /// <summary>
        /// Of the modes, only Disabled is read, by CheckText and GetErrorAtPoint; AsYouType marks
        /// nothing while the user types in this stub, unlike the library, which underlines misspelt
        /// words as they are typed.
        /// </summary>
        public SpellCheckingMode Mode { get; set; }
        public SpellOptions SpellOptions { get; } = new SpellOptions();
        public string Dictionary { get => _dictionary; set { _dictionary = value; _words = null; } }
        public string UserDictionary { get => _userDictionary; set { _userDictionary = value; _words = null; } }

        /// <summary>
        /// The settings are stored but never read, so a control whose settings turn checking off is
        /// still checked here, unlike the library.
        /// </summary>
        public void SetSpellCheckerSettings(Control control, SpellCheckerSettings settings) => _settings[control] = settings;
        public void BeginInit() { }
        public void EndInit() { }

        private HashSet<string> Words
        {
            get
            {
                if (_words != null) return _words;
                _words = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
                string main = !string.IsNullOrEmpty(_dictionary) && File.Exists(_dictionary) ? _dictionary : File.Exists("/usr/share/dict/words") ? "/usr/share/dict/words" : null;
                foreach (var file in new[] { main, _userDictionary })
                    if (!string.IsNullOrEmpty(file) && File.Exists(file))
                        foreach (var line in File.ReadLines(file)) { var w = line.Trim(); if (w.Length > 0) _words.Add(w); }
                return _words;
            }
        }

        private bool IsKnown(string word) => Words.Count == 0 || _ignored.Contains(word) || Words.Contains(word) || Words.Contains(word.Trim('\''));

        /// <summary>The misspelt words of a text.</summary>
        public SpellInfo[] CheckText(string text)
        {
            if (Mode == SpellCheckingMode.Disabled || string.IsNullOrEmpty(text)) return new SpellInfo[0];
            return WordPattern.Matches(text).Cast<Match>().Where(m => !IsKnown(m.Value)).Select(m => new SpellInfo(m.Value, m.Index)).ToArray();
        }

        /// <summary>The spelling error under a point of a text box, or Nothing.</summary>
        public Error GetErrorAtPoint(Control control, Point point)
        {
            if (!(control is TextBoxBase tb) || Mode == SpellCheckingMode.Disabled) return null;
            int idx = tb.GetCharIndexFromPosition(point);
            foreach (var e in CheckText(tb.Text))
                if (idx >= e.StartIndex && idx < e.StartIndex + e.Word.Length) return MakeError(e.Word, e.StartIndex);
            return null;
        }

        private Error MakeError(string word, int start) => new Error(word, start, Suggest(word).ToList());

        /// <summary>Known words one edit away (or sharing the start), closest first.</summary>
        private IEnumerable<string> Suggest(string word)
        {
            string w = word.ToLowerInvariant();
            return Words.Where(k => Math.Abs(k.Length - w.Length) <= 2 && k.Length > 0 && char.ToLowerInvariant(k[0]) == w[0])
                        .Select(k => new { k, d = Distance(w, k.ToLowerInvariant()) })
                        .Where(x => x.d <= 2).OrderBy(x => x.d).ThenBy(x => x.k).Take(10).Select(x => x.k);
        }

        private static int Distance(string a, string b)
        {
            var d = new int[a.Length + 1, b.Length + 1];
            for (int i = 0; i <= a.Length; i++) d[i, 0] = i;
            for (int j = 0; j <= b.Length; j++) d[0, j] = j;
            for (int i = 1; i <= a.Length; i++)
                for (int j = 1; j <= b.Length; j++)
                    d[i, j] = Math.Min(Math.Min(d[i - 1, j] + 1, d[i, j - 1] + 1), d[i - 1, j - 1] + (a[i - 1] == b[j - 1] ? 0 : 1));
            return d[a.Length, b.Length];
        }

        public void IgnoreAll(string word) => _ignored.Add(word);

        public void AddWordToUserDictionary(string word)
        {
            Words.Add(word);
            if (!string.IsNullOrEmpty(_userDictionary)) File.AppendAllText(_userDictionary, word + Environment.NewLine);
        }

        /// <summary>Walks the misspelt words of a text box (or the text box editing a grid cell), offering changes.</summary>
        public void ShowSpellCheckDialog(object target)
        {
            var tb = target as TextBoxBase ?? (target as EmbeddableEditorBase)?.LiveControl as TextBoxBase;
            if (tb == null) return;
            int from = 0;
            while (true)
            {
                var next = CheckText(tb.Text).FirstOrDefault(s => s.StartIndex >= from);
                if (next == null) return;
                var err = MakeError(next.Word, next.StartIndex);
                string choice = AskUser(err, out var action);
                if (action == DialogResult.Cancel) return;
                if (action == DialogResult.OK && choice != null)
                {
                    tb.Select(err.StartIndex, err.CheckedWord.Length);
                    tb.SelectedText = choice;
                    from = err.StartIndex + choice.Length;
                }
                else if (action == DialogResult.Ignore) from = err.StartIndex + err.CheckedWord.Length;
                else if (action == DialogResult.Retry) IgnoreAll(err.CheckedWord);
                else if (action == DialogResult.Yes) AddWordToUserDictionary(err.CheckedWord);
            }
        }

        private static string AskUser(Error err, out DialogResult action)
        {
            using (var f = new Form { Text = "Spelling", FormBorderStyle = FormBorderStyle.FixedDialog, StartPosition = FormStartPosition.CenterParent, ClientSize = new Size(360, 220), MinimizeBox = false, MaximizeBox = false })
            {
                var word = new TextBox { Text = err.CheckedWord, Bounds = new Rectangle(10, 10, 230, 22) };
                var list = new ListBox { Bounds = new Rectangle(10, 40, 230, 170) };
                foreach (var s in err.Suggestions) list.Items.Add(s);
                list.SelectedIndexChanged += (s, e) => { if (list.SelectedItem != null) word.Text = (string)list.SelectedItem; };
                if (list.Items.Count > 0) list.SelectedIndex = 0;
                f.Controls.Add(word); f.Controls.Add(list);
                int y = 10;
                void Btn(string text, DialogResult r) { f.Controls.Add(new Button { Text = text, DialogResult = r, Bounds = new Rectangle(250, y, 100, 26) }); y += 32; }
                Btn("Change", DialogResult.OK); Btn("Ignore", DialogResult.Ignore); Btn("Ignore All", DialogResult.Retry); Btn("Add", DialogResult.Yes); Btn("Close", DialogResult.Cancel);
                action = f.ShowDialog();
                return word.Text;
            }
        }
    }
}

namespace Infragistics.Win.UltraMessageBox
{
    /// <summary>Shows a message and returns the button pressed.</summary>
    public static class UltraMessageBoxManager
    {
        /// <summary>
        /// Shows the standard Windows Forms message box rather than the library's own styled
        /// message box.
        /// </summary>
        public static DialogResult Show(string text, string caption, MessageBoxButtons buttons, MessageBoxIcon icon) => MessageBox.Show(text, caption, buttons, icon);
    }
}
