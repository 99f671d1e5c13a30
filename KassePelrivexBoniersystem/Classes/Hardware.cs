/*
 * Reads hardware and software descriptions from the Windows registry under HKEY_LOCAL_MACHINE
 * through static nested classes. The CPU members read single values from the subkey of the first
 * processor. The BIOS members read one value or copy every value of the BIOS key into a
 * dictionary. Registry.GetValue returns the empty default when a value is missing and null when
 * the key itself is missing.
 */
using System;
using System.Collections.Generic;
using Microsoft.Win32;

namespace KassePelrivexBoniersystem.Classes
{
    public class Hardware
    {

        public Hardware()
        {
        }

        public static class CPU
        {
            public const string RegPath = @"HKEY_LOCAL_MACHINE\HARDWARE\DESCRIPTION\System\CentralProcessor";

            public static string Get(string Key)
            {
                // Reads from subkey \0, the first processor; a value stored as a non-string type
                // such as a DWORD makes the cast throw.
                return (string)Registry.GetValue(RegPath + @"\0", Key, "");
            }

            /// <summary>
            /// CPU Name
            /// </summary>
            public static string Name
            {
                get { return (string)Registry.GetValue(RegPath + @"\0", "ProcessorNameString", ""); }
            }
            /// <summary>
            /// CPU Identifier
            /// </summary>
            public static string Identifier
            {
                get { return (string)Registry.GetValue(RegPath + @"\0", "Identifier", ""); }
            }
        }
        public static class BIOS
        {
            public const string RegPath = @"HKEY_LOCAL_MACHINE\HARDWARE\DESCRIPTION\System\BIOS";
            public static string Get(string Key)
            {
                return (string)Registry.GetValue(RegPath, Key, "");
            }

            public static Dictionary<string, string> Settings()
            {
                Dictionary<string, string> Data = new Dictionary<string, string>();
                // Splits at the first backslash only, e.g. into 'HKEY_LOCAL_MACHINE' and
                // 'HARDWARE\DESCRIPTION\System\BIOS', because OpenSubKey on Registry.LocalMachine
                // needs a path relative to that hive.
                string[] KeyValue = RegPath.Split(new char[] { '\\' }, 2);
                using (RegistryKey rk = Registry.LocalMachine.OpenSubKey(KeyValue[1]))
                {
                    foreach (string strValueName in rk.GetValueNames())
                    {
                        // ToString turns numeric or binary values into text; Add cannot meet a
                        // duplicate, since value names within one key are unique.
                        Data.Add(strValueName, rk.GetValue(strValueName, "").ToString());
                    }
                }
                return Data;
            }
        }
        public static class PervasiveLizenz
        {
            public const string RegPath = @"HKEY_LOCAL_MACHINE\SOFTWARE\PERVASIVE SOFTWARE";

            public static Dictionary<string, string> Settings()
            {
                Dictionary<string, string> Data = new Dictionary<string, string>();
                RegistryKey rk = Registry.LocalMachine.OpenSubKey(RegPath);
                return Data;
            }
        }
    }
}
