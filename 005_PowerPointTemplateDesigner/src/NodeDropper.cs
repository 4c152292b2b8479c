/*
 * Turns a tree node dropped onto the active PowerPoint slide into placeholder content. That
 * content is a bracketed bookmark as text, a dummy picture that carries the bookmark as
 * alternative text, or a table. NodeDrop reads the SourceControl from the node's Tag and picks a
 * path by its columns, control type and Tag. When the window has a text selection, text goes into
 * that selection instead of a new text box. Bulleted drops are placed by walking the paragraphs
 * and lines of the selected shape, then adding a paragraph through InsertParagraphAfter. Tables go
 * through PowerPointTableDrop, which asks for fields with PickSelectedFields and records the
 * chosen column names in a shape tag.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Microsoft.Office.Core;
using Microsoft.Office.Interop.PowerPoint;

namespace PowerPointTemplateDesigner
{
	internal class NodeDropper
	{
		/// <summary>
		/// Brackets wrap every bookmark written as text, so bookmark B becomes [B]; picture drops
		/// store the bookmark without them.
		/// </summary>
		internal const char StartBookmark = '[';
		internal const char EndBookmark = ']';
		private readonly PpBulletType _defaultBulletType = PpBulletType.ppBulletUnnumbered;
		/// <summary>
		/// Keys are lowercased so that a lookup with the lowercased Tag matches whatever case the
		/// Tag uses; the values are file names resolved against AppSettings.AppPath.
		/// </summary>
		private readonly Dictionary<string, string> _dummyFiles = new Dictionary<string, string>
		{
			{ "File".ToLower(), "dummy-text.png" },
			{ "PictureLocal".ToLower(), "dummy-image.png" },
			{ "PictureUrl".ToLower(), "dummy-image.png" },
			{ "Picture".ToLower(), "dummy-image.png" },
			{ "OleObject".ToLower(), "dummy-oleobject.png" }
		};
		/// <summary>
		/// Set on each drop from the node's Tag and read by the rest of NodeDrop.
		/// </summary>
		private SourceControl _sourceControl;

		/// <summary>
		/// Adds the content for one dropped node to the active slide; with no active slide it only
		/// shows a warning, and exactly one of the branches below runs per drop.
		/// </summary>
		internal void NodeDrop(TreeNode node, Presentation document, UserControlObjectTree.POINT pointOnSlide)
		{
			var powerPointHelper = new PowerPointHelper(document);
			Slide slide = powerPointHelper.ActiveSlide();

			if (slide == null)
			{
				MessageBox.Show(@"No slide selected!", AppSettings.AppTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				return;
			}
			// A node without a Tag carries no SourceControl, so nothing is added.
			if (node.Tag != null)
			{
				if (Connect.IsTraceMode())
				{
					Connect.WriteTraceText(Connect.TraceTdaLogFile, node.Text);
				}

				_sourceControl = (SourceControl) node.Tag;
				// Stays null when the window has no text selection; null sends the text paths to a
				// new text box and lets a table be dropped.
				TextRange selectedText = null;
				try
				{
					selectedText = document.Application.ActiveWindow.Selection.TextRange;
				}
				catch
				{
					//ignore any error because there might not be a textrange available
				}

				bool isCheckbox = _sourceControl.ControlType.ToLower() == NamedItems.XMLControlTypes.CheckBox.ToString().ToLower();
				// Tested first, so any control with exactly one column, whatever its ControlType,
				// is handled here as a list entry.
				if (_sourceControl.IsMultiSelectListBox || _sourceControl.Columns.Count == 1)
				{
					string bookmark = StartBookmark + _sourceControl.Bookmark + EndBookmark;
					if (selectedText == null)
					{
						// A new unwrapped box, 120 by 24 points at the drop point, that then grows
						// to fit the bookmark.
						Shape textBox = slide.Shapes.AddTextbox(MsoTextOrientation.msoTextOrientationHorizontal, pointOnSlide.X, pointOnSlide.Y, 120, 24);
						textBox.TextFrame.TextRange.Text = bookmark;
						textBox.TextFrame.WordWrap = MsoTriState.msoFalse;
						textBox.TextFrame.AutoSize = PpAutoSize.ppAutoSizeShapeToFitText;
						textBox.TextFrame.TextRange.ParagraphFormat.Bullet.Type = _defaultBulletType;
					}
					else
					{
						// A shape with no paragraphs has no line to place the entry after, so the
						// selection itself becomes the entry.
						if (selectedText.Parent.TextRange.Paragraphs.Count == 0)
						{
							selectedText.Text = bookmark;
							selectedText.ParagraphFormat.Bullet.Type = _defaultBulletType;
							return;
						}

						// Read before any text changes, so the new entry can copy the bullet style
						// of the line it was dropped on.
						var oldBulletType = selectedText.ParagraphFormat.Bullet.Type;
						TextRange paragraph = null;
						// Picks the first paragraph whose end lies beyond the caret or beyond the
						// whole text, so a caret after the last character still finds the last
						// paragraph.
						foreach (TextRange selectionParagraph in selectedText.Parent.TextRange.Paragraphs)
						{
							if (selectionParagraph.Start + selectionParagraph.Length > selectedText.Start
							    || selectionParagraph.Start + selectionParagraph.Length > selectedText.Parent.TextRange.Length)
							{
								paragraph = selectionParagraph;
								break;
							}
						}
						// caretParagraph keeps the whole paragraph, while paragraph is narrowed
						// below to the single line under the caret.
						TextRange caretParagraph = paragraph;
						if (paragraph != null)
						{
							int lineNr = 0;
							// Walks the lines of the found paragraph until the next line would
							// start after the caret; Lines(n) is 1-based, so lineNr ends on the
							// line holding the selection.
							for (; lineNr < paragraph.Lines().Count && paragraph.Lines(lineNr + 1).Start <= selectedText.Start; lineNr++)
							{
								// empty for/while loop to determine the line of the paragraph that holds the selection
							}
							paragraph = paragraph.Lines(lineNr);
						}

						// A blank line is filled in place rather than getting a new paragraph; if
						// it has no bullet, it gets the default one.
						if (string.IsNullOrEmpty(paragraph.Text.Trim()))
						{
							paragraph.Text = bookmark;
							if (oldBulletType == PpBulletType.ppBulletNone)
								oldBulletType = _defaultBulletType;
							paragraph.ParagraphFormat.Bullet.Type = oldBulletType;
							return;
						}

						// On a bulleted line the entry goes below the whole bulleted run, not just
						// below the caret line.
						if (selectedText.ParagraphFormat.Bullet.Type != PpBulletType.ppBulletNone)
						{

							var currNumber = 0;
							var maxNumber = 0;
							// Finds the caret paragraph's index, then goes on to the first later
							// paragraph without a bullet and steps back one. With the caret in
							// paragraph 2, paragraph 3 bulleted and paragraph 4 plain, currNumber
							// ends at 3; if no plain paragraph follows, it ends at the paragraph
							// count.
							foreach (TextRange selectionParagraph in selectedText.Parent.TextRange.Paragraphs)
							{
								currNumber++;
								if (maxNumber == 0 && (selectionParagraph.Start + selectionParagraph.Length > selectedText.Start
								    || selectionParagraph.Start + selectionParagraph.Length > selectedText.Parent.TextRange.Length))
								{
									maxNumber = currNumber;
									paragraph = selectionParagraph;
								}
								if (maxNumber > 0 && currNumber > maxNumber && selectionParagraph.ParagraphFormat.Bullet.Type == PpBulletType.ppBulletNone)
								{
									currNumber--;
									break;
								}
							}

							// Paragraphs is 1-based, so currNumber is the index of the paragraph
							// the new line is inserted after, as a paragraph of its own.
							TextRange newText = InsertParagraphAfter(selectedText.Parent.TextRange.Paragraphs[currNumber], bookmark);
							newText.ParagraphFormat.Bullet.Type = oldBulletType;
						}
						else
						{
							// A line of plain text keeps its text; the entry becomes the next
							// paragraph, with the default bullet.
							TextRange newText = InsertParagraphAfter(caretParagraph, bookmark);
							newText.ParagraphFormat.Bullet.Type = _defaultBulletType;
						}
					}
				}
				else if (_sourceControl.ControlType.ToLower() == NamedItems.XMLControlTypes.Attachment.ToString().ToLower()
				         && !string.IsNullOrEmpty(_sourceControl.Tag) && _sourceControl.Tag == "Picture")
				{
					// Attachment pictures take the control's own Width and Height; if the dummy
					// file is missing, nothing is added.
					string dummyPicture = System.IO.Path.Combine(AppSettings.AppPath, _dummyFiles["picture"]);
					if (System.IO.File.Exists(dummyPicture))
					{
						Shape newItem = slide.Shapes.AddPicture(dummyPicture, MsoTriState.msoFalse,
							MsoTriState.msoTrue, pointOnSlide.X, pointOnSlide.Y, _sourceControl.Width, _sourceControl.Height);
						// The bookmark goes into the alternative text without brackets, since a
						// picture holds no text.
						newItem.AlternativeText = _sourceControl.Bookmark;
					}
				}
				else if (!string.IsNullOrEmpty(_sourceControl.Tag) && _sourceControl.Tag != "Hyperlink")
				{
					string dummyPicture = null;
					// A Tag with no entry in the dictionary leaves the path null; File.Exists
					// returns false for null, so nothing is added.
					if (_dummyFiles.ContainsKey(_sourceControl.Tag.ToLower()))
						dummyPicture = System.IO.Path.Combine(AppSettings.AppPath, _dummyFiles[_sourceControl.Tag.ToLower()]);
					if (System.IO.File.Exists(dummyPicture))
					{
						// Unlike the attachment path, no size is taken from the control here.
						Shape newItem = slide.Shapes.AddPicture(dummyPicture, MsoTriState.msoFalse,
							MsoTriState.msoTrue, pointOnSlide.X, pointOnSlide.Y, -1, -1);
						newItem.AlternativeText = _sourceControl.Bookmark;
					}
				}
				else if (_sourceControl.ControlType == NamedItems.XMLNodes.Table.ToString())
				{
					// This ControlType test is case-sensitive, unlike the others; a table is
					// dropped only when there is no text selection.
					if (selectedText == null)
						PowerPointTableDrop(_sourceControl, slide, pointOnSlide);
					else
						MessageBox.Show("Insert table outside of text range!");
				}
				else
				{
					string bookmark = StartBookmark + _sourceControl.Bookmark + EndBookmark;
					if (Connect.IsTraceMode())
					{
						Connect.WriteTraceText(Connect.TraceTdaLogFile, _sourceControl.Name + ";" + _sourceControl.Bookmark);
					}

					// A checkbox entry also shows a checked box and the control's name, so
					// bookmark B with name N gives [B]☒ N.
					if (isCheckbox)
						bookmark += "☒ " + _sourceControl.Name;

					if (selectedText == null)
					{
						Shape textBox = slide.Shapes.AddTextbox(MsoTextOrientation.msoTextOrientationHorizontal, pointOnSlide.X, pointOnSlide.Y, 120, 24);
						textBox.TextFrame.TextRange.Text = bookmark;
						// The width comes from measuring the text with a GDI font of the box's
						// font name and size, and the font is disposed after measuring.
						using (var font = new System.Drawing.Font(textBox.TextFrame.TextRange.Font.Name, textBox.TextFrame.TextRange.Font.Size))
							textBox.Width = TextRenderer.MeasureText(bookmark, font).Width;
					}
					else
					{
						// The bookmark is added after the selected text, which is kept.
						selectedText.InsertAfter(bookmark);
					}

				}
			}
		}

		/// <summary>
		/// Adds the text as the paragraph after the given one, which ends with its paragraph mark
		/// ("\r") unless it is the last of the text.
		/// </summary>
		private static TextRange InsertParagraphAfter(TextRange paragraph, string text)
		{
			// A paragraph ending in \r gets the text plus its own mark after it; the last
			// paragraph has no mark, so one goes before the text. Either way the returned range is
			// the inserted text, whose bullet the callers then set.
			return paragraph.Text.EndsWith("\r") ? paragraph.InsertAfter(text + "\r") : paragraph.InsertAfter("\r" + text);
		}

		/// <summary>
		/// Compares names case-insensitively with every shape on this slide only; table shapes are
		/// named after their bookmark, so this finds a table already dropped here.
		/// </summary>
		private bool ShapeExists(Slide slide, string bookmarkName)
		{
			foreach (Shape shape in slide.Shapes)
			{
				if (shape.Name.ToLower() == bookmarkName.ToLower())
					return true;
			}
			return false;
		}

		private void PowerPointTableDrop(SourceControl sourceControl, Slide slide, UserControlObjectTree.POINT pointOnSlide)
		{
			string bookmark = sourceControl.Bookmark;
			// An empty bookmark or a control with no columns adds nothing and shows no message.
			if (ShapeExists(slide, bookmark))
				MessageBox.Show("Adding the same table multiple times in the same document is not supported");
			else if (!string.IsNullOrEmpty(bookmark) && sourceControl.Columns.Count > 0)
			{
				List<SourceControl> selectedFields = PickSelectedFields(sourceControl.Columns);
				// A cancelled dialog, or one with no field picked, adds nothing.
				if (selectedFields.Count == 0)
					return;
				// Two rows: captions in the first, the bracketed bookmark in the first cell of the
				// second as the data row placeholder.
				Shape tableShape = slide.Shapes.AddTable(2, selectedFields.Count,
					pointOnSlide.X, pointOnSlide.Y, selectedFields.Count * 120, 50);
				// ShapeExists checks this name on the next drop. The table is 120 points wide per
				// field, so three fields give 360, and 50 points high.
				tableShape.Name = bookmark;
				Table table = tableShape.Table;
				List<string> columnInfo = new List<string>();
				// Cells are 1-based, hence colNr + 1; captions fill the header row while names are
				// collected in the same order.
				for (int colNr = 0; colNr < selectedFields.Count; colNr++)
				{
					table.Rows[1].Cells[colNr + 1].Shape.TextFrame.TextRange.Text = selectedFields[colNr].Caption;
					columnInfo.Add(selectedFields[colNr].Name);
				} // for colNr

				table.Rows[2].Cells[1].Shape.TextFrame.TextRange.Text = StartBookmark + bookmark + EndBookmark;
				// The names are stored comma-joined in column order, so fields A, B and C give
				// A,B,C.
				tableShape.Tags.Add("Columns", string.Join(",", columnInfo));
			}
		}

		private List<SourceControl> PickSelectedFields(List<SourceControl> allFields)
		{
			List<SourceControl> selectedFields = new List<SourceControl>();
			// The dialog lists every field, and the using block disposes it on either return.
			using (DialogFields dlg = new DialogFields())
			{
				foreach (SourceControl srcControl in allFields)
				{
					dlg.AddItem(srcControl);
				}

				// Any result but OK returns the empty list, which the caller treats as nothing to
				// add.
				if (dlg.ShowDialog() != DialogResult.OK)
					return selectedFields;

				selectedFields = dlg.GetSelectedFields();
				if (Connect.IsTraceMode())
				{
					Connect.WriteTraceText(Connect.TraceTdaLogFile, "PickSelectedFields selectedFields: " + selectedFields.Count);
				}
			}
			return selectedFields;
		}
	}
}
