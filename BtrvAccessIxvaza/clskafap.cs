/*
 * Copies a Record's fapkey and fapbez fields into private strings, using fixed demo values if
 * reading either one throws.
 */
using System;
using BtLib;
using Exception = System.Exception;

namespace BtrvAccessIxvaza
{
    public class clskafap
    {
        private string _fapkey=string.Empty;
        private string _fapbez=string.Empty;

        public clskafap(Record kafap)
        {

            try
            {
                _fapkey = kafap["fapkey"].ToString();
                _fapbez = kafap["fapbez"].ToString();

            }
            catch (Exception)
            {
                // Both fields are reset here, even when fapkey was read before the failure, so
                // record and fallback values never mix.
                _fapbez = "DEMO";
                _fapkey = "000";
                
            }
        }
    }
}
