/*
 * xUnit builds this fixture for the "Database" collection, and any later construction returns at
 * once, because the static server field is checked under a lock. The first construction runs
 * SqlServerStandIn.exe under mono from the test assembly's folder, passing a port and a fresh
 * temporary file. It then blocks until the server's first output line and registers Stop on both
 * DomainUnload and ProcessExit.
 */
using System;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using Xunit;

namespace velvatix.UI.HR.Tests
{
    /// <summary>
    /// Starts the SQL Server stand-in once per test run on a fresh database built from
    /// db/velvatix.sql, on the port of App.config's connection strings, and stops it when the run ends.
    /// </summary>
    public class TestDatabase
    {
        private static Process _server;

        public TestDatabase()
        {
            lock (typeof(TestDatabase))
            {
                if (_server != null) return;
                string folder = Path.GetDirectoryName(typeof(TestDatabase).Assembly.Location);
                string dbFile = Path.Combine(Path.GetTempPath(), "velvatix-tests-" + Guid.NewGuid().ToString("N") + ".db");
                // The port is the part of Data Source after the comma, so "localhost,14330" gives
                // "14330"; a Data Source without a comma throws here.
                string port = new SqlConnectionStringBuilder(velvatix.Helper.Database.PhoebusConnection).DataSource.Split(',')[1];
                var start = new ProcessStartInfo("mono", string.Format("\"{0}\" {1} \"{2}\"", Path.Combine(folder, "SqlServerStandIn.exe"), port, dbFile))
                {
                    UseShellExecute = false,
                    RedirectStandardOutput = true
                };
                _server = Process.Start(start);
                string line = _server.StandardOutput.ReadLine();
                if (line == null || !line.StartsWith("listening")) throw new InvalidOperationException("The SQL Server stand-in did not start: " + line);
                AppDomain.CurrentDomain.DomainUnload += (s, e) => Stop(dbFile);
                AppDomain.CurrentDomain.ProcessExit += (s, e) => Stop(dbFile);
            }
        }

        /// <summary>
        /// Either handler may run this, and any error is ignored so that shutdown goes on.
        /// </summary>
        private static void Stop(string dbFile)
        {
            try
            {
                if (!_server.HasExited) _server.Kill();
                File.Delete(dbFile);
            }
            catch (Exception)
            {
            }
        }
    }

    [CollectionDefinition("Database")]
    public class DatabaseCollection : ICollectionFixture<TestDatabase>
    {
    }
}
