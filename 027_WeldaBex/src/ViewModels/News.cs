/*
 * A news entry whose text is a freely settable Info string.
 */
namespace WeldaBex.ViewModels
{
    public class News: NewsBase
    {
        public string Info { get; set; }
    }
}
