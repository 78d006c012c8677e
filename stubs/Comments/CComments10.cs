// Stand-in for CodeSMART 10's regular comments COM component (LordeRiaCommentsNet10.CCommentsClass, declared
// in 089), which can't be had; ComStandIns (stubs/ole32) creates it for `New CCommentsClass` in 049's commenting tools.
// It hands each call on to the 2K5 stand-in (CComments2K5.cs).
using System.Runtime.InteropServices;
using LordeRiaCommentsNet10;

namespace CommentsStandIn
{
    [Guid("9D8C9B44-F4C1-4CAD-AFAC-94DB0D601069"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CComments10 : CComments
    {
        private readonly CComments2K5 comments = new CComments2K5();

        public void Init(EnvDTE80.DTE2 DTEObject, EnvDTE.AddIn AddInObject, DraraRen.CAppSettings AppSettings_HKCU, DraraRen.CAppSettings AppSettings_HKLM, DAO.Database DbCode, DAO.Database DbTeam, DAO.Workspace WorkspaceObject)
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
