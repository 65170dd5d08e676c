namespace PrileRa
{
    /// <summary>
    /// Log entry kinds; each writes to logs/[prefix-]name.log.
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
