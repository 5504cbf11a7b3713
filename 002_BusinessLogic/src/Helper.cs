/*
 * Converts between the text formats that are exchanged with the server and .NET values: timestamps
 * carrying a whole-hour offset suffix, and booleans written as "1" or "0". Both date methods read
 * the offset from the local clock's current offset at the moment of the call.
 */
using System;
using VelneZa;
using VelneZa.MessageCompClient;

namespace BusinessLogic
{
    public abstract class Helper
    {
        /// <summary>
        /// Input shorter than 19 characters, or null, yields default(DateTime). Otherwise the
        /// fixed-position fields are read and everything after index 19 is parsed as an hour
        /// offset. For example, suffix "+2" on a machine at offset +1 gives 1 - 2 = -1, so one hour
        /// is subtracted.
        /// </summary>
        public static DateTime ParseDateTime(string s)
        {
            if (s == null || s.Length < 19)
                return new DateTime();

            var Year = Int32.Parse(s.Substring(0, 4));
            var Month = Int32.Parse(s.Substring(5, 2));
            var Day = Int32.Parse(s.Substring(8, 2));
            var Hour = Int32.Parse(s.Substring(11, 2));
            var Minute = Int32.Parse(s.Substring(14, 2));
            var Second = Int32.Parse(s.Substring(17, 2));
            var OffsetToServer = System.DateTimeOffset.Now.Offset.Hours - Int32.Parse(s.Substring(19));
            DateTime dateTime = DateTime.SpecifyKind(new DateTime(Year, Month, Day, Hour, Minute, Second), DateTimeKind.Unspecified);
            return dateTime.AddHours(OffsetToServer);
        }

        /// <summary>
        /// Writes the sortable "s" format followed by the local whole-hour offset, e.g. "+1" or
        /// "-5". A negative number already carries its own sign, so "+" is added only for zero or
        /// positive offsets.
        /// </summary>
        public static string DateTimeToStr(DateTime d)
        {
            int Offset = System.DateTimeOffset.Now.Offset.Hours;
            if (Offset < 0)
                return d.ToString("s") + Offset;
            return d.ToString("s") + "+" + Offset;
        }

        public static Boolean ParseBool(string s)
        {
            if (s == "1")
                return true;
            if (s == "0")
                return false;
            throw new FormatException("Wrong boolean format: " + s);
        }
    }
}
