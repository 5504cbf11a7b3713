/*
 * Builds the document's style sheet in WordprocessingML. GenerateContentStyle calls ten private
 * factory methods, each returning one freshly built Style, appends them to a new Styles root in a
 * fixed order, and installs that root on the given style part. The factories share no state. The
 * style IDs they set are the keys that BasedOn and NextParagraphStyle references, and paragraphs
 * elsewhere, use to find a style. Paragraph, table and character styles sit together in one list.
 */
using System;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;

namespace WordExport.CreateWordDocument
{
    /// <summary>
    /// Generates the style for the document.
    /// </summary>
    class GenerateStyle
    {
        /// <summary>
        /// Generate the style part.
        /// </summary>
        /// <param name="styleDefPart">The style definition part.</param>
        public void GenerateContentStyle(StyleDefinitionsPart styleDefPart)
        {
            // A new Styles root is built on each call, so assigning it below replaces whatever
            // styles the part held before rather than merging with them. A null part throws when
            // its Styles property is set.
            Styles styles = new Styles();
            styles.Append(Standart());
            styles.Append(Heading());
            styles.Append(UnderHeading());
            styles.Append(FoodUnderHeadStyle());
            styles.Append(NormaleTable());
            styles.Append(TableCellStyle());
            styles.Append(TableStyle());
            styles.Append(HeaderStyle());
            styles.Append(FooterStyle());
            styles.Append(Directory());
            styleDefPart.Styles = styles;
        }

        /// <summary>
        /// Generates the standard style.
        /// </summary>
        /// <returns>A new style</returns>
        private Style Standart()
        {
            // Default marks this as the paragraph style for paragraphs that name no style. Only
            // one paragraph style should carry it, so keep it off the other paragraph factories.
            Style style = new Style { Type = StyleValues.Paragraph, StyleId = "Standard", Default = true };
            style.Append(new StyleName { Val = "Normal" });
            style.Append(new PrimaryStyle());
            return style;
        }

        /// <summary>
        /// Generates the document's header style.
        /// Doc header.
        /// </summary>
        /// <returns>A new style.</returns>
        private Style Heading()
        {
            Style style = new Style { Type = StyleValues.Paragraph, StyleId = "berschrift1" };
            // Child elements are appended in the sequence the WordprocessingML schema fixes for a
            // style: name, basedOn, next, then priority and visibility flags, rsid, pPr and rPr.
            // Moving an Append call out of that order can make the part fail validation.
            style.Append(new StyleName { Val = "heading 1" });
            style.Append(new BasedOn { Val = "Standart" });
            style.Append(new NextParagraphStyle { Val = "Standard" });

            StyleParagraphProperties paragraphProperties = new StyleParagraphProperties();
            SpacingBetweenLines spacingBetweenLines = new SpacingBetweenLines();
            spacingBetweenLines.Before = "240";
            spacingBetweenLines.After = "240";

            StyleRunProperties iODocHeader = new StyleRunProperties();
            iODocHeader.Append(new RunFonts
            {
                AsciiTheme = ThemeFontValues.MajorHighAnsi,
                HighAnsiTheme = ThemeFontValues.MajorHighAnsi,
                EastAsiaTheme = ThemeFontValues.MajorEastAsia,
                ComplexScriptTheme = ThemeFontValues.MajorBidi
            });
            // Val gives a fixed RGB hex value, while ThemeColor and ThemeShade tie the same color
            // to the document theme's Accent1 with a shade applied.
            iODocHeader.Append(new Color { Val = "2E74B5", ThemeColor = ThemeColorValues.Accent1, ThemeShade = "BF" });
            // FontSize counts half-points, so "32" gives 16 pt text. The complex-script size is
            // set to match, so complex-script text gets the same height.
            iODocHeader.Append(new FontSize { Val = "32" });
            iODocHeader.Append(new FontSizeComplexScript { Val = "32" });

            style.Append(paragraphProperties);
            style.Append(iODocHeader);
            return style;
        }

        /// <summary>
        /// Generates the style for the document's subheader.
        /// Under doc header.
        /// </summary>
        /// <returns>A new style.</returns>
        private Style UnderHeading()
        {
            Style style = new Style { Type = StyleValues.Paragraph, StyleId = "berschrift2" };
            style.Append(new StyleName { Val = "heading 2" });
            style.Append(new BasedOn { Val = "Standart" });
            style.Append(new UnhideWhenUsed());
            StyleParagraphProperties paragraphProperties = new StyleParagraphProperties();
            SpacingBetweenLines spacingBetweenLines = new SpacingBetweenLines();
            spacingBetweenLines.Before = "240";
            spacingBetweenLines.After = "120";

            style.Append(paragraphProperties);
            return style;
        }

        /// <summary>
        /// Generates the body text style.
        /// </summary>
        /// <returns>A new style.</returns>
        private Style TableCellStyle()
        {
            Style style = new Style { Type = StyleValues.Paragraph, StyleId = "Textkrper" };
            style.Append(new StyleName { Val = "Body Text" });
            style.Append(new BasedOn { Val = "Standart" });
            style.Append(new UnhideWhenUsed());
            StyleParagraphProperties paragraphProperties = new StyleParagraphProperties();
            // KeepNext holds the paragraph on the same page as the one after it, and KeepLines
            // stops the paragraph itself from splitting across a page break.
            paragraphProperties.Append(new KeepNext());
            paragraphProperties.Append(new KeepLines());
            style.Append(paragraphProperties);

            return style;
        }

        private Style NormaleTable()
        {
            // This is the default for the table type, so tables that reference no style get it.
            // Tabellenraster below inherits from it through this ID.
            Style style = new Style { Type = StyleValues.Table, StyleId = "NormaleTabelle", Default = true };
            style.Append(new StyleName { Val = "Normal Table" });
            // UIPriority orders styles in Word's style lists, with lower values sorting first.
            // SemiHidden hides the style from those lists, while UnhideWhenUsed shows it again
            // once the document uses it.
            style.Append(new UIPriority { Val = 99 });
            style.Append(new SemiHidden());
            style.Append(new UnhideWhenUsed());
            return style;
        }

        private Style TableStyle()
        {
            Style style = new Style { Type = StyleValues.Table, StyleId = "Tabellenraster" };
            style.Append(new StyleName { Val = "Table Grid" });
            // BasedOn must match the StyleId string "NormaleTabelle" exactly for this style to
            // inherit the table defaults above.
            style.Append(new BasedOn { Val = "NormaleTabelle" });
            style.Append(new UIPriority { Val = 39 });
            style.Append(new Rsid { Val = "007D44BE" });
            return style;
        }

        private Style HeaderStyle()
        {
            Style style = new Style { Type = StyleValues.Paragraph, StyleId = "Kopfzeile" };
            StyleParagraphProperties paragraphProperties = new StyleParagraphProperties();

            Tabs tabs = new Tabs();
            // Tab positions are in twentieths of a point. 9072 gives a right tab at 453.6 pt, and
            // 4536, half of that, places a centered tab midway.
            tabs.Append(new TabStop { Val = TabStopValues.Center, Position = 4536 });
            tabs.Append(new TabStop { Val = TabStopValues.Right, Position = 9072 });
            SpacingBetweenLines spacingBetweenLines = new SpacingBetweenLines
            {
                After = "0",
                Line = "240",
                LineRule = LineSpacingRuleValues.Auto
            };

            paragraphProperties.Append(tabs);
            style.Append(paragraphProperties);

            return style;
        }

        private Style FooterStyle()
        {
            Style style = new Style { Type = StyleValues.Paragraph, StyleId = "Fuzeile" };
            StyleParagraphProperties paragraphProperties = new StyleParagraphProperties();

            Tabs tabs = new Tabs();
            tabs.Append(new TabStop { Val = TabStopValues.Center, Position = 4536 });
            tabs.Append(new TabStop { Val = TabStopValues.Right, Position = 9072 });
            // Line "240" with the Auto rule is measured in 240ths of a line, so it means single
            // spacing. After "0" removes space below each footer paragraph.
            SpacingBetweenLines spacingBetweenLines = new SpacingBetweenLines { After = "0", Line = "240", LineRule = LineSpacingRuleValues.Auto };

            paragraphProperties.Append(tabs);
            paragraphProperties.Append(spacingBetweenLines);

            style.Append(paragraphProperties);

            return style;
        }

        private Style FoodUnderHeadStyle()
        {
            Style style = new Style { Type = StyleValues.Paragraph, StyleId = "Untertitel" };
            style.Append(new StyleName { Val = "Subtitle" });
            style.Append(new NextParagraphStyle { Val = "Standert" });
            style.Append(new PrimaryStyle());
            StyleParagraphProperties paragraphProperties = new StyleParagraphProperties();
            NumberingProperties numberingProperties = new NumberingProperties();
            // The level reference is zero-based, so Val 1 selects the second level of a numbering
            // definition.
            numberingProperties.Append(new NumberingLevelReference { Val = 1 });
            paragraphProperties.Append(numberingProperties);

            style.Append(paragraphProperties);

            return style;
        }

        private Style Directory()
        {
            // As a character style it carries only run properties. CustomStyle flags it as
            // user-defined rather than one of Word's built-in styles.
            Style style = new Style
            {
                Type = StyleValues.Character,
                StyleId = "berschrift1Zchn",
                CustomStyle = true
            };

            StyleRunProperties styleRunProperties = new StyleRunProperties();
            // These run properties repeat the ones in Heading one for one. A change to the heading
            // font, color or size must be made in both places to keep the two looking alike.
            styleRunProperties.Append(new RunFonts
            {
                AsciiTheme = ThemeFontValues.MajorHighAnsi,
                HighAnsiTheme = ThemeFontValues.MajorHighAnsi,
                EastAsiaTheme = ThemeFontValues.MajorEastAsia,
                ComplexScriptTheme = ThemeFontValues.MajorBidi
            });
            styleRunProperties.Append(new Color { Val = "2E74B5", ThemeColor = ThemeColorValues.Accent1, ThemeShade = "BF" });
            styleRunProperties.Append(new FontSize { Val = "32" });
            styleRunProperties.Append(new FontSizeComplexScript { Val = "32" });

            style.Append(styleRunProperties);

            return style;
        }
    }
}
