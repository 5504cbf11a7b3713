// Plain stand-in for ScintillaNET.Scintilla, the outside code editor control that the phrase
// editors of 005 (FormSemantikSearch) and 032 (SBPhrase, SSBPhrase) use; written from their calls.
// A RichTextBox that keeps the text (Text, word wrap, drag and drop, focus events) and offers the
// selection as Selection.Start / Selection.Length, which the callers set to mark a query error.
namespace ScintillaNET
{
    using System.Windows.Forms;

    public class Scintilla : RichTextBox
    {
        public Scintilla()
        {
            Selection = new Selection(this);
        }

        /// <summary>The current selection; setting Start or Length selects that span of Text.</summary>
        public Selection Selection { get; }
    }

    public class Selection
    {
        private readonly Scintilla _owner;

        internal Selection(Scintilla owner)
        {
            _owner = owner;
        }

        public int Start
        {
            get { return _owner.SelectionStart; }
            set { _owner.SelectionStart = value; }
        }

        public int Length
        {
            get { return _owner.SelectionLength; }
            set { _owner.SelectionLength = value; }
        }
    }
}
