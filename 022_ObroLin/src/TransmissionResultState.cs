namespace ObroLin
{
    /// <summary>
    /// Outcome of one S3 transfer or delete. The parts name the same three outcomes in several
    /// ways, so each name is an alias of one value; Cancel is the only outcome of its own.
    /// </summary>
    public enum TransmissionResultState
    {
        /// <summary>NOT_STARTED is first, so it is the default value, 0.</summary>
        NOT_STARTED = 0,
        Pending = NOT_STARTED,
        Unknown = NOT_STARTED,

        SUCCESSFUL = 1,
        DoneSuccessful = SUCCESSFUL,
        Success = SUCCESSFUL,
        Complete = SUCCESSFUL,
        RESULT_SUCCESS = SUCCESSFUL,

        ERRORED = 2,
        FAILED = ERRORED,
        Failed = ERRORED,
        Fail = ERRORED,
        Exception = ERRORED,
        RESULT_FAILURE = ERRORED,

        Cancel = 3
    }
}
