/*
 * Pairs signable form metadata from SignableFormsCommon with its upload date, held as a string.
 */
namespace MVCWEBAPI.Models
{
    public class SignableFormMetaAPI
    {
        public SignableFormsCommon.Models.SignableFormMetadata signableFormMetadata { get; set; }

        public string uploadDate { get; set; }

        

    }
}
