// Stand-in for the support library's multiple copy-and-paste buffers (DraraRen.CMCPBuffersClass), which can't be
// had; ComStandIns (stubs/ole32) creates it for `New CMCPBuffers` in 049. Buffer Index (0-9) keeps its text in the
// table MCPBuffers of the code database it is handed, which it adds to that database when it lacks it.
using System.Linq;
using System.Runtime.InteropServices;
using DraraRen;

namespace DraraRenStandIn
{
    [Guid("3F0B04FC-CD6E-4EE0-B190-7BC8FDB03E04"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CMCPBuffers : _CMCPBuffers
    {
        private const string Table = "MCPBuffers";

        public string GetMCPBuffer(ref DAO.Database gDbCode, ref short Index)
        {
            var rs = Buffer(gDbCode, Index);
            try
            {
                return rs.EOF ? "" : (string)rs.Fields["Code"].Value;
            }
            finally
            {
                rs.Close();
            }
        }

        public object LetMCPBuffer(ref DAO.Database gDbCode, ref short Index, ref string Code)
        {
            var rs = Buffer(gDbCode, Index);
            if (rs.EOF)
            {
                rs.AddNew();
                rs.Fields["BufferIndex"].Value = Index;
            }
            else
                rs.Edit();
            rs.Fields["Code"].Value = Code;
            rs.Update();
            rs.Close();
            return null;
        }

        // The buffer's row (none yet: EOF), the table made first where the database has none.
        private static DAO.Recordset Buffer(DAO.Database db, short index)
        {
            if (!db.TableDefs.Cast<DAO.TableDef>().Any(t => t.Name == Table))
            {
                var table = db.CreateTableDef(Table);
                table.Fields.Append(table.CreateField("BufferIndex", DAO.DataTypeEnum.dbInteger));
                table.Fields.Append(table.CreateField("Code", DAO.DataTypeEnum.dbMemo));
                db.TableDefs.Append(table);
            }
            var query = db.CreateQueryDef("", "PARAMETERS pIndex Short; SELECT * FROM " + Table + " WHERE BufferIndex = pIndex");
            query.Parameters["pIndex"].Value = index;
            return query.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset);
        }
    }
}
