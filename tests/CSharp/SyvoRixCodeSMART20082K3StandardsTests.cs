using System;
using System.ComponentModel;
using System.IO;
using System.Windows.Forms;
using SyvoRix.CodeSMART2008_2K3.Standards;
using DbServer = SyvoRix.CodeSMART2008_2K3.Globals.DbServer;
using Utils = SyvoRix.CodeSMART2008_2K3.Globals.Utils;
using Xunit;

namespace SyvoRix.Tests
{
    /// <summary>
    /// Part 075 (SyvoRix.CodeSMART2008_2K3.Standards): the name builder of the VS 2003 edition over its naming
    /// standards component (the COM class AxCsNamingStandardsNet2K3.CNameBuilderClass), which the COM stand-ins create.
    /// The standards' rules and the manager window are tested with part 044.
    /// </summary>
    public class SyvoRixCodeSMART20082K3StandardsTests
    {
        [Fact]
        public void ControlNameGetsThePrefixOfItsTypesStandard()
        {
            ComStandIns.ComStandIns.Register();
            string folder = Path.Combine(Path.GetTempPath(), "cs2k3std_" + Guid.NewGuid().ToString("N"));
            string templates = Path.GetDirectoryName(typeof(Utils).Assembly.Location);
            Utils.CreateDatabaseFromDtd(false, templates, folder);
            Utils.CreateDatabaseFromDtd(true, templates, folder);
            DAO.Workspace workspace = new DAO.DBEngine().CreateWorkspace("CodeSMART", "admin", "");
            var dbServer = new DbServer();
            dbServer.gDbCode = workspace.OpenDatabase(Path.Combine(folder, "Personal.mdb"));
            dbServer.gDbTeam = workspace.OpenDatabase(Path.Combine(folder, "Team.mdb"));

            var builder = new NameBuilder(null, null, null, null, dbServer, workspace);
            Assert.Equal("cboCountry", builder.GetStdControlName("country", TypeDescriptor.GetClassName(new ComboBox()), (SolvaRen.EFileType)1));
        }
    }
}
