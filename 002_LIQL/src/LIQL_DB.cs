/*
 * Runs SQL text and stored procedures against SQL Server and returns the results as ADO.NET
 * objects. Each public call gets a new SqlConnection from ApriConnessione, stores it in
 * _Connessione, runs its command and closes it. Query, MultiQuery and QueryFirstRow fill DataSets
 * through SqlDataAdapter, and Execute returns an affected-row count. CorreggiApici doubles single
 * quotes in a value that is to be placed in SQL text.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using Microsoft.VisualBasic;

namespace LIQL
{
    /// <summary>
    /// Class di gestione centralizzata del DB Liql,
    /// le operazioni sotto forma di interrogazione (-Query-),
    /// catture di multi valori (-QueryFirstRow-)
    /// o variazioni multiple singole (-Execute-) nel DB; sono effettuate,
    /// all'Occorrenza in Automatico.
    /// </summary>
    public class LIQL_DB
    {
        private string _Database = "",
            _User = "",
            _Password = "",
            _Server = "";
        private int _UtenteLoggato = -1;

        /// <summary>
        /// Overwritten by every query method with the connection it has just created; it is not
        /// kept open between calls.
        /// </summary>
        private SqlConnection _Connessione;

        private string _ConnectionString = "",
            _LastQuery = "";

        /// <summary>
        /// Given to stored procedure commands as CommandTimeout, where 0 means no time limit.
        /// </summary>
        private int _TimeOut = 0;

        #region Metodi e Funzioni

        public LIQL_DB(string Database = "", string Server = "", string User = "", string Password = "")
        {
            _Database = Database;
            _Server = Server;
            _User = User;
            _Password = Password;
        }

        #endregion

        #region Proprietà

        public string Database
        {
            get { return _Database; }
            set { _Database = value; }
        }

        public string User
        {
            get { return _User; }
            set { _User = value; }
        }

        public string Password
        {
            get { return _Password; }
            set { _Password = value; }
        }

        public string Server
        {
            get { return _Server; }
            set { _Server = value; }
        }

        public string ConnectionString
        {
            get { return _ConnectionString; }
            set { _ConnectionString = value; }
        }

        public int UtenteLoggato
        {
            get { return _UtenteLoggato; }
            set { _UtenteLoggato = value; }
        }

        /// <summary>
        /// Set by Query, MultiQuery and QueryFirstRow before the command runs; Execute and
        /// ExecuteSP leave it unchanged.
        /// </summary>
        public string LastQuery
        {
            get { return _LastQuery; }
        }

        #endregion

        #region Connessione al Database

        /// <summary>
        /// Returns a new connection that is still closed; callers either let SqlDataAdapter.Fill
        /// open it or open it themselves.
        /// </summary>
        private SqlConnection ApriConnessione()
        {
            SqlConnection Connessione;

            try
            {
                // The string is composed once and then cached, so later changes to Server,
                // Database, User or Password have no effect until ConnectionString is set back to
                // blank.
                if (_ConnectionString.Trim() == "") _ConnectionString = ComponiConnectionString();
                Connessione = new SqlConnection(_ConnectionString);

                return Connessione;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        #endregion

        #region Function di Query

        /// <summary>
        /// Tabella names the table that Fill creates, but the method returns Tables[0], the first
        /// result set, whatever its name. Fill opens the closed connection only for the duration of
        /// the read.
        /// </summary>
        public DataTable Query(string _Query, string Tabella = "0")
        {
            DataSet dstRisultato = new DataSet();
            SqlDataAdapter DtAdapter;

            try
            {
                _Connessione = ApriConnessione();
                _LastQuery = _Query;
                DtAdapter = new SqlDataAdapter(_Query, _Connessione);
                DtAdapter.SelectCommand.CommandType = CommandType.Text;
                DtAdapter.Fill(dstRisultato, Tabella);
                _Connessione.Close();
                return dstRisultato.Tables[0];
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        public DataSet MultiQuery(string _Query)
        {
            DataSet dstRisultato = new DataSet();
            SqlDataAdapter DtAdapter;

            try
            {
                _Connessione = ApriConnessione();
                _LastQuery = _Query;
                DtAdapter = new SqlDataAdapter(_Query, _Connessione);
                DtAdapter.SelectCommand.CommandType = CommandType.Text;
                DtAdapter.Fill(dstRisultato);
                _Connessione.Close();
                return dstRisultato;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        public DataRow QueryFirstRow(string _Query)
        {
            try
            {
                DataTable dtbRisultato;
                dtbRisultato = Query(_Query);
                // A query that returns no rows makes Rows[0] throw an IndexOutOfRangeException,
                // which is passed on to the caller.
                return dtbRisultato.Rows[0];
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Function che tornerà in output un numero intero corrispondente al nro di righe variate tra Update, Insert e Delete.
        /// </summary>
        public int Execute(string _Query)
        {
            SqlCommand Command;
            int Exc = 0;
            try
            {
                _Connessione = ApriConnessione();
                Command = new SqlCommand(_Query, _Connessione);
                // Unlike Fill, ExecuteNonQuery needs the connection to be opened explicitly.
                Command.Connection.Open();
                Exc = Command.ExecuteNonQuery();
                _Connessione.Close();
                return Exc;
            }
            catch (Exception ex)
            {
                // The null-conditional call avoids a second exception when ApriConnessione fails
                // before any connection has ever been stored.
                _Connessione?.Close();
                throw ex;
            }
        }

        public DataSet ExecuteSP(string StoredProcedure, List<SqlParameter> ParametriIN, List<SqlParameter> ParametriOUT = null)
        {
            SqlCommand Command = new SqlCommand();
            DataSet dstRisultato = new DataSet();
            SqlDataAdapter DataAdapter;

            try
            {
                _Connessione = ApriConnessione();
                Command.Connection = _Connessione;
                Command.CommandText = StoredProcedure;
                Command.CommandType = CommandType.StoredProcedure;

                // ParametriIN must not be null. A SqlParameter that already belongs to another
                // command's collection is rejected, so each call needs fresh parameter objects.
                foreach (SqlParameter Parametro in ParametriIN)
                {
                    Command.Parameters.Add(Parametro);
                }

                DataAdapter = new SqlDataAdapter(Command);
                DataAdapter.SelectCommand.CommandTimeout = _TimeOut;
                DataAdapter.SelectCommand.CommandType = CommandType.StoredProcedure;
                DataAdapter.Fill(dstRisultato);
                _Connessione.Close();

                return dstRisultato;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        #endregion

        #region Funzioni private

        private string ComponiConnectionString()
        {
            // Each placeholder is replaced with the raw field value; for example, Server "srv" and
            // Database "shop" give "server=srv;database=shop;uid=...;pwd=...;".
            string StringaDiConnessione = "server=@server;database=@dbname;uid=@username;pwd=@password;";

            StringaDiConnessione = StringaDiConnessione.Replace("@server", _Server);
            StringaDiConnessione = StringaDiConnessione.Replace("@dbname", _Database);
            StringaDiConnessione = StringaDiConnessione.Replace("@username", _User);
            StringaDiConnessione = StringaDiConnessione.Replace("@password", _Password);

            return StringaDiConnessione;
        }

        /// <summary>
        /// Doubles every single quote so that the value can sit inside a quoted SQL literal; null
        /// or empty input is returned unchanged.
        /// </summary>
        public string CorreggiApici(string Campo)
        {
            int find, starting;
            string ap;
            try
            {
                ap = "'";
                find = 1;
                starting = 1;

                if (!string.IsNullOrEmpty(Campo))
                {
                    // InStr gives a 1-based position while Insert takes a 0-based index, so
                    // inserting at find puts the new quote right after the one found: "it's" finds
                    // 3 and becomes "it''s".
                    find = Strings.InStr(find, Campo, "'", CompareMethod.Binary);
                    if (find != 0) Campo = Campo.Insert(find, ap);

                    do
                    {
                        // Moving two positions past the found quote steps over the pair just made;
                        // in "it''s" the search restarts at 5, finds nothing, and the loop ends.
                        starting = find + 2;
                        find = Strings.InStr(starting, Campo, "'", CompareMethod.Binary);
                        if (find != 0) Campo = Campo.Insert(find, ap);
                    } while (find > 0);
                }
                else
                {
                    return Campo;
                }

                return Campo;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        #endregion
    }
}
