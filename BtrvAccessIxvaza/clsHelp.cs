/*
 * Converts doubles to and from strings using a period as decimal separator, whatever the current
 * culture.
 */
using System;
using System.Globalization;

namespace BtrvAccessIxvaza
{
    class clsHelp
    {
        /// <summary>
        /// For example, 1234.5 becomes "1234.5".
        /// </summary>
        public static string GetDoubleString(double value)
        {
            CultureInfo provider = new CultureInfo("en-us");
            return value.ToString(provider);
        }

        /// <summary>
        /// "3,5" parses as 3.5, but "1.234,5" turns into "1.234.5", fails, and returns
        /// defaultValue.
        /// </summary>
        public static double GetDouble(string value, double defaultValue)
        {
            //Try parsing in the invariant culture
            value = value.Replace(",", ".");
            double result;
            if (double.TryParse(value, NumberStyles.Float, CultureInfo.InvariantCulture, out result))
            {
                return result;
            }

            //it still can't parse, default value
            return defaultValue;
        }
    }
}
