using System;
using System.Data;

namespace PrileRa.Extensions
{
    /// <summary>
    /// Classes that extend DataReader to return System objects.
    /// </summary>
    public static class DataReaderExtensions
    {
        /// <summary>
        /// return Value or default(T)
        /// </summary>
        /// <param name="dr"></param>
        /// <param name="name"></param>
        /// <returns></returns>
        public static T Get_Value<T>(this IDataReader dr, string name)
        {
            // Returned when the column is DBNull, missing, or of another type, since the error is
            // caught and only logged.
            T value = default(T); //default
            try
            {
                object objVal = dr[name];
                if (!objVal.Equals(DBNull.Value))
                {
                    // Plain unboxing cast: the column's type must match T exactly, e.g. an int
                    // column read as long fails and yields default.
                    value = (T)objVal;
                }
            }
            catch (Exception e) { logWrite.Add(EnumlogWriteType.error, e.Message); }

            return value;
        }

        public static DateTime? TryGetDateTime(this IDataReader reader, int ordinal)
        {
            // Maps DBNull to null instead of letting GetDateTime throw.
            return reader.IsDBNull(ordinal) ? (DateTime?)null : reader.GetDateTime(ordinal);
        }
    }
}
