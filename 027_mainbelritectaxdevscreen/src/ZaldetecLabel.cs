/*
 * Immutable pair of captions, decoded from one label in a screen image by ScreenRecord.
 */
namespace main.belritec.taxdev.screen
{
    public class ZaldetecLabel
    {
        public string EnglishCaption {get; private set;}
        public string SpanishCaption {get; private set;}

        public ZaldetecLabel(string englishCaption, string spanishCaption)
        {
            this.EnglishCaption = englishCaption;
            this.SpanishCaption = spanishCaption;
        }
    }
}
