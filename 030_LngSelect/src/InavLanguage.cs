namespace LngSelect
{
    /// <summary>
    /// LanguageChoice enum ( see also available Languages)
    /// </summary>
    public enum InavLanguage
    {
        /// <summary>
        /// Explicit values start at 1, so zero is not a valid language.
        /// </summary>
        EN = 1,

        DE = 2
    }
}
