// Stand-in for the FastColoredTextBox control (a source-code editor with syntax colouring) as the
// HTML Template Designer uses it: a plain multi-line TextBox with its own undo/redo steps, the
// TextChanging event and text dropped onto it. The colouring settings are kept, not drawn.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace FastColoredTextBoxNS
{
	public enum Language { Custom, CSharp, VB, HTML, XML, SQL, PHP, JS, Lua }

	[Serializable]
	public class ServiceColors { }

	public class TextChangingEventArgs : EventArgs
	{
		public string InsertingText { get; set; }
		public bool Cancel { get; set; }
	}

	public class FastColoredTextBox : TextBox, ISupportInitialize
	{
		readonly List<string> _steps = new List<string> { "" };
		int _step;
		bool _stepping;

		/// <summary>
		/// Raised before a change of the text is recorded as an undo step.
		/// </summary>
		public event EventHandler<TextChangingEventArgs> TextChanging;

		public FastColoredTextBox()
		{
			Multiline = true;
			ScrollBars = ScrollBars.Both;
			WordWrap = false;
			AcceptsTab = true;
			AllowDrop = true;
		}

		public char[] AutoCompleteBracketsList { get; set; }
		public string AutoIndentCharsPatterns { get; set; }
		public Size AutoScrollMinSize { get; set; }
		public Brush BackBrush { get; set; }
		public int CharHeight { get; set; }
		public int CharWidth { get; set; }
		public string CommentPrefix { get; set; }
		public int DefaultMarkerSize { get; set; }
		public Color DisabledColor { get; set; }
		public bool IsReplaceMode { get; set; }
		public Language Language { get; set; }
		public char LeftBracket { get; set; }
		public char LeftBracket2 { get; set; }
		public char RightBracket { get; set; }
		public char RightBracket2 { get; set; }
		public Padding Paddings { get; set; }
		public Color SelectionColor { get; set; }
		public ServiceColors ServiceColors { get; set; }
		public int Zoom { get; set; }

		public bool UndoEnabled => _step > 0;
		public bool RedoEnabled => _step < _steps.Count - 1;

		public void BeginInit() { }
		public void EndInit() { }

		protected override void OnTextChanged(EventArgs e)
		{
			if (!_stepping)
			{
				TextChanging?.Invoke(this, new TextChangingEventArgs { InsertingText = Text });
				_steps.RemoveRange(_step + 1, _steps.Count - _step - 1);
				_steps.Add(Text);
				_step = _steps.Count - 1;
			}
			base.OnTextChanged(e);
		}

		public new void Undo() { if (UndoEnabled) Show(--_step); }

		public void Redo() { if (RedoEnabled) Show(++_step); }

		void Show(int step)
		{
			_stepping = true;
			Text = _steps[step];
			_stepping = false;
		}

		public new void ClearUndo()
		{
			_steps.Clear();
			_steps.Add(Text);
			_step = 0;
		}

		protected override void OnDragEnter(DragEventArgs e)
		{
			e.Effect = e.Data.GetDataPresent(DataFormats.Text) ? DragDropEffects.Copy : DragDropEffects.None;
			base.OnDragEnter(e);
		}

		/// <summary>
		/// Dropped text goes in where it is dropped.
		/// </summary>
		protected override void OnDragDrop(DragEventArgs e)
		{
			string text = e.Data.GetData(DataFormats.Text) as string;
			if (text != null)
			{
				int at = GetCharIndexFromPosition(PointToClient(new Point(e.X, e.Y)));
				SelectionStart = at < 0 ? TextLength : at;
				SelectionLength = 0;
				SelectedText = text;
			}
			base.OnDragDrop(e);
		}
	}
}
