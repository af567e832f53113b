/*
 * Loads connection and workstation settings from an XML settings file and passes the connection
 * part to a shared LIQL_DB. InitDB fills a reused DataSet and takes the first row of three tables.
 * It keeps each value in a private field, which a read-only property exposes, and copies the four
 * connection values into the LIQL_DB. The properties hold empty strings until InitDB has run once.
 */
using System;
using System.Data;
using Microsoft.VisualBasic.CompilerServices;

namespace LIQL
{
    public class DB_Retail
    {
        /// <summary>
        /// Reused across InitDB calls, so it is cleared before each read.
        /// </summary>
        private DataSet dstImpostazioni = new DataSet();

        private DataRow drImpostazioni;

        private LIQL_DB _LIQL = new LIQL_DB("", "", "", "");

        private string _Server = "",
            _Database = "",
            _User = "",
            _Password = "",
            _CodPostazione = "",
            _Radice = "",
            _Azienda = "";

        /// <summary>
        /// Reads only the first row of the serverdb, utentedb and flags tables; a missing or empty
        /// table throws. Every call returns the same LIQL_DB instance with its connection fields
        /// overwritten and its connection string made anew from them.
        /// </summary>
        public LIQL_DB InitDB(string FileImpostazioni)
        {
            try
            {
                // Clear removes rows left from an earlier file, so Rows[0] below comes from this
                // read and not from the previous one.
                dstImpostazioni.Clear();
                dstImpostazioni.ReadXml(FileImpostazioni);
                drImpostazioni = dstImpostazioni.Tables["serverdb"].Rows[0];
                _Server = Conversions.ToString(drImpostazioni["nome"]);
                _Database = Conversions.ToString(drImpostazioni["database"]);
                drImpostazioni = dstImpostazioni.Tables["utentedb"].Rows[0];
                _User = Conversions.ToString(drImpostazioni["login"]);
                _Password = Conversions.ToString(drImpostazioni["password"]);
                drImpostazioni = dstImpostazioni.Tables["flags"].Rows[0];

                // Radice, Azienda and CodPostazione stay on this class only; they are not handed
                // to the LIQL_DB.
                _Radice = Conversions.ToString(drImpostazioni["radice"]);
                _Azienda = Conversions.ToString(drImpostazioni["azienda"]);
                _CodPostazione = Conversions.ToString(drImpostazioni["idpostazione"]);

                _LIQL.Server = _Server;
                _LIQL.Database = _Database;
                _LIQL.User = _User;
                _LIQL.Password = _Password;
                // Blanking the string makes the LIQL_DB compose it again from the values just set
                // on its next connection. A string kept from an earlier call would otherwise still
                // point at the old server and credentials.
                _LIQL.ConnectionString = "";

                return _LIQL;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        public string Server
        {
            get { return _Server; }
        }

        public string Database
        {
            get { return _Database; }
        }

        public string User
        {
            get { return _User; }
        }

        public string Password
        {
            get { return _Password; }
        }

        public string CodPostazione
        {
            get { return _CodPostazione; }
        }

        public string Radice
        {
            get { return _Radice; }
        }

        public string Azienda
        {
            get { return _Azienda; }
        }
    }
}
