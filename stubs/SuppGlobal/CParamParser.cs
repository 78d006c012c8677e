// Stand-in for the VS 2003 support library's parameter parser (SolvaRen.CParamParserClass), which can't be had;
// ComStandIns (stubs/ole32) creates it for `New SolvaRen.CParamParserClass`. It hands its calls on to DraraRen's
// parameter parser stand-in (stubs/DraraRen), which fills a template's {Name} parameters.
using System.Runtime.InteropServices;
using EnvDTE;
using SolvaRen;

namespace SuppGlobalStandIn
{
    [Guid("C3F81D6A-27E5-4B90-8D14-6A9E0B5C7F23"), ClassInterface(ClassInterfaceType.None)]
    public sealed class CParamParser : _CParamParser
    {
        private readonly DraraRenStandIn.ParamParser parser = new DraraRenStandIn.ParamParser();

        public void Init(ref DTE dteX)
        {
            var dte = (EnvDTE80.DTE2)dteX;
            parser.Init(ref dte);
        }

        public string ParseInDocument(ref string Code, ref TextDocument TextDoc, ref bool bIgnorePrompt, ref bool bIgnoreCodeReposition)
        {
            return parser.ParseInDocument(ref Code, ref TextDoc, ref bIgnorePrompt, ref bIgnoreCodeReposition);
        }

        public string GetComputerName() { return parser.GetComputerName(); }

        public string GetUserName() { return parser.GetUserName(); }

        public string GetCurrentDate() { return parser.GetCurrentDate(); }

        public string GetCurrentTime() { return parser.GetCurrentTime(); }
    }
}
