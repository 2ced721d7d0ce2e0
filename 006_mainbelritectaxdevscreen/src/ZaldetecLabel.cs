/*
 * Holds one screen label's English and Spanish caption text, set at construction and read-only
 * after that.
 */
namespace main.belritec.taxdev.screen
{
    public class ZaldetecLabel
    {
        public string EnglishCaption { get; private set; }
        public string SpanishCaption { get; private set; }

        public ZaldetecLabel (string englishCaption, string spanishCaption)
        {
            EnglishCaption = englishCaption;
            SpanishCaption = spanishCaption;
        }
    }
}
