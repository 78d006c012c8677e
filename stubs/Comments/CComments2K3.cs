// Stand-in for CodeSMART 2008's (VS 2003) regular comments COM component (AxCsCommentsNet2K3.CCommentsClass, declared
// in 055), which can't be had; ComStandIns (stubs/ole32) creates it for `New CCommentsClass` in 016's commenting tools.
// It hands each call on to the 2K5 stand-in (CComments2K5.cs).
using System.Runtime.InteropServices;
using AxCsCommentsNet2K3;

namespace CommentsStandIn
{
    [Guid("65237928-CAC1-431F-9D0E-1ADD3C3D81AD"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CComments2K3 : CComments
    {
        private readonly CComments2K5 comments = new CComments2K5();

        public void Init(EnvDTE.DTE DTEObject, EnvDTE.AddIn AddInObject, SolvaRen.CAppSettings AppSettings_HKCU, SolvaRen.CAppSettings AppSettings_HKLM, DAO.Database DbCode, DAO.Database DbTeam, DAO.Workspace WorkspaceObject)
        {
            comments.Start(() => DTEObject.ActiveDocument, DbTeam);
        }

        public void CustomizeTemplates() => comments.CustomizeTemplates();

        public void Shutdown() => comments.Shutdown();

        public void InsertComment(int CommentType) => comments.Insert(CommentType);

        public void InsertRightComment() => comments.InsertRightComment();

        public void InsertEmbraceCustomComment() => comments.InsertEmbraceCustomComment();
    }
}
