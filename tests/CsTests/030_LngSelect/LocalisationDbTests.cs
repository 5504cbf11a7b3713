/*
 * Checks that LocalisationDb gives texts in the language set in InavUserIni, and that the
 * generated resource strings and localised controls read through it. Each test sets a language and
 * reloads Lng.db. Dispose puts back the language read at construction, so later tests start from
 * the user's setting.
 */
using System;
using System.IO;
using LngSelect;
using Xunit;

namespace CsTests.LngSelectTests
{
    /// <summary>
    /// Texts from the Lng.db that the build puts beside the program, in the language of the
    /// user's settings.
    /// </summary>
    public class LocalisationDbTests : IDisposable
    {
        private static readonly string DbPath = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "bin", "Lng.db"));
        /// <summary>
        /// Read when the instance is built, and xUnit builds one per test, then restored in
        /// Dispose.
        /// </summary>
        private readonly string m_language = INavOptions.InavUserIni.Instance.Language;

        public void Dispose()
        {
            INavOptions.InavUserIni.Instance.Language = m_language;
        }

        private static void UseLanguage(string lng)
        {
            INavOptions.InavUserIni.Instance.Language = lng;
            // The language is set before Reload, so the reload reads the texts for it.
            LocalisationDb.Reload(DbPath);
        }

        [Fact]
        public void TextsFollowTheActiveLanguage()
        {
            UseLanguage("EN");
            Assert.Equal("Patent number", LocalisationDb.GetLng(2424));
            Assert.Equal("Patent number", LngSelect.My.Resources.strings.patentNumber);

            UseLanguage("DE");
            Assert.Equal("DE", LocalisationDb.SelectedLng);
            Assert.Equal("Patentnummer", LocalisationDb.GetLng(2424));
            Assert.Equal("Patentnummer", LngSelect.My.Resources.strings.patentNumber);
        }

        [Fact]
        public void MissingIdOrZeroGivesEmptyText()
        {
            UseLanguage("EN");
            Assert.Equal("", LocalisationDb.GetLng(999999));
            Assert.Equal("", LocalisationDb.GetLng(0));
        }

        [Fact]
        public void LocalisedControlTakesItsTextFromItsIdAndKeepsIt()
        {
            UseLanguage("EN");
            var label = new LngSelect.LocalisedControls.Label { LngId = 2424 };
            // Text set by hand is replaced by the text of LngId 2424.
            label.Text = "other";
            Assert.Equal("Patent number", label.Text);

            UseLanguage("DE");
            Assert.Equal("Patentnummer", new LngSelect.LocalisedControls.Button { LngId = 2424 }.Text);
        }
    }
}
