/*
 * Contract for an element of LD text: a read-only type identifier, settable X, Y, Row and Column
 * positions, and string renderings of its parts and of the whole element.
 */
namespace BridaVia.TaxDev.Files.LD
{
    public interface ILDElement
    {
        string TypeIdentifier
        {
            get;
        }

        float X
        {
            get;
            set;
        }

        float Y
        {
            get;
            set;
        }

        double Row
        {
            get;
            set;
        }

        double Column
        {
            get;
            set;
        }

        string GetRowColumnElement();

        string GetThirdElement();

        string GetFourthElement();

        string ToLDString();
    }
}
