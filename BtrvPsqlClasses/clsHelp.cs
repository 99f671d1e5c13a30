/*
 * Converts doubles to and from text with a '.' decimal separator whatever the machine's culture,
 * for the record classes' numeric fields.
 */
using System;

namespace BtrvPsqlClasses
{
    class clsHelp
    {
        static public string GetDoubleString(double value)
        {
            System.Globalization.CultureInfo ci = new System.Globalization.CultureInfo("en-us");
            return value.ToString(ci);
        }

        static public double GetDouble(string value, double defaultValue)
        {
            // Commas become dots first, so "3,5" and "3.5" both give 3.5, while "1.234,5" becomes
            // "1.234.5", fails and gives defaultValue; a null value throws here.
            value = value.Replace(",", ".");
            double res;
            if (double.TryParse(value, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out res))
            {
                return res;
            }
            else return defaultValue;
        }

        /// <summary>
        /// Wie GetDouble(value, 0): ein Wert, der sich nicht lesen lässt, gibt 0.
        /// </summary>
        static public double GetDouble(string value)
        {
            return GetDouble(value, 0d);
        }

    }
}
