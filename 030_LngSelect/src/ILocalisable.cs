namespace LngSelect
{
    /// <summary>
    /// Interface for language selection (currently used by LocalisedControls)
    /// </summary>
    public interface ILocalisable
    {
        /// <summary>
        /// Numeric text id in the translation store; zero means no id is set.
        /// </summary>
        long LngId { get; set; }
    }
}
