/*
 * Turns a single LD line string into an ILDElement instance.
 */
namespace BridaVia.TaxDev.Files.LD
{
    public interface ILDElementFactory
    {
        ILDElement GetLDElement(string ldLine);
    }
}
