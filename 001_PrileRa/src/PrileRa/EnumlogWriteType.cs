namespace PrileRa
{
    /// <summary>
    /// Log entry kinds; each writes to logs/[prefix-]name.log. The VB program logs errors as 0.
    /// </summary>
    public enum EnumlogWriteType
    {
        error = 0,
        operative,
        time,
        debug,
        noNotify
    }
}
