// Stand-in for AvalonEdit (not served by the registry), with only the members ReflexClient calls.
// The editor is a multi-line text box: its document turns lines and columns (from 1) into offsets,
// its caret moves to a line and column, text input replaces the selection. A highlighting definition
// is read from a .xshd file (its name and keywords) and kept, but nothing is coloured.
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Markup;
using System.Xml;
using System.Xml.Linq;
using ICSharpCode.AvalonEdit.Document;
using ICSharpCode.AvalonEdit.Editing;
using ICSharpCode.AvalonEdit.Highlighting;

[assembly: XmlnsDefinition("http://icsharpcode.net/sharpdevelop/avalonedit", "ICSharpCode.AvalonEdit")]

namespace ICSharpCode.AvalonEdit
{
    public struct TextViewPosition
    {
        public TextViewPosition(int line, int column) { Line = line; Column = column; }
        public int Line { get; set; }
        public int Column { get; set; }
    }

    public class TextEditor : TextBox
    {
        public TextEditor()
        {
            AcceptsReturn = true;
            AcceptsTab = true;
            TextWrapping = TextWrapping.NoWrap;
            HorizontalScrollBarVisibility = ScrollBarVisibility.Auto;
            VerticalScrollBarVisibility = ScrollBarVisibility.Auto;
            FontFamily = new System.Windows.Media.FontFamily("Consolas");
            Document = new TextDocument(this);
            TextArea = new TextArea(this);
        }

        /// <summary>
        /// This value is only stored: no line-number margin is shown in this stub, unlike
        /// AvalonEdit.
        /// </summary>
        public bool ShowLineNumbers { get; set; }
        public IHighlightingDefinition SyntaxHighlighting { get; set; }
        public TextDocument Document { get; }
        public TextArea TextArea { get; }

        public TextViewPosition? GetPositionFromPoint(Point point)
        {
            int offset = GetCharacterIndexFromPoint(point, true);
            if (offset < 0) return null;
            int line = GetLineIndexFromCharacterIndex(offset);
            return new TextViewPosition(line + 1, offset - GetCharacterIndexFromLineIndex(line) + 1);
        }
    }
}

namespace ICSharpCode.AvalonEdit.Document
{
    public class TextDocument
    {
        private readonly TextBox m_box;
        internal TextDocument(TextBox box) { m_box = box; }

        public string Text { get { return m_box.Text; } set { m_box.Text = value; } }

        /// <summary>The offset of a line and column, both counted from 1.</summary>
        public int GetOffset(int line, int column)
        {
            var lines = m_box.Text.Split('\n');
            int offset = 0;
            for (int i = 0; i < line - 1 && i < lines.Length; i++)
                offset += lines[i].Length + 1;
            return System.Math.Min(offset + column - 1, m_box.Text.Length);
        }
    }
}

namespace ICSharpCode.AvalonEdit.Editing
{
    public class Caret
    {
        private readonly TextEditor m_editor;
        internal Caret(TextEditor editor) { m_editor = editor; }

        public int Offset { get { return m_editor.CaretIndex; } set { m_editor.CaretIndex = value; } }

        public TextViewPosition Position
        {
            get
            {
                int line = m_editor.GetLineIndexFromCharacterIndex(m_editor.CaretIndex);
                return new TextViewPosition(line + 1, m_editor.CaretIndex - m_editor.GetCharacterIndexFromLineIndex(line) + 1);
            }
            set { Offset = m_editor.Document.GetOffset(value.Line, value.Column); }
        }
    }

    public class TextArea
    {
        private readonly TextEditor m_editor;
        internal TextArea(TextEditor editor) { m_editor = editor; Caret = new Caret(editor); }

        public Caret Caret { get; }

        /// <summary>Types the text at the caret, in place of the selection.</summary>
        public void PerformTextInput(string text)
        {
            int start = m_editor.SelectionStart;
            m_editor.SelectedText = text;
            m_editor.Select(start + text.Length, 0);
        }
    }
}

namespace ICSharpCode.AvalonEdit.Highlighting
{
    public interface IHighlightingDefinition
    {
        string Name { get; }
    }

    public interface IHighlightingDefinitionReferenceResolver
    {
        IHighlightingDefinition GetDefinition(string name);
    }

    public class HighlightingManager : IHighlightingDefinitionReferenceResolver
    {
        public static HighlightingManager Instance { get; } = new HighlightingManager();
        private readonly Dictionary<string, IHighlightingDefinition> m_defs = new Dictionary<string, IHighlightingDefinition>();

        public IHighlightingDefinition GetDefinition(string name) =>
            name != null && m_defs.TryGetValue(name, out var d) ? d : null;

        /// <summary>
        /// The extensions are ignored here, whereas AvalonEdit also indexes the definition by them
        /// for lookup by file extension.
        /// </summary>
        public void RegisterHighlighting(string name, string[] extensions, IHighlightingDefinition highlighting) =>
            m_defs[name] = highlighting;
    }

    /// <summary>A definition read from a .xshd file: its name and the words of its keyword lists.</summary>
    public class XshdHighlightingDefinition : IHighlightingDefinition
    {
        public string Name { get; internal set; }
        public IList<string> Keywords { get; } = new List<string>();
    }
}

namespace ICSharpCode.AvalonEdit.Highlighting.Xshd
{
    public static class HighlightingLoader
    {
        public static IHighlightingDefinition Load(XmlReader reader, IHighlightingDefinitionReferenceResolver resolver)
        {
            var root = XDocument.Load(reader).Root;
            var def = new XshdHighlightingDefinition { Name = (string)root.Attribute("name") };
            foreach (var w in root.Descendants().Where(e => e.Name.LocalName == "Word"))
                def.Keywords.Add(w.Value.Trim());
            return def;
        }
    }
}
