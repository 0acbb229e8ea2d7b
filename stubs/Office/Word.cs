// Stand-in for Microsoft Word's automation objects (namespace Word2000, ProgId "Word.Application"),
// written from how 003_ControlForms calls them. A document is a template TEXT file whose fields are
// written «name»; the code selects each field and types over it, deletes it or backspaces.
// A paragraph end is kept as one "\n" (one character, as in Word).
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace Word2000 {
    public enum WdSelectionType { wdNoSelection = 0, wdSelectionIP = 1, wdSelectionNormal = 2 }

    [ProgId("Word.Application")]
    public class Application {
        // Every document opened in this process, oldest first: how a test reads what the code
        // produced (Document.Text). Not a Word member.
        public static readonly List<Document> OpenedDocuments = new List<Document>();
        internal readonly List<Document> Open = new List<Document>();
        internal Document ActiveDocument;
        private bool visible;

        public Application() { Documents = new Documents(this); }
        public Documents Documents { get; }
        // The selection of the active document (the last opened, or the last whose field was selected).
        public Selection Selection => ActiveDocument?.Selection;

        // True shows each open document (and those opened later) in a plain window.
        public bool Visible {
            get => visible;
            set { visible = value; foreach (Document d in Open) d.ShowWindow(value); }
        }
    }

    public class Documents {
        private readonly Application app;
        internal Documents(Application app) { this.app = app; }

        public Document Open(string FileName) {
            var doc = new Document(app, FileName);
            app.Open.Add(doc);
            app.ActiveDocument = doc;
            lock (Application.OpenedDocuments) Application.OpenedDocuments.Add(doc);
            if (app.Visible) doc.ShowWindow(true);
            return doc;
        }
    }

    public class Document {
        internal readonly Application App;
        internal readonly string FullName;
        internal readonly Selection Selection;
        internal readonly List<Field> LiveFields = new List<Field>();
        private readonly StringBuilder text;
        private Form window;
        private TextBox box;

        internal Document(Application app, string fileName) {
            App = app;
            FullName = fileName;
            text = new StringBuilder(Lines(ReadText(fileName)));
            foreach (Match m in Regex.Matches(text.ToString(), "«[^«»]*»"))
                LiveFields.Add(new Field(this, m.Index, m.Index + m.Length));
            Selection = new Selection(this);
            Fields = new Fields(this);
        }

        // A template may be UTF-8 (with or without BOM) or a one-byte code page where « is 0xAB.
        private static string ReadText(string fileName) {
            byte[] bytes = File.ReadAllBytes(fileName);
            try { return new UTF8Encoding(false, true).GetString(bytes).TrimStart('\uFEFF'); }
            catch (DecoderFallbackException) { return Encoding.GetEncoding(28591).GetString(bytes); }
        }

        internal static string Lines(string s) => (s ?? "").Replace("\r\n", "\n").Replace('\r', '\n');

        public Fields Fields { get; }

        // The document's text now, each paragraph ended by "\n". Not a Word member: the stand-in's
        // way to show what the code made of the template.
        public string Text => text.ToString();

        // Selects the whole document.
        public void Select() => SelectSpan(0, text.Length);

        internal void SelectSpan(int start, int end) {
            App.ActiveDocument = this;
            Selection.Start = start;
            Selection.End = end;
        }

        internal int Length => text.Length;
        internal string Slice(int start, int end) => text.ToString(start, end - start);

        // Replaces [start, end) with s. A field the edit touches stops being a field; fields after
        // it move with the text.
        internal void Edit(int start, int end, string s) {
            if (start == end && s.Length == 0) return;
            text.Remove(start, end - start).Insert(start, s);
            foreach (Field f in LiveFields.ToArray()) {
                bool touched = start < end ? f.Start < end && start < f.End : f.Start < start && start < f.End;
                if (touched) { LiveFields.Remove(f); f.Alive = false; }
                else if (f.Start >= end) { f.Start += s.Length - (end - start); f.End += s.Length - (end - start); }
            }
            if (box != null && !box.IsDisposed) box.Text = Shown;
        }

        private string Shown => text.ToString().Replace("\n", "\r\n");

        internal void ShowWindow(bool show) {
            if (!show) { if (window != null && !window.IsDisposed) window.Hide(); return; }
            if (window == null || window.IsDisposed) {
                window = new Form { Text = Path.GetFileName(FullName) + " - Word", Width = 700, Height = 600 };
                box = new TextBox { Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, WordWrap = false };
                box.Dock = DockStyle.Fill;
                box.Text = Shown;
                window.Controls.Add(box);
            }
            window.Show();
        }
    }

    public class Fields : IEnumerable {
        private readonly Document doc;
        internal Fields(Document doc) { this.doc = doc; }

        public int Count => doc.LiveFields.Count;

        // The fields in document order as the loop starts; one that an edit has removed meanwhile
        // is passed over.
        public IEnumerator GetEnumerator() {
            foreach (Field f in doc.LiveFields.ToArray())
                if (f.Alive) yield return f;
        }
    }

    public class Field {
        private readonly Document doc;
        internal int Start, End;
        internal bool Alive = true;
        internal Field(Document doc, int start, int end) { this.doc = doc; Start = start; End = end; }

        // Selects the field's shown text, «name» with its marks.
        public void Select() {
            if (!Alive) throw new InvalidOperationException("The field has been deleted.");
            doc.SelectSpan(Start, End);
        }
    }

    public class Selection {
        private readonly Document doc;
        internal int Start, End;
        internal Selection(Document doc) { this.doc = doc; }

        public WdSelectionType Type => Start < End ? WdSelectionType.wdSelectionNormal : WdSelectionType.wdSelectionIP;

        // The selected text; at an insertion point, the character after it (as Word gives).
        public string Text => doc.Slice(Start, Start < End ? End : Math.Min(Start + 1, doc.Length));

        // Replaces the selection with the text and leaves the insertion point after it.
        public void TypeText(string Text) {
            Text = Document.Lines(Text);
            doc.Edit(Start, End, Text);
            Start = End = Start + Text.Length;
        }

        // Deletes the selection, or at an insertion point the character after it.
        public void Delete() {
            doc.Edit(Start, Start < End ? End : Math.Min(Start + 1, doc.Length), "");
            End = Start;
        }

        // Deletes the selection, or at an insertion point the character before it.
        public void TypeBackspace() {
            if (Start == End && Start > 0) Start--;
            doc.Edit(Start, End, "");
            End = Start;
        }
    }
}
