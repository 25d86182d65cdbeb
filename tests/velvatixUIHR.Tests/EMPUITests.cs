/*
 * Two xUnit tests check which fields of the employee screen are visible: one opens it through the
 * menu host, the other hosts it alone in a Form. Both are in the "Database" collection, so they
 * share the TestDatabase fixture and run one at a time. Each logs in through LoginAs, and its
 * finally block undoes what it set through static members (the vocabulary entries, debug mode and
 * the login), so the order of the tests does not matter.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using velvatix.Helper;
using velvatix.Helper.Context;
using velvatix.PartsHost;
using velvatix.UsrMan;
using Xunit;

namespace velvatix.UI.HR.Tests
{
    /// <summary>
    /// The employee screen shows the user-defined fields that the user vocabulary names, with their
    /// links, and every field in debug mode.
    /// </summary>
    [Collection("Database")]
    public class EMPUITests
    {
        /// <summary>
        /// Keys come both with and without the "EMP." prefix, and the expected list shows that
        /// either form brings its field up.
        /// </summary>
        private static readonly string[] Named = { "EMP.EmpDesc3", "EmpNote2", "EMP.EmpDate1", "EmpPeriod4" };

        [Fact]
        public void TheScreenOpensFromTheMenuWithTheFieldsTheVocabularyNames()
        {
            Assert.True(LoginAs("USR", "velvatix"));
            foreach (string key in Named) SatResourceProxy.UserVocabulary()[key] = "Named " + key;
            try
            {
                using (var host = new MainWindow(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Menu.xml"))))
                {
                    host.Show();
                    host.LaunchCmd("EMP", null);
                    var screen = Assert.IsType<EMPUI>(host.OpenParts.Single());
                    // Ordinal order puts "EMPLink1" first, since 'M' sorts before 'm'. It also
                    // makes the result independent of culture and of the order the controls were
                    // added in.
                    var shown = screen.WP.Controls.Cast<Control>().Where(c => c.Visible).Select(c => c.Name).OrderBy(n => n, StringComparer.Ordinal);
                    Assert.Equal(new[] {
                        "EMPLink1", "EmpDate1KryptonTextBox", "EmpDate1Label", "EmpDesc3KryptonTextBox", "EmpDesc3Label",
                        "EmpNote2KryptonTextBox", "EmpNote2Label", "EmpPeriod4KryptonTextBox", "EmpPeriod4Label", "PeriodLink4" }, shown);
                    Assert.Equal("Named EMP.EmpDesc3", screen.EmpDesc3Label.Values.Text);
                }
            }
            finally
            {
                foreach (string key in Named) SatResourceProxy.UserVocabulary().Remove(key);
                velvatixPrincipal.Logout();
            }
        }

        [Fact]
        public void InDebugModeEveryFieldShows()
        {
            Assert.True(LoginAs("USR", "velvatix"));
            velvatixContext.DebugMode = true;
            try
            {
                using (var window = new Form())
                using (var screen = new EMPUI())
                {
                    window.Controls.Add(screen);
                    window.Show();
                    // 60 is every control the designer adds to WP: 15 Desc/Note label-and-box
                    // pairs (30), plus five Date and five Period groups of label, box and link (15
                    // + 15).
                    Assert.Equal(60, screen.WP.Controls.Cast<Control>().Count(c => c.Visible));
                }
            }
            finally
            {
                velvatixContext.DebugMode = false;
                velvatixPrincipal.Logout();
            }
        }

        private static bool LoginAs(string user, string password)
        {
            velvatixPrincipal.Logout();
            Permission.InvalidateCache();
            return velvatixPrincipal.Login(user, password);
        }
    }
}
