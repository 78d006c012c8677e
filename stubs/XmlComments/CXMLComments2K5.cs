// Stand-in for the XML comment templates manager of the 2K5 edition (the COM class AxCsXmlCommentsNet2K5.CXMLCommentsClass,
// declared in 079), which can't be had; ComStandIns (stubs/ole32) creates it for `New CXMLCommentsClass`. It hands on
// to the VS 2003 edition's stand-in (CXMLComments2K3.cs): the templates of the team database's XMLComments table.
using System.Runtime.InteropServices;
using AxCsXmlCommentsNet2K5;

namespace XmlCommentsStandIn
{
    [Guid("FCC87A29-A0EF-4FA9-B91D-1939442CB9A0"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CXMLComments2K5 : _CXMLComments
    {
        private readonly CXMLComments2K3 manager = new CXMLComments2K3();

        public void Init(EnvDTE.DTE DTEObject, EnvDTE.AddIn AddInObject, CyvaTor.CAppSettings AppSettings_HKCU, CyvaTor.CAppSettings AppSettings_HKLM, DAO.Database DbCode, DAO.Database DbTeam, DAO.Workspace WorkspaceObject)
        {
            manager.Init(DTEObject, AddInObject, null, null, DbCode, DbTeam, WorkspaceObject);
        }

        public void CustomizeTemplates() => manager.CustomizeTemplates();
    }
}
