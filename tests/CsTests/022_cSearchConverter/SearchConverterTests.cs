/*
 * Two groups of checks on cSearchConverter. Itf reads a stored search from tables written into a
 * fresh database file and turns it into a Search.Object. Parse builds search XML from query text:
 * CreateXmlEty starts the cnd element, and each CreateSrchXml call adds one col element to it. The
 * constructor loads Lng.db first, so the rejection tests can compare exception messages with texts
 * looked up by id.
 */
using System;
using System.IO;
using cSearchConverter;
using cSearchConverter.Common;
using LngSelect;
using Xunit;
using static Common.Data.Database;
using Search = IxsaLix.Types.Search;

namespace CsTests.cSearchConverterTests
{
    /// <summary>
    /// Old stored searches converted into search objects of the current format, and free-text
    /// queries parsed into search XML.
    /// </summary>
    public class SearchConverterTests
    {
        public SearchConverterTests()
        {
            // The file is looked for in bin, two directories above the test binaries; GetLng in
            // MalformedQueryIsRejected reads from what is loaded here.
            LocalisationDb.Load(Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "bin", "Lng.db")));
        }

        private static string CreateOldSearchDb(params string[] sql)
        {
            // Guid format N gives 32 hex digits without hyphens, so each call gets its own file
            // and repeated runs do not share tables.
            string path = Path.Combine(Path.GetTempPath(), "srch022_" + Guid.NewGuid().ToString("N") + ".db");
            var db = new Connector { UseOpenedConnections = false };
            Assert.True(db.CreateDb(path));
            foreach (string s in sql)
            {
                // The failing statement is the assertion's message, so a mistake in the table
                // setup names itself.
                Assert.True(db.Execute(s), s);
            }
            db.Close();
            return path;
        }

        [Fact]
        public void OldSearchBecomesOneFieldPerCondition()
        {
            // Search 5 has one row in each condition table. The SrchFld8 row with idx 6 belongs to
            // another search and must not be taken, which the field count of 3 checks.
            string path = CreateOldSearchDb(
                "create table SrchIdx (idx integer, Name text, crTme datetime, typ integer)",
                "create table SrchFld3 (idx integer, op text)",
                "create table SrchFld3_1 (idx integer, invidx integer, invtxt text)",
                "create table SrchFld6 (idx integer, op text, txt text)",
                "create table SrchFld8 (idx integer, op text, OptLcl integer, txt text)",
                "insert into SrchIdx values (5, 'Pumps', '2009-03-01', 1)",
                "insert into SrchFld3 values (5, '')",
                "insert into SrchFld3_1 values (5, 11, 'Smith#J')",
                "insert into SrchFld3_1 values (5, 12, 'Meyer')",
                "insert into SrchFld6 values (5, 'or', 'DE;US;XX')",
                "insert into SrchFld8 values (5, 'not', 1, 'pump valve')",
                "insert into SrchFld8 values (6, 'and', 0, 'other search')");
            try
            {
                var conv = new Itf();
                conv.Init(path);
                Search.Object sObj = conv.ConvertSearch(5);

                // The converted search takes the stored index negated: idx 5 gives id -5.
                Assert.Equal(-5, sObj.id);
                Assert.Equal("Pumps", sObj.name);
                Assert.Equal(Search.Format.Version30, sObj.version);
                // Fields are read with keys 1 to 3, in the order SrchFld3, SrchFld6, SrchFld8;
                // each brk's pos attribute carries the same number.
                Assert.Equal(3, sObj.fields.Count);
                var inv = (Search.Field)sObj.fields[1];
                var cc = (Search.Field)sObj.fields[2];
                var cmt = (Search.Field)sObj.fields[3];
                Assert.Equal("", inv.op);
                Assert.Equal("or", cc.op);
                Assert.Equal("not", cmt.op);
                // Ids 11 and 12 are joined into invlst. In invnamelst each entry is id, '#', name
                // and '##', and the '#' inside 'Smith#J' is not written as it stands.
                Assert.Equal("<brk val=\"inv\" idx=\"1\" pos=\"1\" cmp=\"0\"><col val=\"invlst\" idx=\"2\" pos=\"0\" cmp=\"8\" invlst=\"11,12\" invnamelst=\"11#Smith&amp;$35;J##12#Meyer##\" /></brk>", inv.xmlCond);
                // The three codes of 'DE;US;XX' give only two numbers in cclst.
                Assert.Equal("<brk val=\"cc\" idx=\"1\" pos=\"2\" cmp=\"0\"><col val=\"cc\" idx=\"2\" pos=\"0\" cmp=\"8\" cclst=\" 6, 14\" /></brk>", cc.xmlCond);
                // 'pump valve' is split into two val elements with an 'and' op put between them;
                // the field's own op 'not' stays on the Field and is not in the XML.
                Assert.Equal("<brk val=\"cmt\" idx=\"1\" pos=\"3\" cmp=\"0\"><col val=\"cmt\" idx=\"2\" pos=\"0\" cmp=\"0\"><val val=\"pump\" idx=\"3\" pos=\"6\" cmp=\"7\" /><op val=\"and\" idx=\"4\" pos=\"12\" cmp=\"0\" /><val val=\"valve\" idx=\"5\" pos=\"12\" cmp=\"7\" /></col></brk>", cmt.xmlCond);
            }
            finally
            {
                File.Delete(path);
            }
        }

        [Fact]
        public void QueryIsParsedIntoSearchXml()
        {
            var prs = new Parse();
            prs.CreateXmlEty("Cnd");
            // Words are lower-cased ('Pump', 'OR'), the quoted phrase stays one val, and the
            // bracket becomes a brk with an empty val; idx counts every element from 1 in document
            // order.
            prs.CreateSrchXml("(Pump OR valve) and not \"steam engine\"", "text", Parse.SearchType.srchBool);

            Assert.True(prs.usingNot);
            Assert.Equal("<search><cnd><col val=\"text\" idx=\"1\" pos=\"0\" cmp=\"0\"><brk val=\"\" idx=\"2\" pos=\"2\" cmp=\"0\"><val val=\"pump\" idx=\"3\" pos=\"7\" cmp=\"7\" /><op val=\"or\" idx=\"4\" pos=\"10\" cmp=\"0\" /><val val=\"valve\" idx=\"5\" pos=\"15\" cmp=\"7\" /></brk><op val=\"and\" idx=\"6\" pos=\"21\" cmp=\"0\" /><op val=\"not\" idx=\"7\" pos=\"25\" cmp=\"0\" /><val val=\"steam engine\" idx=\"8\" pos=\"39\" cmp=\"7\" /></col></cnd></search>", prs.GetSource());
        }

        [Fact]
        public void NearWithCommaAndInnerBracketIsClosed()
        {
            var prs = new Parse();
            prs.CreateXmlEty("Cnd");
            // The function name becomes an fct element, the outer bracket a brk inside it, and the
            // comma an op whose val is ','.
            prs.CreateSrchXml("near((pump or valve), engine)", "text", Parse.SearchType.srchBool);
            // A second call adds a second col to the same cnd, and idx goes on from 9 to 10
            // instead of starting again at 1.
            prs.CreateSrchXml("steam", "title", Parse.SearchType.srchBool);
            Assert.Equal("<search><cnd><col val=\"text\" idx=\"1\" pos=\"0\" cmp=\"0\"><fct val=\"near\" idx=\"2\" pos=\"5\" cmp=\"0\"><brk val=\"\" idx=\"3\" pos=\"6\" cmp=\"0\"><brk val=\"\" idx=\"4\" pos=\"7\" cmp=\"0\"><val val=\"pump\" idx=\"5\" pos=\"12\" cmp=\"7\" /><op val=\"or\" idx=\"6\" pos=\"15\" cmp=\"0\" /><val val=\"valve\" idx=\"7\" pos=\"20\" cmp=\"7\" /></brk><op val=\",\" idx=\"8\" pos=\"22\" cmp=\"0\" /><val val=\"engine\" idx=\"9\" pos=\"29\" cmp=\"7\" /></brk></fct></col><col val=\"title\" idx=\"10\" pos=\"0\" cmp=\"0\"><val val=\"steam\" idx=\"11\" pos=\"7\" cmp=\"7\" /></col></cnd></search>", prs.GetSource());
        }

        [Fact]
        public void WordAfterABracketIsNotJoinedToTheBracketsLastWord()
        {
            var prs = new Parse();
            prs.CreateXmlEty("Cnd");
            // 'engine' follows the brk as its own val with no op put in between; it is not merged
            // into 'valve' inside the bracket.
            prs.CreateSrchXml("(pump or valve) engine or steam", "text", Parse.SearchType.srchBool);
            Assert.Equal("<search><cnd><col val=\"text\" idx=\"1\" pos=\"0\" cmp=\"0\"><brk val=\"\" idx=\"2\" pos=\"2\" cmp=\"0\"><val val=\"pump\" idx=\"3\" pos=\"7\" cmp=\"7\" /><op val=\"or\" idx=\"4\" pos=\"10\" cmp=\"0\" /><val val=\"valve\" idx=\"5\" pos=\"15\" cmp=\"7\" /></brk><val val=\"engine\" idx=\"6\" pos=\"24\" cmp=\"7\" /><op val=\"or\" idx=\"7\" pos=\"27\" cmp=\"0\" /><val val=\"steam\" idx=\"8\" pos=\"33\" cmp=\"7\" /></col></cnd></search>", prs.GetSource());
        }

        [Theory]
        [InlineData("pump and", 1798L)]
        [InlineData("\"pump valve", 1799L)]
        [InlineData("or pump", 1800L)]
        [InlineData("pump (", 383L)]
        public void MalformedQueryIsRejected(string query, long lngId)
        {
            var prs = new Parse();
            prs.CreateXmlEty("Cnd");
            var ex = Assert.Throws<Exception>(() => prs.CreateSrchXml(query, "text", Parse.SearchType.srchBool));
            Assert.StartsWith(LocalisationDb.GetLng(lngId), ex.Message);
        }

        [Fact]
        public void StopWordIsRejectedUnlessIgnored()
        {
            var prs = new Parse();
            prs.CreateXmlEty("Cnd");
            // 'der' counts as a stop word, so the plain call throws.
            Assert.Throws<Exception>(() => prs.CreateSrchXml("pump der", "text", Parse.SearchType.srchBool));
            // The last argument true lets the same query through; any exception here fails the
            // test.
            prs.CreateSrchXml("pump der", "text", Parse.SearchType.srchBool, cSearchConverter.xmlSearch.compareType.xsDefault, true);
        }
    }
}
