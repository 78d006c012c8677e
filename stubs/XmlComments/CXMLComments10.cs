// Stand-in for CodeSMART 10's XML comment templates manager (the COM class AxCsXmlCommentsNet10.CXMLCommentsClass,
// declared in 089), which can't be had; ComStandIns (stubs/ole32) creates it for `New CXMLCommentsClass` in 014's
// Configure XML Comment Templates and 089's XML Comments pane. It hands on to the VS 2003 edition's stand-in
// (CXMLComments2K3.cs): the templates of the team database's XMLComments table.
using System.Runtime.InteropServices;
using AxCsXmlCommentsNet10;

namespace XmlCommentsStandIn
{
    [Guid("C2DF081A-7E4F-4911-AA3B-33FED12F5C4C"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CXMLComments10 : _CXMLComments
    {
        private readonly CXMLComments2K3 manager = new CXMLComments2K3();

        public void Init(EnvDTE80.DTE2 DTEObject, EnvDTE.AddIn AddInObject, DraraRen.CAppSettings AppSettings_HKCU, DraraRen.CAppSettings AppSettings_HKLM, DAO.Database DbCode, DAO.Database DbTeam, DAO.Workspace WorkspaceObject)
        {
            manager.Init((EnvDTE.DTE)DTEObject, AddInObject, null, null, DbCode, DbTeam, WorkspaceObject);
        }

        public void CustomizeTemplates() => manager.CustomizeTemplates();
    }
}
