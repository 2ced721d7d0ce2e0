/*
 * Lists three result states: not started, successful and errored.
 */
using System.Xml.Serialization;


namespace ApiServices
{
    public enum TransmissionResultState
    {
        NOT_STARTED, SUCCESSFUL, ERRORED
    }
}
