// LIQL against the SQL Server stand-in (stubs/SqlServer), started by the test run on a free port with a fresh database.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using Xunit;

namespace LIQL.Tests
{
    public sealed class ServerSql : IDisposable
    {
        public readonly string Impostazioni = Path.GetTempFileName();
        readonly Process Server;

        public ServerSql()
        {
            // Binding port 0 lets the system pick a free port; the listener is stopped at once so
            // the child process can bind that same port.
            var libera = new TcpListener(IPAddress.Loopback, 0);
            libera.Start();
            var porta = ((IPEndPoint)libera.LocalEndpoint).Port.ToString();
            libera.Stop();
            // Five folders up from the test output directory is taken as the repository root,
            // which holds both stubs and 001_ImportSystem4.
            var repo = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../.."));
            var dll = Directory.GetFiles(Path.Combine(repo, "stubs/SqlServer/bin"), "SqlServer.dll", SearchOption.AllDirectories).First();
            var db = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".db");
            Server = Process.Start(new ProcessStartInfo("dotnet", $"\"{dll}\" {porta} \"{db}\"") { UseShellExecute = false, RedirectStandardOutput = true });
            // This blocks until the server prints its first line, which it writes after it starts
            // listening, so no test connects before the port is open.
            Server.StandardOutput.ReadLine();
            File.WriteAllText(Impostazioni, File.ReadAllText(Path.Combine(repo, "001_ImportSystem4/Impostazioni.xml")).Replace("1433", porta));
        }

        public void Dispose() => Server.Kill();
    }

    public class LIQLTests : IClassFixture<ServerSql>
    {
        readonly ServerSql Server;
        readonly DB_Retail Retail = new DB_Retail();
        readonly LIQL_DB DB;

        /// <summary>
        /// xUnit makes a new instance for each test, so each test gets its own DB_Retail and
        /// connection from InitDB while all of them share the one server.
        /// </summary>
        public LIQLTests(ServerSql server)
        {
            Server = server;
            DB = Retail.InitDB(server.Impostazioni);
        }

        [Fact]
        public void InitDB_legge_le_impostazioni_e_le_passa_alla_connessione()
        {
            Assert.StartsWith("127.0.0.1,", DB.Server);
            Assert.Equal(new[] { "RETAIL", "sa", "retail" }, new[] { DB.Database, DB.User, DB.Password });
            Assert.Equal(new[] { "1", "1", "1" }, new[] { Retail.Radice, Retail.Azienda, Retail.CodPostazione });
            DB.Query("SELECT 1");

            var altro = Path.GetTempFileName();
            // Replacing "RETAIL<" touches only the database value that ends at its closing tag,
            // and the company number 1 becomes 2.
            File.WriteAllText(altro, File.ReadAllText(Server.Impostazioni).Replace("RETAIL<", "RETAIL2<").Replace("<azienda>1", "<azienda>2"));
            Retail.InitDB(altro);
            // DB still holds the object returned by the first InitDB, so these assertions expect
            // the second call to update that object rather than hand out a separate one.
            Assert.Equal(new[] { "RETAIL2", "2" }, new[] { DB.Database, Retail.Azienda });
            DB.Query("SELECT 1");
            Assert.Contains("database=RETAIL2;", DB.ConnectionString);
        }

        [Fact]
        public void Query_QueryFirstRow_e_MultiQuery_leggono_dal_server()
        {
            Assert.Equal("1LI000001", DB.Query("SELECT CODLISTINO FROM LISTINI WHERE CORRENTE = 1").Rows[0]["CODLISTINO"]);
            Assert.Equal("amministratore", DB.QueryFirstRow("SELECT DENOMINAZIONE FROM OPERATORI")["denominazione"]);
            var ds = DB.MultiQuery("SELECT 1 AS A; SELECT 'b' AS B, 2.5 AS C");
            Assert.Equal(2, ds.Tables.Count);
            Assert.Equal(1L, ds.Tables[0].Rows[0]["A"]);
            Assert.Equal(new object[] { "b", 2.5 }, ds.Tables[1].Rows[0].ItemArray);
            Assert.Throws<IndexOutOfRangeException>(() => DB.QueryFirstRow("SELECT * FROM OPERATORI WHERE 1 = 0"));
        }

        [Fact]
        public void Execute_torna_le_righe_variate()
        {
            // The expected 4 is 1 + 1 inserted rows plus the 2 rows updated through LIKE 'x%'; the
            // SELECT adds nothing to the count.
            Assert.Equal(4, DB.Execute("INSERT INTO MARCHE (CODMARCA, DENOMINAZIONE) VALUES ('X1', 'A'); INSERT INTO MARCHE (CODMARCA, DENOMINAZIONE) VALUES ('X2', 'B'); " +
                "SELECT * FROM MARCHE; UPDATE MARCHE SET ELIMINATO = 1 WHERE CODMARCA LIKE 'x%'"));

            // A failed batch gives its connection back: with a pool of one, the next call still gets it.
            DB.ConnectionString = $"server={DB.Server};database=RETAIL;uid=sa;pwd=retail;Max Pool Size=1;Connect Timeout=2";
            Assert.Throws<SqlException>(() => DB.Execute("UPDATE NONESISTE SET A = 1"));
            // Getting 0 changed rows without a timeout shows that the failed batch released its
            // connection to the one-slot pool.
            Assert.Equal(0, DB.Execute("UPDATE MARCHE SET ELIMINATO = 1 WHERE 1 = 0"));
        }

        [Fact]
        public void ExecuteSP_esegue_la_procedura_con_i_parametri()
        {
            DB.ExecuteSP("SP_GRUPPI_INSERT", new List<SqlParameter> { new SqlParameter("@radice", "1"), new SqlParameter("@azienda", "1"),
                new SqlParameter("@denominazione", "Giochi"), new SqlParameter("@codpadre", "1SR99A011") });
            Assert.Equal("1SR99A011", DB.QueryFirstRow("SELECT CODPADRE FROM GRUPPI WHERE DENOMINAZIONE = 'giochi'")["CODPADRE"]);

            var progressivo = new SqlParameter("@progid", SqlDbType.Int) { Direction = ParameterDirection.Output };
            DB.ExecuteSP("SP_SELECT_PROGID_FORNITORI", new List<SqlParameter> { progressivo });
            // Convert.ToInt64 accepts whatever numeric type the output value arrives as; 1 is
            // expected because the database is new.
            Assert.Equal(1L, Convert.ToInt64(progressivo.Value));
        }

        [Fact]
        public void Un_errore_del_server_solleva_SqlException()
        {
            var ex = Assert.Throws<SqlException>(() => DB.Query("SELECT * FROM NONESISTE"));
            Assert.Contains("NONESISTE", ex.Message);
        }

        [Fact]
        public void CorreggiApici_raddoppia_ogni_apice()
        {
            // Three apostrophes go in and six come out: the single one becomes two and the pair
            // becomes four.
            Assert.Equal("l''a''''b", DB.CorreggiApici("l'a''b"));
            Assert.Equal("", DB.CorreggiApici(""));
        }
    }
}
