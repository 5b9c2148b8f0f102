namespace Elnerex.IO.Hash
{
    /// <summary>
    /// How a hash provider treats an input stream.
    /// </summary>
    public enum StreamTreatment
    {
        Leave = 0,
        Unwrap = 1
    }
}
