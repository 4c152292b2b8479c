/*
 * Builds the list of bookmarks actually used in an edited HTML document and writes it to a text
 * file. FillOutput scans the document against the bookmark sets and controls held in Program. It
 * collects tables with their chosen columns, then image and checkbox ids, then bracketed root
 * bookmarks in the body text. WriteOutput writes the document file name followed by those entries,
 * one per line. FillOutput must run first, since WriteOutput only writes what is already in the
 * list.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.IO;
using mshtml;

namespace OutlookTemplateDesigner
{
    class Output
    {
        /// <summary>
        /// Rebuilt by each FillOutput call; WriteOutput inserts the document name at its front, so
        /// a second write without refilling would repeat that name.
        /// </summary>
        private List<string> _output = new List<string>();

        internal string FileName { get; set; }
        internal string DocumentFileName { get; set; }

        internal void FillOutput(HTMLDocument document)
        {
            if (Program.IsTraceMode())
            {
                Program.WriteTraceText(Program.TraceTdaLogFile, "FillOutput start", false);
            }

            _output = new List<string>();

            if (document != null)
            {
                // Only bookmarks in Program.TableBookmarks are looked up; a missing element gives
                // null, and a non-table element makes the cast throw, so in both cases the
                // bookmark is skipped.
                foreach (string bookmark in Program.TableBookmarks)
                {
                    IHTMLTable table = null;

                    try
                    {
                        table = (IHTMLTable)document.getElementById(bookmark);
                    }
                    catch
                    {
                    }

                    if (table != null)
                    {
                        var sourceTable = Program.Tables.Where(x => x.Bookmark == bookmark).FirstOrDefault();

                        if (sourceTable != null)
                        {
                            var columnBookmarks = sourceTable.Columns.Select(x => x.Bookmark).ToList();
                            // Each line holds the table bookmark followed by comma-separated
                            // column names in header order: table "T1" with header ids "T1.A" and
                            // "T1.B", whose controls are named A and B, gives "T1,A,B".
                            string tableLine = bookmark;

                            foreach (HTMLTableCell cell in table.rows.item(0).cells)
                            {
                                string cellBookmark = (string)((DispHTMLTableCell)cell).getAttribute("id", 0);
                                // Header cells whose id belongs to no column of this table are
                                // left out, so cells with other ids do not reach the output.
                                if (cellBookmark != null && columnBookmarks.Contains(cellBookmark))
                                {
                                    string columnName = Program.ColumnControls.Where(x => x.Bookmark == cellBookmark).FirstOrDefault().Name;
                                    if (columnName != null)
                                    {
                                        tableLine += "," + columnName;
                                    }
                                }
                            }
                            if (!string.IsNullOrEmpty(tableLine))
                            {
                                _output.Add(tableLine);
                            }
                            if (Program.IsTraceMode())
                            {
                                Program.WriteTraceText(Program.TraceTdaLogFile, "Table to Output: " + tableLine, false);
                            }
                        }

                    }

                }

                try
                {
                    // Images and checkboxes are listed by element id, once each, and only when the
                    // id is a known image or checkbox bookmark; an error while walking the
                    // elements silently ends that scan.
                    foreach (IHTMLElement img in document.getElementsByTagName("img"))
                    {
                        string imgBookmark = (string)img.getAttribute("id", 0);

                        if (!string.IsNullOrEmpty(imgBookmark) && Program.ImageBookmarks.Contains(imgBookmark) && !_output.Contains(imgBookmark))
                        {
                            _output.Add(imgBookmark);
                        }
                    }
                }
                catch {
                }

                try
                {
                    foreach (IHTMLElement imput in document.getElementsByTagName("input"))
                    {
                        string inputBookmark = (string)imput.getAttribute("id", 0);

                        if (!string.IsNullOrEmpty(inputBookmark) && Program.CheckBoxBookmarks.Contains(inputBookmark) && !_output.Contains(inputBookmark))
                        {
                            _output.Add(inputBookmark);
                        }
                    }
                } catch {
                }

                string htmlText = document.body.innerHTML;

                // Matches text between a "[" and the next "]" with no bracket inside, so "[A] and
                // [B]" yields A and B, and "[[C]]" yields C.
                Regex myRegex = new Regex(@"(?<=\[)[^\[\]]+(?=\])", RegexOptions.Multiline);

                // The HashSet drops repeats, so a bookmark used several times is written once; its
                // enumeration order is not guaranteed to follow the document.
                var rootBookmarks = new HashSet<string>();

                foreach (Match match in myRegex.Matches(htmlText))
                {
                    string b = match.Value;

                    // Bracketed text that is not a known root bookmark, such as ordinary words in
                    // brackets, is ignored.
                    if (Program.RootBookmarks.Contains(b))
                    {
                        rootBookmarks.Add(b);
                    }
                    
                }

                _output.AddRange(rootBookmarks.ToList());

            }
        }

        internal void WriteOutput()
        {

            try
            {
                if (Program.IsTraceMode())
                {
                    Program.WriteTraceText(Program.TraceTdaLogFile, "WriteOutput start to: " + FileName, false);
                }

                if (_output.Count > 0)
                {
                    // The document file name becomes the first line, ahead of the collected
                    // entries.
                    _output.Insert(0, DocumentFileName);

                    if (Program.IsTraceMode())
                    {
                        Program.WriteTraceText(Program.TraceTdaLogFile, "_bookmarks: " + string.Join(Environment.NewLine, _output), false);
                    }
                    File.WriteAllLines(FileName, _output);
                }
                else
                {
                    // With nothing collected, an empty file is still created, replacing any
                    // earlier content.
                    File.Create(FileName).Dispose();
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
    }
}
