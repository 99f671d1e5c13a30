/*
 * Builds and runs the Pervasive PSQL statements that put indexes on a set of tables. It also
 * assembles the column list of a CREATE TABLE statement from a string table, and asks once whether
 * a slow schema change should go ahead on a client machine. Each index method takes an open
 * connection and a dictionary-index fragment, and points the shared cmd command at that
 * connection. It then runs its CREATE INDEX statements one after another through the shared sSQL
 * field and writes one line to the text log. None of these methods catches exceptions, so a
 * failing statement stops the rest of that method and skips its log line.
 */
using System;
using System.Collections.Generic;
using Pervasive.Data.SqlClient;
using System.Windows.Forms;
using readParam;
using kalog;

namespace DorraVo
{
    public partial class clsSqlHandler
    {
        #region Indexe erstellen
        /// <summary>
        /// Creates the 38 indexes key0 to key37 on kaarsql in numbered order: a unique,
        /// not-modifiable key0, a two-column key2, and single-column indexes for all the others.
        /// DictionaryIndex is pasted between the index name and "ON" with no separator, so it must
        /// be empty or end in a space; an empty fragment gives, for example, "CREATE INDEX key1 ON
        /// kaarsql (arbez)".
        /// </summary>
        private void CreateIndexesKaar(PsqlConnection _conIndex, string DictionaryIndex)
        {
            // cmd is shared by every method in this class, so its connection is set and its
            // parameter list is emptied before each batch; without the Clear, parameters added by
            // an earlier caller would still be attached to these parameterless statements.
            cmd.Connection = _conIndex;
            cmd.Parameters.Clear();

            // key0 is the only unique index on kaarsql; if existing rows repeat an arnr value this
            // statement throws, and none of key1 to key37 is created.
            sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + DictionaryIndex + "ON kaarsql (arnr)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key1 " + DictionaryIndex + "ON kaarsql (arbez)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            // key2 is the only composite index on this table, ordered by arkua2 first and then
            // arnra2.
            sSQL = "CREATE INDEX key2 " + DictionaryIndex + "ON kaarsql (arkua2, arnra2)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key3 " + DictionaryIndex + "ON kaarsql (arean_a)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key4 " + DictionaryIndex + "ON kaarsql (arean_b)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key5 " + DictionaryIndex + "ON kaarsql (arean_c)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key6 " + DictionaryIndex + "ON kaarsql (arean_d)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key7 " + DictionaryIndex + "ON kaarsql (arean_e)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            // key8 to key21 index the arku_a to arku_n columns, one index per column.
            sSQL = "CREATE INDEX key8 " + DictionaryIndex + "ON kaarsql (arku_a)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key9 " + DictionaryIndex + "ON kaarsql (arku_b)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key10 " + DictionaryIndex + "ON kaarsql (arku_c)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key11 " + DictionaryIndex + "ON kaarsql (arku_d)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key12 " + DictionaryIndex + "ON kaarsql (arku_e)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key13 " + DictionaryIndex + "ON kaarsql (arku_f)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key14 " + DictionaryIndex + "ON kaarsql (arku_g)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key15 " + DictionaryIndex + "ON kaarsql (arku_h)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key16 " + DictionaryIndex + "ON kaarsql (arku_i)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key17 " + DictionaryIndex + "ON kaarsql (arku_j)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key18 " + DictionaryIndex + "ON kaarsql (arku_k)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key19 " + DictionaryIndex + "ON kaarsql (arku_l)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key20 " + DictionaryIndex + "ON kaarsql (arku_m)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key21 " + DictionaryIndex + "ON kaarsql (arku_n)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            // key22 sits between the two arean runs; key23 to key37 continue the arean columns
            // from arean_f to arean_t.
            sSQL = "CREATE INDEX key22 " + DictionaryIndex + "ON kaarsql (arsortkzinv)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key23 " + DictionaryIndex + "ON kaarsql (arean_f)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key24 " + DictionaryIndex + "ON kaarsql (arean_g)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key25 " + DictionaryIndex + "ON kaarsql (arean_h)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key26 " + DictionaryIndex + "ON kaarsql (arean_i)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key27 " + DictionaryIndex + "ON kaarsql (arean_j)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key28 " + DictionaryIndex + "ON kaarsql (arean_k)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key29 " + DictionaryIndex + "ON kaarsql (arean_l)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key30 " + DictionaryIndex + "ON kaarsql (arean_m)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key31 " + DictionaryIndex + "ON kaarsql (arean_n)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key32 " + DictionaryIndex + "ON kaarsql (arean_o)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key33 " + DictionaryIndex + "ON kaarsql (arean_p)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key34 " + DictionaryIndex + "ON kaarsql (arean_q)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key35 " + DictionaryIndex + "ON kaarsql (arean_r)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key36 " + DictionaryIndex + "ON kaarsql (arean_s)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key37 " + DictionaryIndex + "ON kaarsql (arean_t)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            // The message takes the table name from the sTable field rather than a fixed text, so
            // it logs whatever that field holds when this method ends.
            log.Logfiles_write(clsKalog.enumTabellen.alle, "Index(es) erstellt: Tabelle " + sTable, clsKalog.enumLogModus.nurTextdatei);
        }//private void CreateIndexesKaar(PsqlConnection _conIndex, string DictionaryIndex)
        /// <summary>
        /// Creates a single unique, not-modifiable key0 on bdsqlkurz; connection, fragment and
        /// failure handling follow the same rules as the kaarsql method.
        /// </summary>
        private void CreateIndexesKabd(PsqlConnection _conIndex, string DictionaryIndex)
        {
            cmd.Connection = _conIndex;
            cmd.Parameters.Clear();

            sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + DictionaryIndex + "ON kabdsql (bdsqlkurz)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            log.Logfiles_write(clsKalog.enumTabellen.alle, "Index(es) erstellt: Tabelle kabdsql", clsKalog.enumLogModus.nurTextdatei);
        }
        /// <summary>
        /// The unique key0 spans two columns, so rows may repeat bdrasqlkurz as long as
        /// bdrasqlzeilennr differs within it.
        /// </summary>
        private void CreateIndexesKabdRa(PsqlConnection _conIndex, string DictionaryIndex)
        {
            cmd.Connection = _conIndex;
            cmd.Parameters.Clear();

            sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + DictionaryIndex + "ON kabdrasql (bdrasqlkurz, bdrasqlzeilennr)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            log.Logfiles_write(clsKalog.enumTabellen.alle, "Index(es) erstellt: Tabelle kabdrasql", clsKalog.enumLogModus.nurTextdatei);
        }
        /// <summary>
        /// Same shape as the kabdrasql method: one unique two-column key0, here on bdtisqlkurz and
        /// bdtisqlzeilennr.
        /// </summary>
        private void CreateIndexesKabdTi(PsqlConnection _conIndex, string DictionaryIndex)
        {
            cmd.Connection = _conIndex;
            cmd.Parameters.Clear();

            sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + DictionaryIndex + "ON kabdtisql (bdtisqlkurz, bdtisqlzeilennr)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            log.Logfiles_write(clsKalog.enumTabellen.alle, "Index(es) erstellt: Tabelle kabdtisql", clsKalog.enumLogModus.nurTextdatei);
        }
        /// <summary>
        /// key0 is unique over three columns and is created before the non-unique four-column key1,
        /// so a duplicate triple in existing rows stops the method before key1 exists.
        /// </summary>
        private void CreateIndexesKati(PsqlConnection _conIndex, string DictionaryIndex)
        {
            cmd.Connection = _conIndex;
            cmd.Parameters.Clear();

            sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + DictionaryIndex + "ON katisql (tibdkurz, titinr, tipos)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key1 " + DictionaryIndex + "ON katisql (tiabdkurz, tiatinr, tibongedruckt, tiapos)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            log.Logfiles_write(clsKalog.enumTabellen.alle, "Index(es) erstellt: Tabelle katisql", clsKalog.enumLogModus.nurTextdatei);
        }
        /// <summary>
        /// One unique, not-modifiable key0 over four columns of katixsql; only the full four-value
        /// combination has to be distinct.
        /// </summary>
        private void CreateIndexesKatiX(PsqlConnection _conIndex, string DictionaryIndex)
        {
            cmd.Connection = _conIndex;
            cmd.Parameters.Clear();

            sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + DictionaryIndex + "ON katixsql (tixbdkurz, tixtinr, tixpos, tixzeilennr)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            log.Logfiles_write(clsKalog.enumTabellen.alle, "Index(es) erstellt: Tabelle katixsql", clsKalog.enumLogModus.nurTextdatei);
        }
        /// <summary>
        /// One unique, not-modifiable key0 over the ketisqlke and ketisqltinr pair of kaketisql.
        /// </summary>
        private void CreateIndexesKaketi(PsqlConnection _conIndex, string DictionaryIndex)
        {
            cmd.Connection = _conIndex;
            cmd.Parameters.Clear();

            sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + DictionaryIndex + "ON kaketisql (ketisqlke, ketisqltinr)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            log.Logfiles_write(clsKalog.enumTabellen.alle, "Index(es) erstellt: Tabelle kaketisql", clsKalog.enumLogModus.nurTextdatei);
        }
        /// <summary>
        /// The table indexed here is zenlavio, and its unique indexes carry no NOT MODIFIABLE
        /// clause. Three of its four indexes (key0, key2, key3) are unique, so each of those column
        /// sets must already be distinct in existing rows, or the matching statement throws.
        /// </summary>
        private void CreateIndexesKapr(PsqlConnection _conIndex, string DictionaryIndex)
        {
            cmd.Connection = _conIndex;
            cmd.Parameters.Clear();

            sSQL = "CREATE UNIQUE INDEX key0 " + DictionaryIndex + "ON zenlavio (prdatum, prsort)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            // key1 is the only non-unique index here, and it orders rows by four columns.
            sSQL = "CREATE INDEX key1 " + DictionaryIndex + "ON zenlavio (prloedatum, prloeke, prloerenr, prloearnr)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE UNIQUE INDEX key2 " + DictionaryIndex + "ON zenlavio (prart, prdatum2, prsort2)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE UNIQUE INDEX key3 " + DictionaryIndex + "ON zenlavio (prart3, prdatum3vorbon, prsort3)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            log.Logfiles_write(clsKalog.enumTabellen.alle, "Index(es) erstellt: Tabelle zenlavio", clsKalog.enumLogModus.nurTextdatei);
        }
        /// <summary>
        /// Creates key0 to key3 on karzsql. Only key0 is unique and not modifiable, and key3 is
        /// built from the same statement that CreateIndexKarzKey3 issues on its own.
        /// </summary>
        private void CreateIndexesKarz(PsqlConnection _conIndex, string DictionaryIndex)
        {
            cmd.Connection = _conIndex;
            cmd.Parameters.Clear();

            sSQL = "CREATE UNIQUE NOT MODIFIABLE INDEX key0 " + DictionaryIndex + "ON karzsql (rzdatum, rzrenr)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key1 " + DictionaryIndex + "ON karzsql (rzadatum, rzalfnr)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key2 " + DictionaryIndex + "ON karzsql (rzdatum2vorbon, rzlfnr2vorbon)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            sSQL = "CREATE INDEX key3 " + DictionaryIndex + "ON karzsql (rz3gakurz, rz3datum, rz3lfnr)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            log.Logfiles_write(clsKalog.enumTabellen.alle, "Index(es) erstellt: Tabelle karzsql", clsKalog.enumLogModus.nurTextdatei);
        }
        /// <summary>
        /// key0 here is NOT MODIFIABLE but not UNIQUE, so several rows may share the same rpdatum,
        /// rprenr and rpsort values.
        /// </summary>
        private void CreateIndexesKarp(PsqlConnection _conIndex, string DictionaryIndex)
        {
            cmd.Connection = _conIndex;
            cmd.Parameters.Clear();

            sSQL = "CREATE NOT MODIFIABLE INDEX key0 " + DictionaryIndex + "ON karpsql (rpdatum, rprenr, rpsort)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            log.Logfiles_write(clsKalog.enumTabellen.alle, "Index(es) erstellt: Tabelle karpsql", clsKalog.enumLogModus.nurTextdatei);
        }
        /// <summary>
        /// Issues on its own the same key3 definition that CreateIndexesKarz runs as its fourth
        /// statement, and logs it with a key3-specific message.
        /// </summary>
        private void CreateIndexKarzKey3(PsqlConnection _conIndex, string DictionaryIndex)
        {
            cmd.Connection = _conIndex;
            cmd.Parameters.Clear();

            sSQL = "CREATE INDEX key3 " + DictionaryIndex + "ON karzsql (rz3gakurz, rz3datum, rz3lfnr)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            log.Logfiles_write(clsKalog.enumTabellen.alle, "Index erstellt: Tabelle karzsql key3", clsKalog.enumLogModus.nurTextdatei);
        }
        /// <summary>
        /// One unique key0 over three columns of kazesql, without NOT MODIFIABLE.
        /// </summary>
        private void CreateIndexesKaze(PsqlConnection _conIndex, string DictionaryIndex)
        {
            cmd.Connection = _conIndex;
            cmd.Parameters.Clear();

            sSQL = "CREATE UNIQUE INDEX key0 " + DictionaryIndex + "ON kazesql (zecomputerdatum, zebdcommiskurz, zesort)";
            cmd.CommandText = sSQL;
            cmd.ExecuteNonQuery();

            log.Logfiles_write(clsKalog.enumTabellen.alle, "Index(es) erstellt: Tabelle kazesql", clsKalog.enumLogModus.nurTextdatei);
        }
        #endregion

        #region Table erstellen
        /// <summary>
        /// Turns a column-definition table into the body of a CREATE TABLE column list. The result
        /// ends with the closing parenthesis but lacks the opening one, so the caller must put
        /// "CREATE TABLE name (" in front. Each row needs at least five entries: name, type, size,
        /// scale and a nullable flag.
        /// </summary>
        private string Get_SQL_stringForCreateTable(string[,] sArray, string PrimaryKeyFieldName)
        {
            string s = string.Empty;

            for (int i = 0; i < sArray.GetLength(0); i++)
            {
                s += sArray[i, 0] + " " + sArray[i, 1];

                // Size and scale are added only when a size is given, and a scale without a size
                // is dropped. Size "10" with scale "2" gives "(10,2)"; size "30" with an empty
                // scale gives "(30)".
                if (!String.IsNullOrEmpty(sArray[i, 2]))
                {
                    s += "(" + sArray[i, 2];

                    if (!String.IsNullOrEmpty(sArray[i, 3]))
                        s += "," + sArray[i, 3];

                    s += ")";
                }//if (!String.IsNullOrEmpty(sArray[i, 2]))

                // A DEFAULT clause is added only for types listed in sListDatatypesWithDefault;
                // columns of any other type get none, whatever their name.
                if (this.sListDatatypesWithDefault.Contains(sArray[i, 1]))
                {
                    // Six column names get a fixed default of 1, 101 or 991231 regardless of type;
                    // every other column falls through to the type-based default.
                    switch (sArray[i, 0])
                    {
                        case "fafilverwexportarwg":
                            s += " DEFAULT 1 ";
                            break;
                        case "fakdispbonsofortdr":
                            s += " DEFAULT 1 ";
                            break;
                        case "cdgueltigdatv":
                            s += " DEFAULT 101 ";
                            break;
                        case "cdgueltigdatb":
                            s += " DEFAULT 991231 ";
                            break;
                        case "zagsanzahl":
                            s += " DEFAULT 1 ";
                            break;
                        case "tischbutton":
                            s += " DEFAULT 1 ";
                            break;
                        default:
                            // CHAR and VARCHAR get an empty-string default, and any other listed
                            // type gets 0. The comparison is case-sensitive, so a type written
                            // "char" would receive DEFAULT 0.
                            if (sArray[i, 1] == "CHAR" || sArray[i, 1] == "VARCHAR")
                                s += " DEFAULT '' ";
                            else
                                s += " DEFAULT 0 ";
                            break;
                    }//switch (sArray[i, 0])
                }//if (this.sListDatatypesWithDefault.Contains(sArray[i, 1]))

                // Only the exact text "false" adds NOT NULL; "False", an empty string or null
                // leave the column nullable.
                if (sArray[i, 4] == "false")
                    s += " NOT NULL";

                // Every column, the last one included, ends in ", "; the branch below either trims
                // that ending or follows it with the key clause. For example, row
                // {"arnr","INTEGER","","","false"}, with INTEGER listed and key "arnr", returns
                // "arnr INTEGER DEFAULT 0  NOT NULL, PRIMARY KEY (arnr))".
                s += ", ";
            }//for (int i = 0; i < sArray.GetLength(0); i++)

            // Only string.Empty counts as having no key; a null name takes the else branch and
            // yields "PRIMARY KEY ()".
            if (PrimaryKeyFieldName == string.Empty)
            {
                // Cuts the trailing ", ". With an empty sArray, s is still empty here, so Remove
                // receives -2 and throws ArgumentOutOfRangeException.
                s = s.Remove(s.Length - 2);
            }
            else
            {
                // The name is inserted as given, so a comma-separated text such as "a, b" produces
                // a composite key.
                s += "PRIMARY KEY (" + PrimaryKeyFieldName + ")";
            }
            s += ")";

            return s;
        }//private string Get_SQL_stringForCreateTable(string[,] sArray, string PrimaryKeyFieldName)
        #endregion

        /// <summary>
        /// Returns whether the caller may go ahead with a table-schema change, showing an OK/Cancel
        /// prompt in only one case.
        /// </summary>
        internal bool MBoxAnpassungTabSchema(PsqlConnection con)
        {
            // Returns true with no prompt when the connection is _conOFF, when this machine's name
            // equals param.ServerName ignoring case, or when the prompt has already been shown.
            // Only a first call with another connection on a different machine reaches the dialog.
            if (!(con != _conOFF && Environment.MachineName.ToUpper() != param.ServerName.ToUpper()) || bMBoxAnpassungTabSchema)
                return true;

            // The flag is set before the dialog opens, so every later call returns true even if
            // the user pressed Cancel here.
            this.bMBoxAnpassungTabSchema = true;
            // The German text warns that the schema change may take a while and suggests starting
            // the program on the named database server; OK returns true, and Cancel returns false.
            return log.Show_MessageBox(clsKalog.enumTabellen.alle, "Es ist eine Anpassung des Tabellenschemas notwendig, die einige Zeit in Anspruch nehmen kann.\n" +
                    "Es empfiehlt sich, das Programm am Datenbankserver (" + param.ServerName +") zu starten.\n" +
                    "Drücken Sie 'OK', um trotzdem fortzufahren, und 'Abbrechen', um abzubrechen.", MessageBoxButtons.OKCancel, true) == DialogResult.OK;
        }
    }//public class clsSqlHandler
}//namespace IFSqlNet
