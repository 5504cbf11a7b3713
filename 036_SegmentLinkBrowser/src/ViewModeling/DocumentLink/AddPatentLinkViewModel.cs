using System;
using WPFCommon;
using SegmentLinkBrowser;
using Microsoft.VisualBasic;
using Common.Diagnostics;
using System.Windows.Forms.Integration;
using Common.Dialogs;

namespace SegmentLinkBrowser.ViewModeling.DocumentLink
{
    public class AddPatentLinkViewModel : ModelBase
    {
        private int _usrid;
        private int _docid;

        public RelayCommand CmdOk { get; set; }
        public RelayCommand CmdCancel { get; set; }

        public string ChkFamily
        {
            get { return GetValue("ChkFamily") as string; }
            set { SetValue("ChkFamily", value); }
        }

        public string TxtDescription
        {
            get { return GetValue("TxtDescription") as string; }
            set { SetValue("TxtDescription", value); }
        }

        public string TxtPatentNr
        {
            get { return GetValue("TxtPatentNr") as string; }
            set { SetValue("TxtPatentNr", value); }
        }

        public Action CloseAction { get; set; }

        public AddPatentLinkViewModel(int usrid, int docid)
        {
            _usrid = usrid;
            _docid = docid;
        }

        public void Ok(Object obj)
        {            
            try
            {
                PatentLink pat = new PatentLink();
                string link = null;
                // The number is upper-cased before its spacing is normalised. ChkFamily must read
                // "True" or "False" in any case; null or any other text makes Boolean.Parse throw,
                // and the catch below shows the error.
                link = pat.GetPatentLink(TxtPatentNr.ToUpper(), Boolean.Parse(ChkFamily));

                DocumentLinkFunctions.AddLink(_docid, DocumentLinkFunctions.GetPatentName(link, true), link, TxtDescription);
            }
            catch (Exception ex)
            {
                ErrorReporting.ReportError(ex);
                Interaction.MsgBox(ex.Message, MsgBoxStyle.Critical);
            }
        }

        public void Cancel(object obj)
        {
            CloseAction();
        }
    }
}
