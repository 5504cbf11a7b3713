/*
 * Builds the Open XML Word tables for a patent export: a document-information table, a patent
 * family table and a comment table. The three public methods read a DataDownload object and the
 * global Options.Word flags to decide which rows to emit. They compose those rows from the private
 * helpers TblCell, TblCellLink, IPCCPCTableCell and GridRow, which share one paragraph spacing and
 * express widths in dxa (twentieths of a point). GridRow also serves as a spacer row spanning
 * several grid columns. PDF link cells take an image id from the caller, and PatentFamily advances
 * that id by reference.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using DocumentFormat.OpenXml;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;

using VelneZa;
using IPCSelect;
using RentaRia;

namespace WordExport.CreateWordDocument
{
    public class Tables
    {


        #region table 

        /// <summary>
        /// Builds the two-column document-information table, with optional rows for number,
        /// application, priority, legal status, applicants, inventors and IPC/CPC codes. Only this
        /// table gets the floating-position properties from TableProps.
        /// </summary>
        public Table DocInf(DataDownload dsRead, MainDocumentPart mdp, PDFLink pdfLink, int id)
        {
            Table table5 = new Table();

            table5.Append(TableProps());

            // cell01Width is subtracted from the value-column width and also passed to GridRow as
            // the spacer row height, so every spacer here is 80 dxa high.
            long cell01Width = 80;
            long cell02Width = 2369;

            // Worked widths: with a PDF link, 6132 - 80 - 2369 = 3683 for the value cell, leaving
            // room for the 3116-wide link cell. Without a link, 9388 - 80 - 2369 = 6939.
            int cell2Width = 0;
            if (Options.Word.PDFLink)
            {
                cell2Width = 6132 - (int)cell01Width - (int)cell02Width;
            }
            else
            {
                cell2Width = 9388 - (int)cell01Width - (int)cell02Width;
            }

            string[] strApplArray = null;
            string[] strInvArray = null;

            // These arrays stay null when their option is off. They are only iterated under the
            // same flags below.
            if (Options.Word.ExportApplicants) { strApplArray = dsRead.Applicants; }
            if (Options.Word.ExportInventors) { strInvArray = dsRead.Inventors; }

            if (Options.Word.ExportDocNo)
            {
                if (Options.Word.PDFLink)
                {
                    // The trailing link cell has empty text and a fixed width of 3116. Its content
                    // comes from TblCellLink using the document's own CC, number and kind.
                    table5.Append(new TableRow(TblCell(WordStrings.PubNoDate, cell02Width, true, true), TblCell(dsRead.CCDocNoKD + " (" + dsRead.Published.ToShortDateString() + ") ", cell2Width, false, false), TblCellLink("", 3116, mdp, pdfLink, id, dsRead.CC, dsRead.No, dsRead.KD)));
                }
                else
                {
                    table5.Append(new TableRow(TblCell(WordStrings.PubNoDate, cell02Width, true, false), TblCell(dsRead.CCDocNoKD + " (" + dsRead.Published.ToShortDateString() + ")", cell2Width, false, false)));
                }
            }
            if (Options.Word.ExportApplNo)
            {
                table5.Append(new TableRow(TblCell(WordStrings.AppNoDate, cell02Width, true, false), TblCell(dsRead.ApplicationNo + " (" + dsRead.Filed.ToShortDateString() + ")", cell2Width, false, false)));
            }
            if (Options.Word.ExportPriority)
            {
                table5.Append(new TableRow(TblCell(WordStrings.PrioNoDate, cell02Width, true, false), TblCell(dsRead.PrioNo + " (" + dsRead.PrioDate.ToShortDateString() + ")", cell2Width, false, false)));
            }
            if (Options.Word.ExportLegalStatus)
            {
                // Spacer row, one cell spanning both columns, placed before each new group of
                // rows.
                table5.Append(GridRow("", 2, 9298, (int)cell01Width));
                table5.Append(new TableRow(TblCell(WordStrings.LegalStatus, cell02Width, true, false), TblCell(dsRead.LegalStatus, cell2Width, false, false)));
                // "-" is treated as "no opposition date", so the row is skipped.
                if (dsRead.OppositionDate != "-")
                {
                    table5.Append(new TableRow(TblCell(WordStrings.OppositionDate, cell02Width, true, false), TblCell(dsRead.OppositionDate, cell2Width, false, false)));
                }
            }
            if (Options.Word.ExportApplicants)
            {
                // Only the first row of the group shows a label. After the first entry both labels
                // are cleared, so later rows have an empty label cell. Example: three applicants
                // give "ApplicantPlural" on row 1 and blank labels on rows 2 and 3. One applicant
                // gets the singular label.
                string strPlural = WordStrings.ApplicantPlural;
                string strSingular = WordStrings.Applicant;
                table5.Append(GridRow("", 2, 9298, (int)cell01Width));
                foreach (string x in strApplArray)
                {
                    if (strApplArray.Count() > 1)
                    {
                        table5.Append(new TableRow(TblCell(strPlural, cell02Width, true, false), TblCell(x, cell2Width, false, false)));
                    }
                    else
                    {
                        table5.Append(new TableRow(TblCell(strSingular, cell02Width, true, false), TblCell(x, cell2Width, false, false)));
                    }
                    strSingular = "";
                    strPlural = "";
                }
                // An empty array produces no rows from the loop, so a single placeholder row with
                // the singular label and "-" is added instead.
                if (strApplArray.Count() == 0)
                {
                    table5.Append(new TableRow(TblCell(WordStrings.Applicant, cell02Width, true, false), TblCell("-", cell2Width, false, false)));
                }
            }
            if (Options.Word.ExportInventors)
            {
                // Same first-row labelling scheme as the applicants block above.
                string strPlural = WordStrings.InventorPlural;
                string strSingular = WordStrings.Inventor;
                table5.Append(GridRow("", 2, 9298, (int)cell01Width));
                foreach (string x in strInvArray)
                {
                    if (strInvArray.Count() > 1)
                    {
                        table5.Append(new TableRow(TblCell(strPlural, cell02Width, true, false), TblCell(x, cell2Width, false, false)));
                    }
                    else
                    {
                        table5.Append(new TableRow(TblCell(strSingular, cell02Width, true, false), TblCell(x, cell2Width, false, false)));
                    }
                    strSingular = "";
                    strPlural = "";
                }
                // Placeholder row for an empty inventor list, matching the applicants case.
                if (strInvArray.Count() == 0)
                {
                    table5.Append(new TableRow(TblCell(WordStrings.Inventor, cell02Width, true, false), TblCell("-", cell2Width, false, false)));
                }
            }
            if (Options.Word.ExportIpc || Options.Word.ExportCpc)
            {
                // Separators start empty. The "JobAdded" flags are true until the first code is
                // written and then flip to false, so every later code is preceded by ", ".
                string strSeparator = "";
                string strSeparatorCpc = "";
                bool IPCHyperlinkJobAdded = true;
                bool CPCHyperlinkJobAdded = true;

                Hyperlinks hyperlinks = new Hyperlinks();

                Paragraph pIPC = new Paragraph();
                Paragraph pCPC = new Paragraph();
                Paragraphs p = new Paragraphs();

                VelneZa.DocDataDownload.IPCValue ipc = dsRead.IPC;
                if (ipc != null)
                {
                    // The document's long keys are narrowed to int and resolved in one batch call,
                    // instead of one lookup per key.
                    var idList = new List<int>();
                    foreach (long l in ipc.List.Keys)
                    {
                        int key = (int)l;
                        idList.Add(key);
                    }

                    var dicIpc = IPCSelect.IPCList.GetItemsById(idList.ToArray());

                    foreach (long l in ipc.List.Keys)
                    {
                        int key = (int)l;

                        IPCItem item;
                        // Keys with no matching IPCItem are skipped silently.
                        if (dicIpc.TryGetValue(key, out item))
                        {
                            // A code goes into the IPC paragraph when bit 1 is set on both the
                            // item type and the document entry type. The CPC test below uses item
                            // bit 8 and entry bit 2, so one key can appear in both paragraphs.
                            if (((int)item.Type & 1) == 1 && ((int)ipc.List[key].Type & 1) == 1)
                            {
                                if (IPCHyperlinkJobAdded == false)
                                {
                                    strSeparator = ", ";
                                }
                                else
                                {
                                    IPCHyperlinkJobAdded = false;
                                }

                                // On the first code this appends a run with an empty separator.
                                pIPC.Append(p.RunNormalText(strSeparator));
                                if (Options.Word.ExportLink)
                                {
                                    // A hyperlink is used only when links are exported and the
                                    // item has a non-empty "EN" link. Otherwise the key is written
                                    // as plain text.
                                    if (item.GetLink("EN") != "")
                                    {
                                        pIPC.Append(hyperlinks.GetHyperlink(item.GetKey(false), item.GetLink("EN"), mdp));
                                    }
                                    else
                                    {
                                        pIPC.Append(p.RunNormalText(item.GetKey(false)));
                                    }
                                }
                                else
                                {
                                    pIPC.Append(p.RunNormalText(item.GetKey(false)));
                                }
                            }

                            if (((int)item.Type & 8) == 8 && ((int)ipc.List[key].Type & 2) == 2)
                            {
                                if (CPCHyperlinkJobAdded == false)
                                {
                                    strSeparatorCpc = ", ";
                                }
                                else
                                {
                                    CPCHyperlinkJobAdded = false;
                                }

                                pCPC.Append(p.RunNormalText(strSeparatorCpc));
                                // CPC codes are always written as plain text, never as hyperlinks.
                                pCPC.Append(p.RunNormalText(item.GetKey(false)));
                            }
                        }
                    } 
                } 
              
                // This spacer is appended whenever either option is on, even if both paragraphs
                // end up empty.
                table5.Append(GridRow("", 2, 9298, (int)cell01Width));
                // A row is added only when its option is on and at least one code was written into
                // the paragraph.
                if (Options.Word.ExportIpc && pIPC.InnerText.ToString() != "")
                {
                    table5.Append(new TableRow(TblCell(WordStrings.IPC, cell02Width, true, false), IPCCPCTableCell(pIPC, cell2Width)));
                }
                if (Options.Word.ExportCpc && pCPC.InnerText.ToString() != "")
                {
                    table5.Append(new TableRow(TblCell(WordStrings.CPC, cell02Width, true, false), IPCCPCTableCell(pCPC, cell2Width)));
                }
            }

            return table5;
        }

        /// <summary>
        /// Builds the family table: a header row, a spacer, one row per member and an optional
        /// trailing "more" row. When PDF links are on, id is incremented once per member and the
        /// updated value returns to the caller.
        /// </summary>
        public Table PatentFamily(DataDownload dsRead, MainDocumentPart mdp, PDFLink pdfLink, ref int id)
        {
            Table table4 = new Table();

            long cell01Width = 100;
            long cell02Width = 2200;

            int addMemberCnt = 0;
            // GetFamSorted receives MaxPatFamCnt and fills addMemberCnt. A positive count adds the
            // trailing "more" row below.
            SipPatentMember[] mb = dsRead.GetFamSorted(Options.Word.MaxPatFamCnt, ref addMemberCnt);

            if (Options.Word.PDFLink)
            {
                if (mb.Length > 0)
                {
                    // Header widths are 2900, 2000, 2000, 1600 and 1000, summing to the 9500 used
                    // by the spacer below. Without links the widths are 2900 + 3 × 2200 = 9500.
                    table4.Append(new TableRow(
                        TblCell(WordStrings.PubNo, cell02Width + 700, true, false),
                        TblCell(WordStrings.PubDate, cell02Width - 200, true, false),
                        TblCell(WordStrings.FilingDate, cell02Width - 200, true, false),
                        TblCell(WordStrings.LegalStatusFamily, cell02Width - 600, true, false),
                        TblCell(WordStrings.PDFLink, cell02Width - 1200, true, false)
                        )
                        );
                    // The spacer spans all five columns and is 100 dxa high, since cell01Width is
                    // passed as the height.
                    table4.Append(GridRow("", 5, 9500, (int)cell01Width));

                }
                foreach (SipPatentMember x in mb)
                {
                    table4.Append(new TableRow(
                        TblCell(x.FullName, cell02Width + 700, false, false),
                        TblCell(x.Published.ToShortDateString(), cell02Width - 200, false, false),
                        TblCell(x.Filed.ToShortDateString(), cell02Width - 200, false, false),
                        TblCell(x.LegalStatus.ToString(), cell02Width - 600, false, false),
                        TblCellLink("", cell02Width - 1200, mdp, pdfLink, id, x.CC, x.DocNo, x.KD)
                        ));
                    // The id is advanced after each link cell, so the next member's link image
                    // receives the next value.
                    id++;
                }
            }
            else
            {
                // Without links there is no header when the family is empty. With no members and
                // addMemberCnt at 0, the table has no rows.
                if (mb.Length > 0)
                {
                    table4.Append(new TableRow(
                        TblCell(WordStrings.PubNo, cell02Width + 700, true, false),
                        TblCell(WordStrings.PubDate, cell02Width, true, false),
                        TblCell(WordStrings.FilingDate, cell02Width, true, false),
                        TblCell(WordStrings.LegalStatusFamily, cell02Width, true, false)
                        )
                        );
                    table4.Append(GridRow("", 4, 9500, (int)cell01Width));
                }

                foreach (SipPatentMember x in mb)
                {
                    table4.Append(new TableRow(
                        TblCell(x.FullName, cell02Width + 700, false, false),
                        TblCell(x.Published.ToShortDateString(), cell02Width, false, false),
                        TblCell(x.Filed.ToShortDateString(), cell02Width, false, false),
                        TblCell(x.LegalStatus.ToString(), cell02Width, false, false)
                        ));
                }
            }
            // Covers members beyond the ones listed, with the count shown in the WordStrings.More
            // text.
            if (addMemberCnt > 0)
            {
                if (Options.Word.ExportLink)
                {
                    Hyperlinks hyperlinks = new Hyperlinks();
                    Paragraph p = new Paragraph();
                    p.Append(hyperlinks.GetHyperlink(WordStrings.More(addMemberCnt), dsRead.GetDocumentLink(), mdp));
                    // This row holds a single 2200-wide cell with no grid span.
                    table4.Append(new TableRow(IPCCPCTableCell(p, cell02Width)));
                }
                else
                {
                    table4.Append(new TableRow(TblCell(WordStrings.More(addMemberCnt), cell02Width, false, false)));
                }
            }

            return table4;
        }

        /// <summary>
        /// Builds one comment block: an optional top spacer, a four-cell header (document number,
        /// date, author, info), a spacer and the comment text in a row spanning five columns.
        /// </summary>
        public Table Comments(DataDownload dsRead, VelneZa.DocumentComment comment, bool isSpaceNeeded)
        {
            Table tableComments = new Table();

            // 9215 / 4 uses integer division and gives 2303. The header cells are therefore 2303,
            // 1303, 2803 and 2803 wide.
            long FullTableWidth = 8500 + 715;

            long lTableCellWidth = FullTableWidth / 4;
            Int32Value iHeaderHeight1 = 150;
            Int32Value iHeaderHeight2 = 80;

            // The top spacer is 150 dxa high. The caller uses isSpaceNeeded to separate
            // consecutive comment blocks.
            if (isSpaceNeeded)
            {
                tableComments.Append(GridRow("", 4, (int)FullTableWidth, (int)iHeaderHeight1));
            }
            tableComments.Append(new TableRow(TblCell(comment.CC + " " + comment.DocNo + " " + comment.KD, lTableCellWidth),
                TblCell(comment.CrDate.ToShortDateString(), lTableCellWidth - 1000), TblCell(comment.CrUsr.PreName + " " + comment.CrUsr.SurName, lTableCellWidth + 500),
                TblCell(dsRead.GetCommentInfo(comment), lTableCellWidth + 500))
                );

            tableComments.Append(GridRow("", 4, (int)FullTableWidth, (int)iHeaderHeight2));

            // Each branch is taken only when the LastDocCmt option is on and the comment text
            // equals the matching DataDownload string. The else branch writes the comment's own
            // text.
            if (Options.Word.LastDocCmt && comment.Comment == dsRead.LastDocCmtComment)
            {
                tableComments.Append(GridRow(dsRead.LastDocCmtComment, 5, (int)FullTableWidth, 0));
            }
            else if (Options.Word.LastDocCmt && comment.Comment == dsRead.lastFamCmtComment)
            {
                tableComments.Append(GridRow(dsRead.lastFamCmtComment, 5, (int)FullTableWidth, 0));
            }
            else if (Options.Word.LastDocCmt && comment.Comment == dsRead.highValCmtComment)
            {
                tableComments.Append(GridRow(dsRead.highValCmtComment, 5, (int)FullTableWidth, 0));
            }

            else
            {
                // A height of 0 makes GridRow add no row properties, so the row grows with the
                // comment text.
                tableComments.Append(GridRow(comment.Comment, 5, (int)FullTableWidth, 0));
            }

            return tableComments;
        }

        #endregion

        #region table row/cell

        /// <summary>
        /// Returns a row with a single cell spanning cellsQuantity grid columns at width
        /// cellsWidth. Text may be empty for spacer rows.
        /// </summary>
        TableRow GridRow(string txt, int cellsQuantity, long cellsWidth, int rowHeight)
        {
            Paragraphs p = new Paragraphs();
            TableRow tr1 = new TableRow();
            TableCell cell = new TableCell();
            TableCellProperties CellProps11 = new TableCellProperties();
            TableCellWidth TblWidth11 = new TableCellWidth() { Width = cellsWidth.ToString(), Type = TableWidthUnitValues.Dxa };
            GridSpan GridSpan11 = new GridSpan() { Val = cellsQuantity };
            CellProps11.Append(TblWidth11);
            CellProps11.Append(GridSpan11);
            cell.Append(CellProps11);
            cell.Append(p.ParaNormalText(txt, false, false));

            // A height is set only when it is non-zero, and it is a minimum ("at least"), so
            // longer text can still grow the row.
            if (rowHeight != 0)
            {
                tr1.Append(RowPropsHeight(rowHeight));
            }
            tr1.Append(cell);

            return tr1;
        }

        /// <summary>
        /// Wraps an already built paragraph rather than text, so hyperlink runs built by the caller
        /// are kept as they are.
        /// </summary>
        TableCell IPCCPCTableCell(Paragraph para, long cellWidth)
        {
            TableCell cell2 = new TableCell();

            ParagraphProperties ParaProps_HeadRowAll = new ParagraphProperties();
            SpacingBetweenLines Spacing_Line_HeadRowAll = new SpacingBetweenLines() { After = "0", Line = "276", LineRule = LineSpacingRuleValues.Auto };
            ParaProps_HeadRowAll.Append(Spacing_Line_HeadRowAll);
            cell2.Append(ParaProps_HeadRowAll);

            // isalign is passed as false, so this cell gets the same properties as a plain cell.
            cell2.Append(CellPropsWidth(cellWidth, false), para);

            return cell2;
        }

        /// <summary>
        /// Builds a cell holding the PDF link image. The result of
        /// SimpleInterface.PDFDownload_HttpRequest for country, number and kind is passed, as file,
        /// to pdfLink.CreateMyPng along with the image name "documentpdf.png" and the caller's id.
        /// </summary>
        TableCell TblCellLink(string txt, long cellWidth, MainDocumentPart mdp, PDFLink pdfLink, int id, string cc, string docNo, string kd)
        {
            TableCell cell2 = new TableCell();

            ParagraphProperties ParaProps_HeadRowAll = new ParagraphProperties();
            SpacingBetweenLines Spacing_Line_HeadRowAll = new SpacingBetweenLines() { After = "0", Line = "276", LineRule = LineSpacingRuleValues.Auto };
            ParaProps_HeadRowAll.Append(Spacing_Line_HeadRowAll);
            cell2.Append(ParaProps_HeadRowAll);
            string file = SimpleInterface.PDFDownload_HttpRequest(cc, docNo, kd);
            cell2.Append(CellPropsWidth(cellWidth), pdfLink.CreateMyPng(txt, mdp, id, "documentpdf.png", file));

            return cell2;
        }

        /// <summary>
        /// Builds a one-paragraph text cell. header is forwarded to ParaNormalText as its second
        /// argument.
        /// </summary>
        TableCell TblCell(string txt, long cellWidth, bool header = false, bool isAlign = false)
        {
            Paragraphs p = new Paragraphs();
            TableCell cell2 = new TableCell();

            ParagraphProperties ParaProps_HeadRowAll = new ParagraphProperties();
            // Zero spacing after the paragraph, with auto line spacing of 276, keeps rows compact.
            // TblCell, TblCellLink and IPCCPCTableCell all use these same values.
            SpacingBetweenLines Spacing_Line_HeadRowAll = new SpacingBetweenLines() { After = "0", Line = "276", LineRule = LineSpacingRuleValues.Auto };
            ParaProps_HeadRowAll.Append(Spacing_Line_HeadRowAll);
            cell2.Append(ParaProps_HeadRowAll);

            cell2.Append(CellPropsWidth(cellWidth, isAlign), p.ParaNormalText(txt, header, false));

            return cell2;
        }

        #endregion

        #region table properties

        /// <summary>
        /// Every content cell gets a fixed dxa width, NoWrap and vertically centred content.
        /// </summary>
        TableCellProperties CellPropsWidth(long width, bool isalign = false)
        {
            TableCellProperties CellProps1 = new TableCellProperties();
            TableCellWidth TblWidth1 = new TableCellWidth() { Width = width.ToString(), Type = TableWidthUnitValues.Dxa };
            var newLine1 = new NoWrap();
            TableCellVerticalAlignment TblAlign = new TableCellVerticalAlignment() { Val = TableVerticalAlignmentValues.Center };
            CellProps1.Append(TblWidth1);
            CellProps1.Append(newLine1);
            CellProps1.Append(TblAlign);
            return CellProps1;
        }


        TableRowProperties RowPropsHeight(long height)
        {
            TableRowProperties RowProperties1 = new TableRowProperties();
            // The height is cast to uint, and the row is at least this tall.
            TableRowHeight rh1 = new TableRowHeight() { Val = (uint)height, HeightType = HeightRuleValues.AtLeast };
            RowProperties1.Append(rh1);
            return RowProperties1;
        }

        /// <summary>
        /// Makes the table float, 141 dxa from surrounding text on the left and right, anchored
        /// vertically to the text at Y = 1, and never overlapping other floating tables.
        /// </summary>
        TableProperties TableProps()
        {
            TableProperties tblProperties1 = new TableProperties();

            TablePositionProperties tblpPr1 = new TablePositionProperties() { LeftFromText = 141, RightFromText = 141, VerticalAnchor = VerticalAnchorValues.Text, TablePositionY = 1 };
            TableOverlap tblOverlap1 = new TableOverlap() { Val = TableOverlapValues.Never };


            tblProperties1.Append(tblpPr1);
            tblProperties1.Append(tblOverlap1);

            return tblProperties1;
        }

        #endregion
    }
}
