/*
 * Lays out a checklist preview as WPF pages. Each page is a Grid that holds an optional background
 * canvas loaded from a ".ld" file, with a transparent Canvas stacked above it for the checklist
 * text. render walks the item tree recursively through printItemToCanvas and printList. The shared
 * field x tracks the vertical position on the current page. When x passes linesOnPage, a new page
 * is opened and long text is split across pages by an estimate of characters per line. buildPdf
 * reuses the same pages to print a FixedDocument.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Media;
using TaxDev.Files.Checklist;
using main.belritec.BelritecDataFile;
using Wpf.MelleTix;
using Wpf.MelleTix.LD;
using static CheckListEditor.App;
using System.Collections.ObjectModel;
using System.Windows.Markup;
using System.Printing;

namespace CheckListEditor
{
    class PreviewRenderer
    {
        /// <summary>
        /// Relative folder for the background layouts; the file used is this path plus the
        /// checklist's pgname plus ".ld".
        /// </summary>
        static string ldCanvasBasePath = @"..\backup\";

        /// <summary>
        /// Background text containing "$$CY" or "$$LY" has those placeholders replaced with these
        /// strings.
        /// </summary>
        static string cyReplacementText = "2019";
        static string pyReplacementText = "2018";

        static double nextLineIncrement = 15;
        static double startingLineOnPage = 140;
        /// <summary>
        /// Bottom limit of the printable area: 140 + 58 * 15 = 1010, which leaves room for 58 lines
        /// of 15 below the start line.
        /// </summary>
        static double linesOnPage = startingLineOnPage + 58 * nextLineIncrement;
        /// <summary>
        /// A text block's MaxWidth shrinks by indentWidth for each nesting level; at depth 2 it is
        /// 655 - 30 = 625.
        /// </summary>
        static readonly int maxWidth = 655;
        static readonly int indentWidth = 15;

        /// <summary>
        /// Top-level items start at this left offset, and each nested list adds nextColumnIncrement
        /// to it.
        /// </summary>
        static double startingColumn = 25;
        static double nextColumnIncrement = 37;

        /// <summary>
        /// Used as the bottom margin of every page Grid, which spaces the pages apart in the
        /// preview.
        /// </summary>
        static double canvasHeight = 1100;

        /// <summary>
        /// The canvas that receives text right now; printNewCanvas replaces it.
        /// </summary>
        Canvas activePGCanvas;

        checklistsChecklistPreviewViewModel checklist;

        /// <summary>
        /// Despite its name, x is the vertical position passed to Canvas.SetTop, while the y
        /// parameters are horizontal offsets. Starting at MaxValue makes the first printed item
        /// open a page.
        /// </summary>
        double x = double.MaxValue;

        /// <summary>
        /// Nesting level, kept by printList; it narrows the width and the characters-per-line
        /// estimate.
        /// </summary>
        int depth = 0;

        string LDCanvasSource;

        public PreviewRenderer(checklistsChecklistPreviewViewModel checklist)
        {
            this.checklist = checklist;
            // Rendering happens in the constructor, so pages are filled before the view model's
            // constructor returns.
            render();
        }

        public void render()
        {

            // Every render starts from scratch. Resetting x to int.MaxValue means the first item
            // sees x >= linesOnPage and opens page one.
            checklist.pages.Clear();
            x = int.MaxValue;
            depth = 0;
            LDCanvasSource = ldCanvasBasePath + checklist.pgname + ".ld";
            printItemToCanvas(checklist, checklist.source, startingColumn);
        }

        void printNewCanvas(checklistsChecklistPreviewViewModel viewModel)
        {
            Grid grid = new Grid() { Margin = new Thickness(0, 0, 0, canvasHeight) };
            viewModel.pages.Add(grid);

            // When the layout file is missing, the page still gets its header and body text but
            // has no background; the miss is only logged.
            if (System.IO.File.Exists(LDCanvasSource))
            {
                var x = new LDStaticCanvas() { Source = LDCanvasSource };
                foreach (UIElement u in ((Canvas)((Grid)x.Content).Children[0]).Children)
                {
                    if (u is TextBlock)
                    {
                        // The inlines are copied out and cleared before editing, then added back.
                        // Each inline is cast to Run.
                        List<object> list = new List<object>();
                        list.AddRange(((TextBlock)u).Inlines);
                        ((TextBlock)u).Inlines.Clear();
                        foreach (Run r in list)
                        {
                            r.Text = r.Text.Replace("$$CY", cyReplacementText);
                            r.Text = r.Text.Replace("$$LY", pyReplacementText);
                        }
                        ((TextBlock)u).Inlines.AddRange(list);
                    }
                }

                grid.Children.Add(x);
            }
            else
            {
                App.addLog("previewerror:"+ LDCanvasSource + " does not exist");
            }

            // The canvas is added after the background, so it draws on top of it.
            activePGCanvas = new Canvas() { Background = Brushes.Transparent };
            grid.Children.Add(activePGCanvas);

            ChecklistItem header = new checklistsText() { title = checklist.previewDataFile.headerName };

            // The header name goes at column 90 and the id at column 680, both at vertical
            // position 98. A throwaway text item serves only for the bold lookup.
            x = 98;
            activePGCanvas.Children.Add(printText(checklist.previewDataFile.headerName, header, 90));

            x = 98;
            activePGCanvas.Children.Add(printText(checklist.previewDataFile.id, header, 680));

            // Body text begins at vertical position 140 on every page.
            x = startingLineOnPage;
        }

        void printItemToCanvas(checklistsChecklistPreviewViewModel viewModel, ChecklistItem item, double y)
        {
            // The blank line is added before the page check, so it can push the item onto a new
            // page.
            if (tryGetPropertyBool(item, "addNewLine"))
            {
                x += nextLineIncrement;
            }

            if (x >= linesOnPage)
            {
                printNewCanvas(viewModel);
            }

            // yIncrement shifts the title to the right of the checkbox marks: 18.5 for one box,
            // 48.1 for two.
            double yIncrement = 0;

            System.Windows.Controls.TextBlock textBlock = null;
            if (item.GetType().Equals(typeof(checklistsText)) || item.GetType().Equals(typeof(checklistsGroup)))
            {
                textBlock = printText(item, y);
            }
            else if (item.GetType().Equals(typeof(checklistsCheckbox)))
            {
                // The mark block is placed at once; only the title block goes through the overflow
                // handling below.
                textBlock = printText(" [  ]", item, y);
                activePGCanvas.Children.Add(textBlock);
                yIncrement = nextColumnIncrement * 0.5;
                textBlock = printText(item, y + yIncrement);
            }
            else if (item.GetType().Equals(typeof(checklistsDoubleCheckbox)))
            {
                textBlock = printText(" [  ]   [  ]", item, y);
                activePGCanvas.Children.Add(textBlock);
                yIncrement = nextColumnIncrement * 1.3;
                textBlock = printText(item, y + yIncrement);
            }
            else if(item.GetType().Equals(typeof(checklistsCustom)) && checklist.previewDataFile.dataFile != null)
            {
                var custom = (checklistsCustom)item;
                // For a custom item, every record whose screen number matches is evaluated once
                // for each entry in items.
                var recs = checklist.previewDataFile.dataFile.Records.Where(x => x.ScreenNumber == custom.screen).ToList();
                foreach (checklistsCustomItem c in ((checklistsCustom)item).items)
                {
                    foreach(DataFileRecord rec in recs) {

                        // The one-character code read at offset tsj falls back to "t" when tsj is
                        // 0 or the field is blank.
                        string taxpayer = custom.tsj != 0 ? rec.GetSubString((int)custom.tsj, 1).Trim() : "";
                        taxpayer = taxpayer.Equals("") ? "t" : taxpayer;

                        string value = c.index != 0 ? rec.GetSubString(c.index, c.length).Trim() : "";
                        // The value is taken from the record field, else from the entry's text,
                        // else from the taxpayer name for code t or s or "Joint" for j. Any other
                        // code leaves it empty.
                        value = value.Equals("") ? c.text == null ? "" : c.text : value;

                        if (value.Equals(""))
                        {
                            if (taxpayer.Equals("t"))
                            {
                                value = checklist.previewDataFile.tpName;
                            }
                            else if (taxpayer.Equals("s"))
                            {
                                value = checklist.previewDataFile.spName;
                            }
                            else if (taxpayer.Equals("j"))
                            {
                                value = "Joint";
                            }
                        }

                        // A nonzero pindex requires that field to be filled, and a nonzero mindex
                        // requires that field to be blank; otherwise the value is cleared and
                        // nothing prints.
                        value = (c.pindex != 0 && rec.GetSubString(c.pindex, c.plength).Trim().Equals("")) ? "" : value;
                        value = (c.mindex != 0 && !rec.GetSubString(c.mindex, c.mlength).Trim().Equals("")) ? "" : value;

                        if (!value.Equals(""))
                        {
                            // Each surviving value prints as a synthetic checkbox with no children
                            // at the same column, so it goes through the same paging.
                            checklistsCheckbox check = new checklistsCheckbox()
                            {
                                title = value,
                                items = new ObservableCollection<object>()
                            };
                            printItemToCanvas(viewModel, check, y);
                        }
                    }
                }
            }


            if (textBlock != null)
            {
                // The loop runs while the estimated height passes the bottom. Example: x=980 and
                // height 60 clip the block to 30, so 2 lines of 125 characters (depth 0) = 250
                // characters stay on this page.
                while (textBlock.Height + x > linesOnPage)
                {
                    textBlock.Height = linesOnPage - x;

                    int colLen = 125 - depth * 5;

                    int charToPage = (int)(textBlock.Height / nextLineIncrement) * colLen;

                    List<Run> runList = textBlock.Inlines.Cast<Run>().ToList();

                    textBlock.Inlines.Clear();

                    int count = 0;
                    foreach (Run r in runList)
                    {
                        count += r.Text.Length;
                        if (
                            count - r.Text.Length <= charToPage && count > charToPage
                            )
                        {
                            // breakPint is the offset inside the run where the running count
                            // reaches charToPage. It is walked back to the nearest space, or to 0
                            // if no space is found.
                            int breakPint = r.Text.Length - (count - charToPage);
                            while (breakPint > 0 && !r.Text.Substring(breakPint, 1).Equals(" "))
                            {
                                breakPint--;
                            }

                            
                            // The remainder starts after the space and keeps the run's weight,
                            // style and colour.
                            Run r1 = new Run(r.Text.Substring(r.Text.Substring(breakPint, 1).Equals(" ") ? breakPint + 1 : breakPint))
                            {
                                FontWeight = r.FontWeight,
                                FontStyle = r.FontStyle,
                                Foreground = r.Foreground
                            };

                            r.Text = r.Text.Substring(0, breakPint);

                            textBlock.Inlines.Add(r);

                            // The first part is placed on the old page. printNewCanvas then resets
                            // x to 140, and the remaining runs collect in a fresh block.
                            activePGCanvas.Children.Add(textBlock);

                            printNewCanvas(viewModel);

                           
                            textBlock = new TextBlock();
                            textBlock.Inlines.Add(r1);

                        }
                        else {
                            textBlock.Inlines.Add(r);
                        }
                    }

                    // The runs are rebuilt through printText to get the font, the width, a new
                    // height and a position at the new x. The loop repeats if the block is still
                    // too tall.
                    List<Run> tmpR = textBlock.Inlines.Cast<Run>().ToList();
                    textBlock.Inlines.Clear();
                    textBlock = printText(tmpR, item, y + yIncrement);
                }


                activePGCanvas.Children.Add(textBlock);

                // x advances by the estimated height, not by the measured layout.
                x += textBlock.Height;
            }

            // Children print below their parent's text.
            if (item is ChecklistItemList)
            {
                printList(viewModel, (ChecklistItemList)item, y);
            }

            // If the group's heading is still the last child, nothing printed under it. The
            // heading is removed and x is rolled back, including any added blank line.
            if (item.GetType().Equals(typeof(checklistsGroup)) && (activePGCanvas.Children.IndexOf(textBlock)) == activePGCanvas.Children.Count - 1)
            {
                activePGCanvas.Children.Remove(textBlock);
                if(tryGetPropertyBool(item, "addNewLine"))
                {
                    x -= nextLineIncrement;
                }
                x -= textBlock.Height;
            }
        }

        void printList(checklistsChecklistPreviewViewModel viewModel, ChecklistItemList list, double y)
        {
            depth++;

            // Children are indented by 37. Under a double checkbox they get a further 25.9 so they
            // sit beneath the title rather than the marks.
            y += nextColumnIncrement;

            if (list is checklistsDoubleCheckbox)
            {
                y += nextColumnIncrement * 0.7;
            }

            foreach (ChecklistItem item in list.items)
            {
                printItemToCanvas(viewModel, item, y);
            }
            depth--;
        }

        TextBlock printText(ChecklistItem item, double y)
        {
            var text = (string)item.GetType().GetProperty("title").GetValue(item);
            return printText(text, item, y);
        }

        bool tryGetPropertyBool(object item, string propertyName)
        {
            // Returns false when the item's type has no property of that name.
            var isBold = item.GetType().GetProperty(propertyName);
            return isBold == null ? false : (bool)isBold.GetValue(item);
        }

        TextBlock printText(string text, ChecklistItem item, double y)
        {
            return printText(getRuns(text), item, y);
        }

        TextBlock printText(IEnumerable<Run> runs, ChecklistItem item, double y)
        {
            int textLength = 0;
            runs.ToList().ForEach(x => textLength += x.Text.Length);

            // Characters per line are estimated as 125 at depth 0, less 5 per level. Height is
            // ceil(length / colLen) * 15; for example, 130 characters at depth 1 give 2 lines, so
            // 30.
            int colLen = 125 - depth * 5;


            TextBlock textBlock = new TextBlock()
            {
                FontFamily = FontConstants.Arial,
                FontSize = 12
            };
            textBlock.Height = (int)(textLength / colLen + (textLength % colLen == 0 ? 0 : 1)) * nextLineIncrement;
            textBlock.TextWrapping = TextWrapping.Wrap;
            textBlock.MaxWidth = maxWidth - (depth) * indentWidth;
            textBlock.FontWeight = tryGetPropertyBool(item, "isBold") ? FontWeights.Bold : FontWeights.Regular;
            textBlock.Inlines.AddRange(runs);
            Canvas.SetLeft(textBlock, y);
            // The block is positioned at the current x, but x is not advanced here; callers do
            // that.
            Canvas.SetTop(textBlock, x);

            return textBlock;
        }

        List<Run> getRuns(string text)
        {
            List<Run> runList = new List<Run>();
            // The pattern is greedy, so several tags on one line merge into a single match. The
            // text between separate matches is kept as plain runs.
            Regex regex = new Regex("<[bi]>.*</[bi]>");
            var matchResult = regex.Matches(text == null ? "" : text);
            if (matchResult.Count > 0)
            {
                // Text before the first match, between matches and after the last match is kept as
                // plain runs.
                runList.Add(new Run(text.Substring(0, matchResult[0].Index)));
                int prevEnd = matchResult[0].Index;
                foreach (Match match in matchResult)
                {
                    if (match.Index > prevEnd)
                    {
                        runList.Add(new Run(text.Substring(prevEnd, match.Index - prevEnd)));
                    }
                    // Substring(3, Length - 7) strips the 3-character opening tag and the
                    // 4-character closing tag: "<b>Note</b>" (11 characters) gives "Note". Only a
                    // "b" tag sets bold weight.
                    runList.Add(new Run(match.Value.Substring(3, match.Length - 7))
                    {
                        FontWeight = match.Value.Substring(1, 1).ToLower().Equals("b") ? FontWeights.Bold : FontWeights.Regular,
                    });
                    prevEnd = match.Index + match.Length;
                }
                runList.Add(new Run(text.Substring(matchResult[matchResult.Count - 1].Index + matchResult[matchResult.Count - 1].Length)));

            }
            else
            {
                runList.Add(new Run(text));
            }
            return runList;
        }

        public static void buildPdf(checklistsChecklist checklist, PreviewDataFile previewDataFile)
        {
            // Constructing the view model renders its pages right away, so they are ready to wrap
            // here.
            checklistsChecklistPreviewViewModel previewModel = new checklistsChecklistPreviewViewModel(checklist, previewDataFile);
            FixedDocument fixedDocument = new FixedDocument();

            foreach (UIElement page in previewModel.pages)
            {
                // Each page Grid goes into a FixedPage, which is attached to a PageContent through
                // IAddChild.
                FixedPage fixedPage = new FixedPage();
                fixedPage.Children.Add(page);
                PageContent pageContent = new PageContent();
                ((IAddChild)pageContent).AddChild(fixedPage);
                fixedDocument.Pages.Add(pageContent);
            }

            PrintDialog printDialog = new PrintDialog();
            // The queue is set to the named PDF printer on the local print server, and nothing
            // prints unless the dialog is confirmed.
            printDialog.PrintQueue = new PrintQueue(new PrintServer(), "Microsoft Print to PDF");
            if (printDialog.ShowDialog() == true)
            {
                printDialog.PrintDocument(fixedDocument.DocumentPaginator, "Preview");
            }
        }
    }
}
