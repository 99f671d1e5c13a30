/*
 * Reads records of the Btrieve table "kaarsql" through the BtLib Ddf and Record classes and hands
 * them back as DataTables through the IDatabaseBtrv interface. The constructor opens one Record on
 * index 0, and both private read methods reuse it, setting the key field "arnr" before each read.
 * GetData picks a read by operator, then raises OnBtrvResult with the resulting table before
 * returning it.
 */
using System;
using System.Data;
using BtLib;
using Exception = System.Exception;

namespace BtrvAccessIxvaza
{
    class cKaarsql : IDatabaseBtrv
    {
        private Ddf m_BtrvDatabase = null;
        /// <summary>
        /// Shared by both read methods, so its key buffer and position are overwritten on every
        /// call.
        /// </summary>
        private Record m_kaar = null;
        private event BtrvEventResultHandlerDelegate OnBtrvResult;
        private string tableName = "kaarsql";

        /// <summary>
        /// Any exception from GetRecord or Open reaches the caller; return codes from Open raise
        /// nothing.
        /// </summary>
        public cKaarsql(Ddf btrvDatabase)
        {
            try
            {
                this.m_BtrvDatabase = btrvDatabase;

                this.m_kaar = this.m_BtrvDatabase.GetRecord(tableName);
                this.m_kaar.IndexNumber = 0;
                int ret = this.m_kaar.Open();

                switch (ret)
                {
                    case 0:
                        break;
                    case 3:
                        break;
                }
            }
            catch (System.Exception)
            {
                throw;
            }
        }

        private DataTable GetAllData(cParamBtrv param)
        {
            DataTable dt = null;

            try
            {
                if (!this.m_kaar.IsOpen) this.m_kaar.Open();
                this.m_kaar.IndexNumber = 0;
                // A key of 0 with GetGreaterOrEqual starts at the first record whose arnr is at
                // least 0.
                this.m_kaar["arnr"] = 0;

                //read data from btrieve
                int res = this.m_kaar.Read(Operation.GetGreaterOrEqual);

                bool isdata = false;
                if (res == 0) isdata = true;					// Read success
                else isdata = false;							// Read error  

                //-----------------------------BtLib-----------------------------

                if (dt == null) dt = m_kaar.GetDataTable();
                else dt.Rows.Clear();
                // The returned table is the one named "kaarsql" in the record's data set.
                dt = this.m_kaar.GetDataSet().Tables[tableName];
            }
            catch (Exception exp)
            {
                string ex = exp.Message;
                // Any failure gives an empty table instead of an exception.
                return new DataTable();
            }

            return dt;
        }

        private DataTable GetEqualData(cParamBtrv param)
        {
            DataTable dt = null;

            try
            {
                if (!this.m_kaar.IsOpen) this.m_kaar.Open();
                this.m_kaar.IndexNumber = 0;
                // Paramobj must hold a boxed int; anything else throws here and the method returns
                // an empty table.
                this.m_kaar["arnr"] = (int)param.Paramobj;

                //read data from btrieve
                int res = this.m_kaar.Read(Operation.GetEqualKey);
                // A nonzero status, such as no matching arnr, makes the method return null, not an
                // empty table.
                if (res == 0)
                {
                    //-----------------------------BtLib-----------------------------
                    if (dt == null) dt = m_kaar.GetDataTable();
                    else dt.Rows.Clear();
                    // The first two columns are filled by position, so the table must list arnr
                    // then arbez.
                    DataRow newRow = dt.NewRow();
                    newRow[0] = this.m_kaar["arnr"];
                    newRow[1] = this.m_kaar["arbez"];

                    dt.Rows.Add(newRow);
                    //------------------------------------------------------
                }
                else return null;
            }
            catch (Exception exp)
            {
                string ex = exp.Message;
                return new DataTable();
            }

            return dt;
        }

        #region IDatabaseBtrv Members

        /// <summary>
        /// Operators other than All and Equal leave dt as a new empty table; the event is raised in
        /// every case, even with null.
        /// </summary>
        DataTable IDatabaseBtrv.GetData(cParamBtrv param, BtrvOperator op)
        {
            DataTable dt = new DataTable();
            try
            {
                switch (op)
                {
                    case BtrvOperator.All:
                        dt = GetAllData(param);
                        break;

                    case BtrvOperator.Equal:
                        dt = GetEqualData(param);
                        break;
                }
            }
            catch (Exception exp1)
            {
                string ertyui = exp1.Message;
            }
            finally
            {
            }

            // The local copy keeps the null check and the call on the same handler list.
            BtrvEventResultHandlerDelegate onbtrvresult = this.OnBtrvResult;
            if (onbtrvresult != null) onbtrvresult(this, new BtrvResultEventArgs(dt, enumDatabase.Artikel));

            return dt;
        }

        event BtrvEventResultHandlerDelegate IDatabaseBtrv.OnBtrvResult
        {
            add
            {
                if (this.OnBtrvResult != null)
                {
                    lock (this.OnBtrvResult)
                    {
                        this.OnBtrvResult += value;
                    }
                }
                else
                {
                    // The first handler is stored as given, so removing it later matches it
                    // directly.
                    this.OnBtrvResult = value;
                }
            }
            remove
            {
                // Removing when no handler is set does nothing.
                if (this.OnBtrvResult != null)
                {
                    lock (this.OnBtrvResult)
                    {
                        this.OnBtrvResult -= value;
                    }
                }
            }
        }

        #endregion
    }
}
