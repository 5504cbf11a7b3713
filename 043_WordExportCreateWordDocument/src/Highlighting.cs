/*
 * Converts a string into one Word paragraph whose runs follow the formatted sections that
 * SearchFormattedText finds under the highlighting schema in Options.Word. ParaHighlighting sorts
 * the sections by start, drops sections that share a start, then lets OrderSections drop sections
 * nested in the one before. It walks the remaining sections, emitting a styled run per section and
 * a plain run for each gap and for the text before and after them. When Options.Word.TemplatePath
 * is empty, runs get explicit Verdana 9 pt formatting; otherwise plain runs carry no properties
 * and take the template's styling.
 */
using SIP.TextFormatting;
using SIP.TextHighlighting;
using BELTETO.TextHighlighting;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Wordprocessing;

namespace WordExport.CreateWordDocument
{
    class Highlighting
    {
        public Paragraph ParaHighlighting(string txt)
        {
            Paragraph p = new Paragraph();
            // With the auto rule, Line counts 240ths of a line, so 276 gives 1.15 line spacing;
            // After 0 removes the space below the paragraph.
            ParagraphProperties pp = new ParagraphProperties(
                new SpacingBetweenLines() { After = "0", Line = "276", LineRule = LineSpacingRuleValues.Auto }
                );

            p.Append(pp);

            SearchFormattedText sft = new SearchFormattedText();
            sft.Text = txt;
            sft.HlSchema = Options.Word.TextHighlightingSchema;
            sft.SearchIfNeeded();
            List<FormatSection> sections = new List<FormatSection>();
            // The sections are copied into a list so they can be sorted and pruned in place.
            sections = sft.GetSections().ToList();
            if (sections.Count() > 0)
            {
                // Sorting by Start must come first, because DeleteDoubles and OrderSections only
                // compare neighbours.
                sections.Sort(new SectionStartComparerAscending());
                DeleteDoubles(ref sections);
                // i indexes the section after the one being emitted, so it starts at 1 while the
                // first section is handled.
                int i = 1;
                // Text before the first section; if that section starts at 0, an empty run is
                // still appended.
                if (Options.Word.TemplatePath == "")
                    p.Append(new Run(
                    runProps(),
                    new Text(txt.Substring(0, (int)sections[0].Start))
                    { Space = SpaceProcessingModeValues.Preserve }));
                else p.Append(new Run(new Text(txt.Substring(0, (int)sections[0].Start))
                { Space = SpaceProcessingModeValues.Preserve }));

                // OrderSections prunes the same list that sections refers to, so sections[i] below
                // indexes the pruned list. Trace: txt of length 10 with sections [2,5) and [7,9)
                // yields runs txt[0,2), section [2,5), gap [5,7), section [7,9), tail [9,10).
                foreach (FormatSection section in OrderSections(sections))
                {
                    try
                    {
                        if (i > 0) //section run
                        {
                            p.Append(new Run(
                                PropsConverter(section),
                                new Text(txt.Substring((int)section.Start, section.Lenght))));
                        }

                        if (i < sections.Count()) // rest between section run
                        {
                            // A gap run is written only when the next section starts after this
                            // one ends.
                            if (sections[i].Start - section.End > 0)
                            {
                                if (Options.Word.TemplatePath == "")
                                    p.Append(new Run(
                                    runProps(),
                                    new Text(txt.Substring((int)section.End, (int)(sections[i].Start - section.End)))
                                    { Space = SpaceProcessingModeValues.Preserve }));
                                else p.Append(new Run(new Text(txt.Substring((int)section.End, (int)(sections[i].Start - section.End)))
                                { Space = SpaceProcessingModeValues.Preserve }));
                            }
                            i++;
                        }
                        else if (txt.Length - section.End > 0)
                        {
                            if (Options.Word.TemplatePath == "")
                                p.Append(new Run(
                                runProps(),
                                new Text(txt.Substring((int)section.End, (int)(txt.Length - section.End)))
                                { Space = SpaceProcessingModeValues.Preserve }));
                            else p.Append(new Run(
                                new Text(txt.Substring((int)section.End, (int)(txt.Length - section.End)))
                                { Space = SpaceProcessingModeValues.Preserve }));
                        }
                    }
                    catch (Exception e)
                    { Console.WriteLine(e); }
                }
            }
            else
            {
                // With no sections, the whole text becomes a single run.
                if (Options.Word.TemplatePath == "")
                    p.Append(new Run(
                    runProps(),
                    new Text(txt))
);
                else p.Append(new Run(new Text(txt)));
            }

            return p;
        }

        /// <summary>
        /// On sorted input, removes each section whose end does not go past the end of the section
        /// before it, that is, one nested inside it. Stepping i back re-compares the same kept
        /// section with its new neighbour. Example: with [0,10), [2,5), [3,12), the section [2,5)
        /// is removed and [3,12) is kept because 12 &gt; 10. Returns the same list instance it was
        /// given.
        /// </summary>
        List<FormatSection> OrderSections(List<FormatSection> sections)
        {
            for (int i = 0; i < sections.Count() - 1; i++)
            {
                if (sections[i].Start <= sections[i + 1].Start)
                {
                    if (sections[i].End >= sections[i + 1].End)
                    {
                        sections.RemoveAt(i + 1);
                        i = i - 1;
                    }
                }
            }
            return sections;
        }

        /// <summary>
        /// When two neighbours share a Start, removes the one at i and keeps the later one.
        /// List.Sort is not stable, so which equal-start section survives is not fixed by the input
        /// order.
        /// </summary>
        void DeleteDoubles(ref List<FormatSection> sections)
        {
            for (int i = 0; i < sections.Count(); i++)
            {
                if ((i < sections.Count() - 1) && (i < sections.Count()))
                {
                    if (sections[i].Start == sections[i + 1].Start)
                    {
                        {
                            sections.RemoveAt(i);
                        }
                    }
                }
            }
        }


        /// <summary>
        /// FontSize is in half-points, so "18" means 9 pt; used only when no template path is set.
        /// </summary>
        RunProperties runProps()
        {
            RunProperties runProps = new RunProperties(
                    new RunFonts() { Ascii = "Verdana", HighAnsi = "Verdana" },
                    new FontSize() { Val = "18" });
            return runProps;
        }
        /// <summary>
        /// Fonts are added only when there is no template; Bold, Italic, Underline and Strike are
        /// added per the section's style flags; colours are always written.
        /// </summary>
        RunProperties PropsConverter(FormatSection section)
        {

            RunProperties run = new RunProperties();
            if (Options.Word.TemplatePath == "")
            {
                run.Append(
                    new RunFonts() { Ascii = "Verdana", HighAnsi = "Verdana" },
                    new FontSize() { Val = "18" });
            }
            var style = section.Style;
            {

                if (style.Bold)
                {
                    Bold bold = new Bold();
                    run.Append(bold);
                }
                if (style.Italic)
                {
                    Italic italic = new Italic();
                    run.Append(italic);
                }

                if (style.Underlined)
                {
                    Underline underline = new Underline();
                    run.Append(underline);
                }

                if (style.StrikeOut)
                {
                    Strike strike = new Strike();
                    run.Append(strike);
                }
            }

            // Colours are written as hex from the colour's integer value; the result is padded to
            // six digits.
            var foreColor = new Color() { Val = style.ForeColor.ToInt32().ToString("X6")};
            // A Clear pattern paints only the Fill colour behind the run, so Color "auto" has no
            // visible effect.
            var backColor = new Shading() { Val = ShadingPatternValues.Clear, Color = "auto", Fill = style.BackColor.ToInt32().ToString("X6") };

            run.Append(foreColor);
            run.Append(backColor);

            return run;
        }
    }
    /// <summary>
    /// Compares by Start alone; sections with equal starts compare as 0.
    /// </summary>
    public class SectionStartComparerAscending : IComparer<FormatSection>
    {
        public int Compare(FormatSection x, FormatSection y)
        {
            if (x.Start.CompareTo(y.Start) != 0)
            {
                return x.Start.CompareTo(y.Start);
            }
            else return 0;
        }
    }
}
